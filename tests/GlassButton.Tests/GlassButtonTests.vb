Imports MBGlassStyleButton
Imports Xunit

Public Class GlassButtonTests

    ''' <summary>
    ''' Exposes the protected mouse and paint handlers so a test can set hover, press and clipping
    ''' directly, without real input or a shown window.
    ''' </summary>
    Private Class HoverButton
        Inherits MBGlassButton

        Public Sub Mouse(ByVal over As Boolean, ByVal down As Boolean)
            If over Then OnMouseEnter(EventArgs.Empty) Else OnMouseLeave(EventArgs.Empty)
            Dim args As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
            ' Both calls use the left button at (5, 5), so pressing and releasing always happen
            ' inside the button.
            If down Then OnMouseDown(args) Else OnMouseUp(args)
        End Sub

        ''' <summary>Paints only the given part of the button into the picture, as a partial repaint does.</summary>
        Public Sub PaintPart(ByVal picture As Bitmap, ByVal part As Rectangle)
            Using g = Graphics.FromImage(picture)
                ' The clip and the event's clip rectangle both equal the part, as in a partial
                ' repaint.
                g.SetClip(part)
                OnPaint(New PaintEventArgs(g, part))
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' xUnit builds a new test-class instance for each fact, so every test starts from a fresh
    ''' button. The empty text keeps the sampled edge pixels free of glyphs.
    ''' </summary>
    Private ReadOnly button As New HoverButton With {.Width = 120, .Height = 40, .Text = "",
        .cColorFill = Color.Red, .cColorBorder = Color.Blue}

    ''' <summary>A pixel of the left edge, where only the border and fill layers lie.</summary>
    Private Function Edge(Optional ByVal y As Integer = 10) As Color
        Using picture As New Bitmap(button.Width, button.Height)
            button.DrawToBitmap(picture, New Rectangle(0, 0, button.Width, button.Height))
            Return picture.GetPixel(1, y)
        End Using
    End Function

    Private Shared Sub AssertLayers(ByVal fill As Color, ByVal fillAlpha As Integer, ByVal border As Color, ByVal borderAlpha As Integer, ByVal seen As Color)
        ' Models the fill drawn over the border. With fill alpha 120 and border alpha 130, af ≈
        ' 0.471 and ab ≈ 0.510 × 0.529 ≈ 0.270, so the expected pixel is A ≈ 189, R ≈ 162 and B ≈
        ' 93.
        Dim af = fillAlpha / 255, ab = borderAlpha / 255 * (1 - fillAlpha / 255)
        Dim a = af + ab
        Dim expected = {a * 255, (fill.R * af + border.R * ab) / a, (fill.G * af + border.G * ab) / a, (fill.B * af + border.B * ab) / a}
        Dim actual = {seen.A, seen.R, seen.G, seen.B}
        For i = 0 To 3
            ' The ±2 margin absorbs 8-bit rounding in the blended channels.
            Assert.InRange(CDbl(actual(i)), expected(i) - 2, expected(i) + 2)
        Next
    End Sub

    Private Function HasTextIn(ByVal colour As Color) As Boolean
        Using picture As New Bitmap(button.Width, button.Height)
            button.DrawToBitmap(picture, New Rectangle(0, 0, button.Width, button.Height))
            For x = 0 To picture.Width - 1
                For y = 0 To picture.Height - 1
                    ' Requires an exact ARGB match, so only fully opaque text-colour pixels count.
                    ' Untouched bitmap pixels are transparent, so they never equal Black.
                    If picture.GetPixel(x, y).ToArgb() = colour.ToArgb() Then Return True
                Next
            Next
        End Using
        Return False
    End Function

    <Fact>
    Public Sub PaintsFillOverBorderWithTheirAlphasAndTheTextColour()
        AssertLayers(Color.Red, 120, Color.Blue, 130, Edge())
        ' Rows in the lower half must match the same blend, so the left edge has no vertical
        ' shading.
        For y = 24 To 33
            AssertLayers(Color.Red, 120, Color.Blue, 130, Edge(y))
        Next
        ' Each property change must show up in the next DrawToBitmap, which checks that the new
        ' values are used.
        button.cAlphaFill = 200
        button.cColorFill = Color.Lime
        AssertLayers(Color.Lime, 200, Color.Blue, 130, Edge())
        button.cAlphaBorder = 40
        button.cColorBorder = Color.Yellow
        AssertLayers(Color.Lime, 200, Color.Yellow, 40, Edge())

        button.Text = "WWW"
        ' A large bold font makes the strokes thick enough to hold solid text-colour pixels.
        button.Font = New Font(FontFamily.GenericSansSerif, 20, FontStyle.Bold)
        button.cColorText = Color.Black
        Assert.True(HasTextIn(Color.Black))
        button.cColorText = Color.White
        Assert.True(HasTextIn(Color.White))
        Assert.False(HasTextIn(Color.Black))
    End Sub

    <Fact>
    Public Sub APartialRepaintDrawsItsPartAsTheWholePaintDoes()
        button.Text = "WWW"
        Dim part As New Rectangle(10, 15, 60, 20)
        Using whole As New Bitmap(button.Width, button.Height), strip As New Bitmap(button.Width, button.Height)
            button.PaintPart(whole, button.ClientRectangle)
            button.PaintPart(strip, part)
            ' Right and Bottom are exclusive, so the loops cover only the pixels inside the part.
            For x = part.Left To part.Right - 1
                For y = part.Top To part.Bottom - 1
                    Assert.Equal(whole.GetPixel(x, y).ToArgb(), strip.GetPixel(x, y).ToArgb())
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub HoverAndPressUseFillAlphaHundredUntilLeftAndReleased()
        button.Mouse(True, False)
        AssertLayers(Color.Red, 100, Color.Blue, 130, Edge())
        ' This leaves but presses, and fill alpha stays 100. Only leaving and releasing restores
        ' the default 120, while border alpha stays 130 throughout.
        button.Mouse(False, True)
        AssertLayers(Color.Red, 100, Color.Blue, 130, Edge())
        button.Mouse(False, False)
        AssertLayers(Color.Red, 120, Color.Blue, 130, Edge())
    End Sub
End Class
