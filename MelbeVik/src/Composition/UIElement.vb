Namespace Composition

    ''' <summary>
    ''' One item of an element host, such as a button or a separator. Its Visual is created on first
    ''' use by CreateDefaultVisualOverride. Mouse positions in MouseEnter are relative to the
    ''' visual's bounds.
    ''' </summary>
    Public Class UIElement

        Public Event MouseEnter As MouseEventHandler
        Public Event MouseLeave As EventHandler

        Private mVisual As Visual
        Private mHost As ElementHost

        ''' <summary>
        ''' Whether the element takes part in tab order. The hosts here take no keyboard focus, so
        ''' only overrides use it.
        ''' </summary>
        Protected Overridable Function GetDefaultTabStop() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' An element without a visual of its own returns Nothing, and reading Visual then throws.
        ''' </summary>
        Protected Overridable Function CreateDefaultVisualOverride() As Visual
            Return Nothing
        End Function

        Public ReadOnly Property Visual() As Visual
            Get
                If mVisual Is Nothing Then
                    mVisual = CreateDefaultVisualOverride()
                    If mVisual Is Nothing Then
                        Throw New InvalidOperationException(ExceptionResources.ExNoVisual)
                    End If
                End If
                Return mVisual
            End Get
        End Property

        ''' <summary>
        ''' Set when the element is added to a host's elements.
        ''' </summary>
        Friend Property Host() As ElementHost
            Get
                Return mHost
            End Get
            Set(ByVal value As ElementHost)
                mHost = value
            End Set
        End Property

        Friend Sub NotifyMouseEnter(ByVal e As MouseEventArgs)
            RaiseEvent MouseEnter(Me, e)
        End Sub

        Friend Sub NotifyMouseLeave()
            RaiseEvent MouseLeave(Me, EventArgs.Empty)
        End Sub

    End Class

End Namespace
