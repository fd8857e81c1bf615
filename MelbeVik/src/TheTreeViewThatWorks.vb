''' <summary>
''' Tree view whose default handling of window message 515 is skipped in DefWndProc. When AutoExpand
''' is set, double-clicking a node toggles its expansion instead. OnNodeMouseDoubleClick stores the
''' node, and OnDoubleClick then expands or collapses it after the base handling. mClickedNode is
''' cleared on every double-click, so a later double-click away from any node leaves the tree
''' unchanged.
''' </summary>
Public Class TheTreeViewThatWorks
    Inherits System.Windows.Forms.TreeView

    Private mAutoExpand As Boolean
    Private mClickedNode As TreeNode

    Public Property AutoExpand() As Boolean

        Get
            Return mAutoExpand
        End Get
        Set(ByVal value As Boolean)
            mAutoExpand = value
        End Set

    End Property

    Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)
        'Supress the LBUTTONDBLCK message
        If m.Msg = 515 Then Return
        MyBase.DefWndProc(m)

    End Sub

    Protected Overrides Sub OnNodeMouseDoubleClick(ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
        mClickedNode = e.Node
        MyBase.OnNodeMouseDoubleClick(e)
    End Sub

    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        MyBase.OnDoubleClick(e)

        If Me.mAutoExpand AndAlso mClickedNode IsNot Nothing Then
            If mClickedNode.IsExpanded Then
                mClickedNode.Collapse()
            Else
                mClickedNode.Expand()
            End If
        End If
        mClickedNode = Nothing

    End Sub

End Class
