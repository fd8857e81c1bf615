''' <summary>
''' A bar that lays its elements out left to right, at their preferred widths and its full
''' height, and paints them. It raises the elements' MouseEnter and MouseLeave as the mouse moves
''' over them, and ButtonClicked for a left click on a button.
''' </summary>
Public Class CommandBar
    Inherits Control

    ''' <summary>
    ''' This is one host shared by every element and assigned to each one as it is inserted.
    ''' </summary>
    Private ReadOnly mElementHost As Composition.ElementHost
    Private ReadOnly mElements As ElementCollection
    ''' <summary>
    ''' This is the element under the mouse, kept so that enter and leave are raised once per change
    ''' rather than on every move.
    ''' </summary>
    Private mHotElement As Composition.UIElement

    Public Sub New()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or _
            ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        mElementHost = New Composition.ElementHost(Me)
        ' The host is created first because ElementCollection.InsertItem reads mElementHost.
        mElements = New ElementCollection(Me)
    End Sub

    Public ReadOnly Property ElementHost() As Composition.ElementHost
        Get
            Return mElementHost
        End Get
    End Property

    Public ReadOnly Property Elements() As ElementCollection
        Get
            Return mElements
        End Get
    End Property

    Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
        MyBase.OnLayout(levent)
        ' Elements start at Padding.Left and sit at y 0 at full height. With Padding.Left 2 and
        ' widths 65 and 6, the bounds start at x 2 and 67.
        Dim x As Integer = Me.Padding.Left
        For Each element As Composition.UIElement In mElements
            Dim width As Integer = element.Visual.GetPreferredWidth()
            element.Visual.Bounds = New Rectangle(x, 0, width, Me.ClientSize.Height)
            x += width
        Next
        ' This repaints everything, because any element's bounds may have moved.
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        For Each element As Composition.UIElement In mElements
            ' Only elements that overlap the clip area repaint, so a single button's Invalidate
            ' redraws just that button.
            If element.Visual.Bounds.IntersectsWith(e.ClipRectangle) Then
                element.Visual.Paint(e.Graphics)
            End If
        Next
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim element As Composition.UIElement = GetElementAt(e.Location)
        ' Moving within the same element raises nothing. A change raises leave on the old element
        ' before enter on the new one.
        If element IsNot mHotElement Then
            If mHotElement IsNot Nothing Then
                mHotElement.NotifyMouseLeave()
            End If
            mHotElement = element
            If element IsNot Nothing Then
                element.NotifyMouseEnter(ToElementArgs(element, e))
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        ' Clearing the hot element means that coming back into the bar raises MouseEnter again.
        If mHotElement IsNot Nothing Then
            mHotElement.NotifyMouseLeave()
            mHotElement = Nothing
        End If
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' TryCast gives Nothing for elements that are not buttons, such as separators, so
            ' clicks on them are dropped.
            Dim button As ButtonElement = TryCast(GetElementAt(e.Location), ButtonElement)
            If button IsNot Nothing Then
                button.NotifyClick(ToElementArgs(button, e))
            End If
        End If
    End Sub

    Private Function GetElementAt(ByVal location As Point) As Composition.UIElement
        For Each element As Composition.UIElement In mElements
            ' Laid-out bounds do not overlap, so at most one element matches. Points past the last
            ' element give Nothing.
            If element.Visual.Bounds.Contains(location) Then
                Return element
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The same event, with its location made relative to the element's bounds.
    ''' </summary>
    Private Shared Function ToElementArgs(ByVal element As Composition.UIElement, ByVal e As MouseEventArgs) As MouseEventArgs
        Dim bounds As Rectangle = element.Visual.Bounds
        ' For an element at x 67, a click at (70, 10) becomes (3, 10).
        Return New MouseEventArgs(e.Button, e.Clicks, e.X - bounds.X, e.Y - bounds.Y, e.Delta)
    End Function

    ''' <summary>
    ''' Adding an element attaches it to the bar's host and lays the bar out again.
    ''' </summary>
    Public Class ElementCollection
        Inherits System.Collections.ObjectModel.Collection(Of Composition.UIElement)

        Private ReadOnly mOwner As CommandBar

        Friend Sub New(ByVal owner As CommandBar)
            mOwner = owner
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Composition.UIElement)
            MyBase.InsertItem(index, item)
            ' The host is assigned before the layout, because GetPreferredWidth may read it
            ' through GetHost.
            item.Host = mOwner.mElementHost
            mOwner.PerformLayout()
        End Sub

    End Class

End Class
