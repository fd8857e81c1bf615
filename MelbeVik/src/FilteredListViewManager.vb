''' <summary>
''' Filters a list view: Items holds every item, and the list shows those that Filter passes for
''' FilterString. Setting FilterString applies Filter again; setting Filter alone does not.
''' ItemCheck and ItemChecked pass on the list's events, except while this manager itself puts
''' items into the list or takes them out. An ItemCheck handler that puts NewValue back to
''' CurrentValue cancels the change: the tick stays and no ItemChecked goes on.
''' </summary>
Friend Class FilteredListViewManager

    Private WithEvents mList As ListView
    Private mFilterString As String
    Private mFilling As Boolean
    Private mCancelled As Boolean

    Public Event ItemCheck As ItemCheckEventHandler
    Public Event ItemChecked As ItemCheckedEventHandler

    Public Property Filter As ListFilterDelegate = _
        Function(filterString As String, filterItem As ListViewItem) _
            filterString Is Nothing OrElse filterItem.Text.IndexOf(filterString, StringComparison.CurrentCultureIgnoreCase) >= 0

    Public ReadOnly Property Items As IList(Of ListViewItem)

    Public Sub New(ByVal list As ListView)
        mList = list
        Items = New ItemCollection(Me)
    End Sub

    Public Property FilterString() As String
        Get
            Return mFilterString
        End Get
        Set(ByVal value As String)
            mFilterString = value
            mFilling = True
            mList.BeginUpdate()
            mList.Items.Clear()
            For Each item As ListViewItem In Items
                If Filter(mFilterString, item) Then mList.Items.Add(item)
            Next
            mList.EndUpdate()
            mFilling = False
        End Set
    End Property

    Private Sub mList_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles mList.ItemCheck
        If Not mFilling Then RaiseEvent ItemCheck(sender, e)
        ' Mono's ListView sets the item's Checked whatever NewValue says, then raises ItemChecked.
        mCancelled = e.NewValue = e.CurrentValue
    End Sub

    Private Sub mList_ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles mList.ItemChecked
        If mCancelled Then
            ' Puts the tick back unseen.
            mCancelled = False
            mFilling = True
            e.Item.Checked = Not e.Item.Checked
            mFilling = False
        ElseIf Not mFilling Then
            RaiseEvent ItemChecked(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Every item; an item added is shown at the end of the list when Filter passes it.
    ''' </summary>
    Private Class ItemCollection
        Inherits Collection(Of ListViewItem)

        Private mOwner As FilteredListViewManager

        Public Sub New(ByVal owner As FilteredListViewManager)
            mOwner = owner
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ListViewItem)
            MyBase.InsertItem(index, item)
            If mOwner.Filter(mOwner.mFilterString, item) Then
                mOwner.mFilling = True
                mOwner.mList.Items.Add(item)
                mOwner.mFilling = False
            End If
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Dim item As ListViewItem = Me(index)
            MyBase.RemoveItem(index)
            mOwner.mFilling = True
            mOwner.mList.Items.Remove(item)
            mOwner.mFilling = False
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            mOwner.mFilling = True
            mOwner.mList.Items.Clear()
            mOwner.mFilling = False
        End Sub
    End Class

End Class
