''' <summary>
''' Filters a tree view by FilterString: a node stays while its text holds the string (case
''' ignored) or one of its descendants stays, so the path to every match stays whole. The nodes
''' taken out are kept and come back when the string changes. Rebuild takes the tree as it then
''' stands as the whole tree; a tree filled again with new roots is taken whole by the next
''' FilterString as well.
''' </summary>
Friend Class FilteredTreeViewManager

    Private mTree As TreeView
    Private mFilterString As String
    Private mFilter As TreeFilterDelegate = _
        Function(filterString As String, filterItem As TreeNode) _
            filterString Is Nothing OrElse filterItem.Text.IndexOf(filterString, StringComparison.CurrentCultureIgnoreCase) >= 0

    ' The whole tree: its roots, and every node's children in their order.
    Private mRoots As New List(Of TreeNode)
    Private mChildren As New Dictionary(Of TreeNode, List(Of TreeNode))

    Public Sub New(ByVal tree As TreeView)
        mTree = tree
    End Sub

    Public Property FilterString() As String
        Get
            Return mFilterString
        End Get
        Set(ByVal value As String)
            mFilterString = value
            For Each node As TreeNode In mTree.Nodes
                If Not mRoots.Contains(node) Then
                    Rebuild()
                    Return
                End If
            Next
            ApplyFilter()
        End Set
    End Property

    Public Sub Rebuild()
        mRoots.Clear()
        mChildren.Clear()
        For Each node As TreeNode In mTree.Nodes
            mRoots.Add(node)
            Remember(node)
        Next
        ApplyFilter()
    End Sub

    Private Sub Remember(ByVal node As TreeNode)
        Dim children As New List(Of TreeNode)
        For Each child As TreeNode In node.Nodes
            children.Add(child)
            Remember(child)
        Next
        mChildren(node) = children
    End Sub

    Private Sub ApplyFilter()
        mTree.BeginUpdate()
        mTree.Nodes.Clear()
        For Each node As TreeNode In mRoots
            If Keep(node) Then mTree.Nodes.Add(node)
        Next
        mTree.ExpandAll()
        mTree.EndUpdate()
    End Sub

    ''' <summary>
    ''' Puts back the node's children that stay, and tells whether the node itself stays.
    ''' </summary>
    Private Function Keep(ByVal node As TreeNode) As Boolean
        node.Nodes.Clear()
        For Each child As TreeNode In mChildren(node)
            If Keep(child) Then node.Nodes.Add(child)
        Next
        Return node.Nodes.Count > 0 OrElse mFilter(mFilterString, node)
    End Function

End Class
