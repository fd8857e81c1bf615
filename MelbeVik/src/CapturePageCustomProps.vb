''' <summary>
''' Shows a filterable, checkable list of custom properties, plus a box for proposing a new property
''' name. A FilteredListViewManager wraps PropertiesList. Callers fill it through AddItem,
''' RemoveItem and ClearItems inside BeginUpdate/EndUpdate. The filter box and the captured-only
''' checkbox choose the string and predicate it applies. A valid new name only raises
''' AddCustomPropertyClicked, and unchecking an item asks for confirmation first. Check handlers are
''' attached only in EndUpdate, so no check events are forwarded before the first update bracket
''' ends.
''' </summary>
Public Class CapturePageCustomProps

    Public Event AddCustomPropertyClicked As EventHandler
    Public Event ItemChecked As ItemCheckedEventHandler

    Private mFilterManager As FilteredListViewManager

    ''' <summary>
    ''' Keeps items whose text contains the filter string, ignoring case, and keeps every item when
    ''' the string is Nothing. For example, "auth" matches "Author".
    ''' </summary>
    Private mFilterDefaultPredicate As ListFilterDelegate = _
        Function(filterString As String, filterItem As ListViewItem) _
            filterString Is Nothing OrElse filterItem.Text.IndexOf(filterString, StringComparison.CurrentCultureIgnoreCase) >= 0

    ''' <summary>
    ''' Applies the same text test but also drops unchecked items, so only captured properties stay
    ''' visible.
    ''' </summary>
    Private mFilterUncheckedPredicate As ListFilterDelegate = _
        Function(filterString As String, filterItem As ListViewItem) _
            filterItem.Checked AndAlso (filterString Is Nothing OrElse filterItem.Text.IndexOf(filterString, StringComparison.CurrentCultureIgnoreCase) >= 0)

    Public Sub New()

        InitializeComponent()

        mFilterManager = New FilteredListViewManager(Me.PropertiesList)

        Me.PropertiesList.SmallImageList = Me.CustomPropertyImages

    End Sub

    Private Sub AddText_KeyUp(sender As Object, e As KeyEventArgs) Handles AddText.KeyUp

        ' Enter reuses the button's enabled state, so it passes the same validation as clicking.
        ' Handled stops the key from being processed further.
        If (e.KeyCode = Keys.Enter AndAlso Me.AddButton.Enabled) Then

            AddButton_Click(Me.AddButton, EventArgs.Empty)
            e.Handled = True

        End If

    End Sub

    Private Sub AddText_TextChanged(sender As Object, e As EventArgs) Handles AddText.TextChanged

        ' Rejects names that are blank, start or end with whitespace, or match an existing item
        ' ignoring case. For example, " Title" is rejected, and "title" is rejected when "Title"
        ' is listed.
        If Me.AddText.Text.Trim.Length = 0 OrElse Char.IsWhiteSpace(Me.AddText.Text(0)) OrElse _
                Char.IsWhiteSpace(Me.AddText.Text(Me.AddText.Text.Length - 1)) OrElse _
                Me.mFilterManager.Items.Where(Function(cp) String.Equals(cp.Text, Me.AddText.Text, StringComparison.OrdinalIgnoreCase)).Count > 0 Then

            Me.AddButton.Enabled = False

        Else

            Me.AddButton.Enabled = True

        End If

    End Sub

    Private Sub AddButton_Click(sender As Object, e As EventArgs) Handles AddButton.Click

        ' The control adds nothing itself and leaves the adding to the event's handler.
        RaiseEvent AddCustomPropertyClicked(Me, EventArgs.Empty)

    End Sub

    Private Sub mFilterManager_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs)

        ' Only unchecking prompts. Any answer but Yes sets NewValue back to Checked, which cancels
        ' the change.
        If e.NewValue = CheckState.Unchecked Then

            If MessageBox.Show(Strings.ctlCaptureModel_UncapCPConfirmMessage, Strings.ctlCaptureModel_UncapCPConfirmTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> System.Windows.Forms.DialogResult.Yes Then
                e.NewValue = CheckState.Checked
            End If

        End If

    End Sub

    Private Sub mFilterManager_ItemChecked(sender As Object, e As System.Windows.Forms.ItemCheckedEventArgs)

        RaiseEvent ItemChecked(Me, e)

    End Sub

    Private Sub FilterText_TextChanged(sender As Object, e As EventArgs) Handles FilterText.TextChanged

        Me.mFilterManager.FilterString = Me.FilterText.Text

    End Sub

    Private Sub CapturedOnlyCheck_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CapturedOnlyCheck.CheckedChanged

        If Me.CapturedOnlyCheck.Checked Then

            Me.mFilterManager.Filter = Me.mFilterUncheckedPredicate

        Else

            Me.mFilterManager.Filter = Me.mFilterDefaultPredicate

        End If

        ' Assigns FilterString to itself after the predicate swap, the same property the filter
        ' box sets.
        Me.mFilterManager.FilterString = Me.mFilterManager.FilterString

    End Sub

    Private Sub MissingCustomPropsLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles MissingCustomPropsLink.LinkClicked

    End Sub

    Private Sub NoCustomPropertiesLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles NoCustomPropertiesLink.LinkClicked

    End Sub

    Public Function GetItem(index As Integer) As ListViewItem

        Return mFilterManager.Items(index)

    End Function

    Public Sub RemoveItem(item As ListViewItem)

        Me.mFilterManager.Items.Remove(item)

    End Sub

    Public Function AreSomeMissing() As Boolean

        ' Every item's Tag must be a CustomPropertyPaneTag. Any other type makes DirectCast throw,
        ' and a Nothing tag fails on IsMissing.
        Return Me.mFilterManager.Items.Any(Function(v) DirectCast(v.Tag, CustomPropertyPaneTag).IsMissing)

    End Function

    Public Sub AddItem(item As ListViewItem)

        ' Unchecked items get state image 0 before being added, while checked items keep their
        ' own.
        If Not item.Checked Then
            item.StateImageIndex = 0
        End If

        Me.mFilterManager.Items.Add(item)

    End Sub

    Public Sub ClearItems()

        Me.mFilterManager.Items.Clear()

    End Sub

    Public Sub BeginUpdate()

        Me.PropertiesList.BeginUpdate()

        ' Detaching stops bulk changes from prompting or raising ItemChecked. Each BeginUpdate
        ' should be matched by one EndUpdate.
        RemoveHandler Me.mFilterManager.ItemCheck, AddressOf mFilterManager_ItemCheck
        RemoveHandler Me.mFilterManager.ItemChecked, AddressOf mFilterManager_ItemChecked

    End Sub

    Public Sub EndUpdate()

        Me.PropertiesList.EndUpdate()

        AddHandler Me.mFilterManager.ItemCheck, AddressOf mFilterManager_ItemCheck
        AddHandler Me.mFilterManager.ItemChecked, AddressOf mFilterManager_ItemChecked

    End Sub

End Class

Friend Class CustomPropertyPaneTag

    Public IsMissing As Boolean

End Class
