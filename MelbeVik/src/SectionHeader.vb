''' <summary>
''' The title line of a section: draws its image (TransparentColor left out), then its text, and
''' a line along each side that DrawTop, DrawBottom, DrawLeft and DrawRight ask for. Active,
''' DynamicResponse and GradientMode are kept but not drawn.
''' </summary>
Public Class SectionHeader
    Inherits Control

    Public Property Active As Boolean
    Public Property DrawTop As Boolean
    Public Property DrawBottom As Boolean
    Public Property DrawLeft As Boolean
    Public Property DrawRight As Boolean
    Public Property DynamicResponse As Boolean
    Public Property LeftAligned As Boolean
    Public Property TrimText As Boolean
    Public Property WrapText As Boolean
    Public Property GradientMode As LinearGradientMode
    Public Property Image As Image
    Public Property TransparentColor As Color

    Public Sub New()
        ' With UserPaint and AllPaintingInWmPaint, OnPaint draws the whole control, double
        ' buffered. ResizeRedraw repaints on every resize, so the centred image and side lines
        ' follow the new size.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        ' Changing the text does not repaint a user-painted control, so Invalidate queues a
        ' repaint.
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)

        Dim textBounds As Rectangle = ClientRectangle
        ' Leaves a 3-pixel margin on each side: a 200-wide header gives text bounds from x=3,
        ' width 194.
        textBounds.Inflate(-3, 0)

        If Image IsNot Nothing Then
            Dim attributes As New ImageAttributes()
            ' The low and high keys are equal, so only pixels of exactly TransparentColor are left
            ' out.
            attributes.SetColorKey(TransparentColor, TransparentColor)
            ' Integer division centres the image: a 16-high image in a 24-high header starts at
            ' y=4.
            Dim top As Integer = (Height - Image.Height) \ 2
            e.Graphics.DrawImage(Image, New Rectangle(textBounds.Left, top, Image.Width, Image.Height), 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, attributes)
            attributes.Dispose()
            ' With a 16-wide image, the text moves from x=3 to x=22 and its width shrinks from 194
            ' to 175.
            textBounds.X += Image.Width + 3
            textBounds.Width -= Image.Width + 3
        End If

        Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter
        flags = flags Or If(LeftAligned, TextFormatFlags.Left, TextFormatFlags.HorizontalCenter)
        flags = flags Or If(WrapText, TextFormatFlags.WordBreak, TextFormatFlags.SingleLine)
        If TrimText Then flags = flags Or TextFormatFlags.EndEllipsis
        TextRenderer.DrawText(e.Graphics, Text, Font, textBounds, ForeColor, flags)

        ' The last pixel column and row, so the side lines stay inside the control.
        Dim right As Integer = Width - 1
        Dim bottom As Integer = Height - 1
        If DrawTop Then e.Graphics.DrawLine(SystemPens.ControlDark, 0, 0, right, 0)
        If DrawBottom Then e.Graphics.DrawLine(SystemPens.ControlDark, 0, bottom, right, bottom)
        If DrawLeft Then e.Graphics.DrawLine(SystemPens.ControlDark, 0, 0, 0, bottom)
        If DrawRight Then e.Graphics.DrawLine(SystemPens.ControlDark, right, 0, right, bottom)
    End Sub

End Class
