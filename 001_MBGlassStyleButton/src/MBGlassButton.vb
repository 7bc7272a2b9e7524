' Draws a Button as a rounded, two-band glass face in place of the standard look. The color
' properties keep a base color and a copy of it with the chosen alpha, and every setter and mouse
' handler calls isChanged to force a repaint. OnPaint reads the hover and press flags to pick the
' fill alpha. It fills border and fill layers for a lower body band and an upper shine band, lays
' white gradients over both, and then centers the text. DrawRoundRectangle turns a rectangle and
' four corner sizes into a filled GraphicsPath.
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Drawing

Public Class MBGlassButton

    Inherits Button


#Region "Form Variables"
    ''' <summary>
    ''' Default alphas for the border and fill layers, from 0 to 255. They are combined with the
    ''' base colors whenever a color or alpha changes.
    ''' </summary>
    Private cAlpBorder As Byte = 130
    Private cAlpFill As Byte = 120
    ''' <summary>
    ''' Each _cBorder and _cFill pair holds the painted color (base color plus alpha), while the
    ''' matching "Value" field holds the base color the caller set. Until a base color is set it is
    ''' Color.Empty, so FromArgb yields black at the given alpha.
    ''' </summary>
    Private _cBorder As Color
    Private _cBorderValue As Color
    Private _cFill As Color
    Private _cFillValue As Color
    Private mouseIsOver As Boolean
    Private mouseIsDown As Boolean

    Private WithEvents MBWCTimer As Timer
#End Region

#Region "Properties"

    Property cColorText() As Color
        Get
            Return Me.ForeColor
        End Get
        Set(ByVal value As Color)
            Me.ForeColor = value
            isChanged()
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the base color and rebuilds the alpha-blended copy at once. It then
    ''' requests a repaint, so the new color appears on the next paint.
    ''' </summary>
    Property cColorBorder() As Color
        Get
            Return Me._cBorderValue
        End Get
        Set(ByVal value As Color)
            Me._cBorderValue = value
            Me._cBorder = Color.FromArgb(cAlpBorder, Me._cBorderValue)
            isChanged()
        End Set
    End Property

    ''' <summary>
    ''' The alpha setter rebuilds _cBorder from the stored base color, so the base color and alpha
    ''' can be set in either order.
    ''' </summary>
    Property cAlphaBorder() As Byte
        Get
            Return Me.cAlpBorder
        End Get
        Set(ByVal value As Byte)
            If value <= 255 AndAlso value >= 0 Then
                Me.cAlpBorder = value
                Me._cBorder = Color.FromArgb(cAlpBorder, Me._cBorderValue)
                isChanged()
            Else
                Throw (New System.ArgumentOutOfRangeException("cAlphaBorder"))
            End If
        End Set
    End Property

    Property cColorFill() As Color
        Get
            Return Me._cFillValue
        End Get
        Set(ByVal value As Color)
            Me._cFillValue = value
            Me._cFill = Color.FromArgb(cAlpFill, Me._cFillValue)
            isChanged()
        End Set
    End Property

    ''' <summary>
    ''' The same pattern as cAlphaBorder, but for the fill layer. While the mouse is over or down,
    ''' OnPaint replaces this alpha with 100.
    ''' </summary>
    Property cAlphaFill() As Byte
        Get
            Return Me.cAlpFill
        End Get
        Set(ByVal value As Byte)
            If value <= 255 AndAlso value >= 0 Then
                Me.cAlpFill = value
                Me._cFill = Color.FromArgb(cAlpFill, Me._cFillValue)
                isChanged()
            Else
                Throw (New System.ArgumentOutOfRangeException("cAlphaFill"))
            End If
        End Set
    End Property

#End Region

#Region "Constructor"

    Public Sub New()


        ' UserPaint with AllPaintingInWmPaint leaves all drawing to OnPaint. ResizeRedraw repaints
        ' the control whenever it is resized, because every band is sized from the client
        ' rectangle.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or _
                     ControlStyles.UserPaint Or _
                     ControlStyles.ResizeRedraw Or _
                     ControlStyles.Opaque Or _
                     ControlStyles.DoubleBuffer, True)

        ' Timer for AutoChange
        MBWCTimer = New Timer
        MBWCTimer.Enabled = True
        MBWCTimer.Interval = 100
    End Sub

#End Region

    ''' <summary>
    ''' Every property setter and mouse override funnels through here. Invalidate only queues a
    ''' repaint, so several changes in a row produce a single OnPaint.
    ''' </summary>
    Private Sub isChanged()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Each mouse override calls the base first, so the Button's own event raising and click
    ''' handling still run, and only then flips the flag OnPaint reads.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        MyBase.OnMouseEnter(e)
        mouseIsOver = True
        isChanged()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        mouseIsOver = False
        isChanged()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal mevent As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(mevent)
        mouseIsDown = True
        isChanged()
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal mevent As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(mevent)
        mouseIsDown = False
        isChanged()
    End Sub


    ''' <summary>
    ''' The drawing order matters: border layer, fill layer, gradient overlays and then text. Each
    ''' later layer is alpha-blended over the earlier ones.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        ' Variablen für Buttonbereich
        Dim borderRadius() As Byte = {5, 5, 5, 5}
        Dim bodyY As Integer
        Dim shineY As Integer
        Dim bodyHeight As Integer
        Dim shineHeight As Integer

        ' Create Brushes
        Dim borderBrush As Brush
        Dim fillBrush As Brush

        ' Hover and press look the same: the fill alpha drops to a fixed 100 (from the default
        ' 120), and the border keeps its configured alpha.
        If mouseIsOver OrElse mouseIsDown Then
            _cBorder = Color.FromArgb(cAlpBorder, _cBorderValue)
            _cFill = Color.FromArgb(100, _cFillValue)
        Else
            _cBorder = Color.FromArgb(cAlpBorder, _cBorderValue)
            _cFill = Color.FromArgb(cAlpFill, _cFillValue)
        End If

        ' Clear old picture
        e.Graphics.Clear(Color.Transparent)

        ' Generate new picture
        bodyY = CInt(Me.ClientRectangle.Y + (Me.ClientRectangle.Height / 2))
        shineY = Me.ClientRectangle.Y
        ' For a client height of 40 at Y 0, the body starts at 20 and is 20 high, while the shine
        ' starts at 0 and is 22 high, so the halves overlap by 2 pixels. CInt rounds halves to
        ' even, so a height of 41 gives 20, not 21.
        bodyHeight = CInt(Me.ClientRectangle.Height / 2)
        shineHeight = CInt(Me.ClientRectangle.Height / 2 + 2)

        borderBrush = New SolidBrush(_cBorder)
        fillBrush = New SolidBrush(_cFill)

        ' With a client size of 100 by 40, the shine covers rows 1 to 20 and the body covers rows
        ' 21 to 38, both at x 1 with width 98. This leaves a one-pixel margin on the left, the
        ' right and the top. The border and the fill use the same rectangle, so the fill is
        ' blended directly over the border color.
        DrawRoundRectangle(e.Graphics, borderBrush, 1, bodyY + 1, _
                            Me.ClientRectangle.Width - 2, bodyHeight - 2, borderRadius)

        DrawRoundRectangle(e.Graphics, borderBrush, 1, shineY + 1, _
                              Me.ClientRectangle.Width - 2, shineHeight - 2, borderRadius)

        DrawRoundRectangle(e.Graphics, fillBrush, 1, bodyY + 1, _
                               Me.ClientRectangle.Width - 2, bodyHeight - 2, _
                              borderRadius)

        DrawRoundRectangle(e.Graphics, fillBrush, 1, shineY + 1, _
                              Me.ClientRectangle.Width - 2, shineHeight - 2, _
                             borderRadius)

        Dim gradientBody As LinearGradientBrush
        Dim gradientShine As LinearGradientBrush

        ' Body gradient: transparent white at the top, rising to alpha 70 at the bottom. For
        ' height 40 it runs from y 22 to y 39, so the lower band brightens toward its bottom edge.
        gradientBody = New LinearGradientBrush( _
                                   New Point(Me.ClientRectangle.X, bodyY + 2), _
                                   New Point(Me.ClientRectangle.X, bodyY + bodyHeight - 1), _
                                   Color.FromArgb(0, 255, 255, 255), _
                                   Color.FromArgb(70, 255, 255, 255))

        ' Shine gradient: alpha 80 white at the top, fading to transparent. For height 40 it runs
        ' from y 2 to y 20, which gives the glossy upper highlight.
        gradientShine = New LinearGradientBrush( _
                                        New Point(Me.ClientRectangle.X, shineY + 2), _
                                        New Point(Me.ClientRectangle.X, shineY + shineHeight - 2), _
                                         Color.FromArgb(80, 255, 255, 255), _
                                         Color.FromArgb(0, 255, 255, 255))

        ' The overlays start at x 2 with width minus 4, so a thin strip of the border and fill
        ' layers stays uncovered at each side.
        DrawRoundRectangle(e.Graphics, gradientBody, 2, bodyY + 1, _
                               Me.ClientRectangle.Width - 4, bodyHeight - 2, _
                               borderRadius)

        DrawRoundRectangle(e.Graphics, gradientShine, 2, shineY + 1, _
                               Me.ClientRectangle.Width - 4, shineHeight - 2, _
                               borderRadius)
        ' All four brushes are created anew on every paint, so they are released here before the
        ' text pass.
        borderBrush.Dispose()
        fillBrush.Dispose()
        gradientBody.Dispose()
        gradientShine.Dispose()


        ' Draw text
        Dim format As StringFormat

        ' Centering on both axes around the client midpoint places the text in the middle of the
        ' whole button. A single line of text then lies across the boundary between the two bands.
        format = New StringFormat()
        format.Alignment = StringAlignment.Center
        format.LineAlignment = StringAlignment.Center

        Using textBrush As New SolidBrush(Me.ForeColor)
            e.Graphics.DrawString(Me.Text, _
                                    Me.Font, textBrush, _
                                    CSng(Me.ClientRectangle.Width / 2), CSng(Me.ClientRectangle.Height / 2), _
                                    format)
        End Using
        format.Dispose()

    End Sub


    ''' <summary>
    ''' The radius array holds arc box sizes in the order top-left, top-right, bottom-right,
    ''' bottom-left. The arc's bounding square is radius by radius, so a value of 5 gives corners of
    ''' about 2.5 pixels.
    ''' </summary>
    Private Sub DrawRoundRectangle(ByVal g As Graphics, _
                            ByVal brush As Brush, _
                            ByVal x As Integer, _
                            ByVal y As Integer, _
                            ByVal width As Integer, _
                            ByVal height As Integer, _
                            ByVal radius() As Byte)

        Dim path As GraphicsPath = New GraphicsPath()

        ' Only radius(0) decides between the rounded top and the square top, although radius(1)
        ' sizes the top-right arc. OnPaint always passes 5 for every corner, so only the arc
        ' branches run there.
        If radius(0) > 0 Then

            ' Top left corner
            path.AddArc(CSng(x), CSng(y), _
                            CSng(radius(0)), _
                            CSng(radius(0)), 180, 90)

            ' Roof line
            path.AddLine(CSng(x + radius(0)), CSng(y), CSng(x + width - radius(1)), CSng(y))

            ' Top right corner
            path.AddArc(CSng(x + width - radius(1)), CSng(y), _
                            CSng(radius(1)), _
                            CSng(radius(1)), 270, 90)

        Else

            ' Roof line not inset (default)
            path.AddLine(x, y, CSng(x + width), y)

        End If

        ' The bottom line is drawn at y + height - 1, one row above where the bottom arcs end.
        ' When the figure is filled, this makes the bottom edge one pixel shallower between the
        ' corners.
        If radius(2) > 0 Then

            ' Bottom right corner
            path.AddArc(CSng(x + width - radius(2)), _
                            CSng(y + height - radius(2)), _
                            CSng(radius(2)), _
                            CSng(radius(2)), 0, 90)

            ' Bottom line
            path.AddLine(CSng(x + width - radius(2)), _
                            CSng(y + height - 1), _
                            CSng(x + radius(3)), CSng(y + height - 1))

            ' Bottom left corner
            path.AddArc(CSng(x), CSng(y + height - radius(3)), _
                        CSng(radius(3)), _
                        CSng(radius(3)), 90, 90)

        Else

            ' Bottom lines not inset (default)
            path.AddLine(CSng(x + width), CSng(y), CSng(x + width), CSng(y + height))
            ' The square bottom branch starts a new segment at the top-right corner. This gives a
            ' straight right side down to the bottom, then a line back to the bottom-left corner.
            path.AddLine(CSng(x + width), CSng(y + height), x, y + height)

        End If

        ' Path closed automatically
        g.FillPath(brush, path)
        ' FillPath closes the figure implicitly, which adds the left side. The path is released
        ' after every call because a new one is built for each rectangle.
        path.Dispose()
    End Sub


End Class
