Namespace Composition

    ''' <summary>
    ''' A thin vertical line, centred in its bounds, with a margin above and below.
    ''' </summary>
    Public Class SW08SeparatorVisual
        Inherits Visual

        Private Const SEPARATOR_WIDTH As Integer = 6
        Private Const SEPARATOR_MARGIN As Integer = 3

        Public Sub New(ByVal element As UIElement)
            MyBase.New(element)
        End Sub

        Public Overrides Function GetPreferredWidth() As Integer
            Return SEPARATOR_WIDTH
        End Function

        Public Overrides Sub Paint(ByVal g As Graphics)
            Dim x As Integer = Bounds.X + Bounds.Width \ 2
            g.DrawLine(SystemPens.ControlDark, x, Bounds.Top + SEPARATOR_MARGIN, x, Bounds.Bottom - SEPARATOR_MARGIN - 1)
        End Sub

    End Class

End Namespace
