Imports MBGlassStyleButton

''' <summary>One window with a few glass buttons of different colours, alphas and texts.</summary>
Module Program

    ''' <summary>
    ''' Shows the three buttons on one dark window so their different fill alphas can be compared
    ''' side by side.
    ''' </summary>
    Sub Main()
        Application.EnableVisualStyles()
        Dim window As New Form With {.Text = "MBGlassButton", .ClientSize = New Size(420, 110), .BackColor = Color.FromArgb(45, 45, 60)}
        ' Any alpha that is not set here keeps the button's default, so only the second and third
        ' buttons change fill or border alpha.
        Dim buttons() As MBGlassButton = {
            New MBGlassButton With {.Text = "Aceptar", .cColorFill = Color.SteelBlue, .cColorBorder = Color.Navy, .cColorText = Color.White},
            New MBGlassButton With {.Text = "Guardar", .cColorFill = Color.SeaGreen, .cAlphaFill = 200, .cColorBorder = Color.DarkGreen, .cAlphaBorder = 60, .cColorText = Color.White},
            New MBGlassButton With {.Text = "Cancelar", .cColorFill = Color.Firebrick, .cAlphaFill = 70, .cColorBorder = Color.Orange, .cColorText = Color.Yellow}}
        For i = 0 To buttons.Length - 1
            ' Each button is 120 wide with a 130 step, leaving 10-pixel gaps: x is 20, 150 and
            ' 280, so the last one ends at 400, inside the 420-wide client area.
            buttons(i).SetBounds(20 + i * 130, 35, 120, 40)
            window.Controls.Add(buttons(i))
        Next
        Application.Run(window)
    End Sub

End Module
