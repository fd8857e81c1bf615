Namespace Composition

    ''' <summary>
    ''' Ties elements to the control that lays them out and paints them. In reduced mode buttons
    ''' show only their image, and their text is left to tool tips.
    ''' </summary>
    Public Class ElementHost

        Private ReadOnly mParentControl As Control
        Private mReducedMode As Boolean

        Public Sub New(ByVal parentControl As Control)
            mParentControl = parentControl
        End Sub

        Public ReadOnly Property ParentControl() As Control
            Get
                Return mParentControl
            End Get
        End Property

        ''' <summary>
        ''' Changing the mode lays the elements out again.
        ''' </summary>
        Public Property ReducedMode() As Boolean
            Get
                Return mReducedMode
            End Get
            Set(ByVal value As Boolean)
                mReducedMode = value
                mParentControl.PerformLayout()
                mParentControl.Invalidate()
            End Set
        End Property

    End Class

End Namespace
