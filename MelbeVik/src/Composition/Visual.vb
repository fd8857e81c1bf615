Namespace Composition

    ''' <summary>
    ''' Draws one element in the rectangle its host lays it out in. Bounds are in the host
    ''' control's client coordinates.
    ''' </summary>
    Public MustInherit Class Visual

        Private ReadOnly mElement As UIElement
        Private mBounds As Rectangle

        Protected Sub New(ByVal element As UIElement)
            mElement = element
        End Sub

        Public ReadOnly Property Element() As UIElement
            Get
                Return mElement
            End Get
        End Property

        Public Property Bounds() As Rectangle
            Get
                Return mBounds
            End Get
            Friend Set(ByVal value As Rectangle)
                mBounds = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing until the element is added to a host.
        ''' </summary>
        Public Function GetHost() As ElementHost
            Return mElement.Host
        End Function

        ''' <summary>
        ''' Maps a point relative to this visual's bounds to screen coordinates.
        ''' </summary>
        Public Function PointToScreen(ByVal point As Point) As Point
            Return GetHost().ParentControl.PointToScreen(New Point(mBounds.X + point.X, mBounds.Y + point.Y))
        End Function

        ''' <summary>
        ''' Repaints this visual's part of the host control.
        ''' </summary>
        Public Sub Invalidate()
            Dim host As ElementHost = GetHost()
            If host IsNot Nothing Then
                host.ParentControl.Invalidate(mBounds)
            End If
        End Sub

        ''' <summary>
        ''' The width the visual asks for. The host gives it its full height.
        ''' </summary>
        Public MustOverride Function GetPreferredWidth() As Integer

        Public MustOverride Sub Paint(ByVal g As Graphics)

    End Class

End Namespace
