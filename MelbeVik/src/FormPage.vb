' A wizard step that lists the inputs of the project group named by ProjectName and lets the user
' add, edit, delete and reorder them by calling through the task pane. PopulateInputList must run
' first because it stores the engine that RePopulateInputList reads; each rebuild also renumbers
' the inputs' Order values to match their list positions. The Test/Design buttons swap the list
' for an embedded FormRunner in the same table cell, and its applied results are forwarded to the
' task pane. Every button handler uses mTaskPane, so IRequiresTaskPane_Initialize has to be called
' before the page is used.
Imports System.ComponentModel

Partial Friend Class FormPage
    Implements IWizardStep(Of FormPage)
    Implements IRequiresTaskPane

#Region "Member Variables"

    Private WithEvents mController As WizardStepController(Of FormPage)
    ''' <summary>
    ''' The runner is created in test mode; its ApplySelected event is handled at the end of the
    ''' class and passes the results to the task pane.
    ''' </summary>
    Private WithEvents FormRunner As New FormRunner With {.TestMode = True}
    Private mProjectName As String
    Private mEngine As Engine
    Private mTaskPane As SWTaskPane
    ''' <summary>
    ''' True while the FormRunner occupies the list's cell; only btnTest_Click flips it.
    ''' </summary>
    Private mIsTestMode As Boolean
    ''' <summary>
    ''' Cell the list occupied before the swap to test mode, so switching back to design puts it in
    ''' the same place.
    ''' </summary>
    Private mListColumn As Integer
    Private mListRow As Integer

#End Region

#Region "Initialize"

    ' Controller initialization
    Public Sub Initialize(ByVal controller As WizardStepController(Of FormPage)) Implements IWizardStep(Of FormPage).Initialize
        mController = controller
    End Sub

    Public Sub IRequiresTaskPane_Initialize(ByVal taskPane As SWTaskPane) Implements IRequiresTaskPane.Initialize
        mTaskPane = taskPane
        ' The embedded runner shares this page's task pane, so it is assigned as soon as the pane
        ' arrives.
        Me.FormRunner.TaskPane = mTaskPane
    End Sub

    Public Sub ClearList()
        Me.lvwFormItems.Items.Clear()
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Return/Set the project name
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property ProjectName() As String
        Get
            Return Me.mProjectName
        End Get
        Set(ByVal Value As String)
            Me.mProjectName = Value
        End Set
    End Property

    ''' <summary>
    ''' Return the number of InputItem's in the FormPage's list 
    ''' </summary>
    ''' <value>None</value>
    ''' <returns>Integer</returns>
    ''' <remarks>
    ''' Returns the number of InputItem's in the FormPage's list.
    ''' Used to determine if the Next button is enabled or not.
    ''' </remarks>
    Public ReadOnly Property ItemCount() As Integer
        Get
            Return lvwFormItems.Items.Count
        End Get
    End Property

    ''' <summary>
    ''' Return whether the FormPage's list holds at least one input
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public ReadOnly Property IsValid() As Boolean Implements IWizardStep(Of FormPage).IsValid
        Get
            ' An empty list makes the step invalid, which the wizard uses to keep the user from
            ' moving on.
            Return ItemCount > 0
        End Get
    End Property

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Perform initial population of Project
    ''' </summary>
    ''' <param name="engine"></param>
    ''' <returns>Integer</returns>
    ''' <remarks>
    ''' Set up for repopulation and return the number of inputs
    ''' used to determine whether or not the Next/Back button is
    ''' enabled.
    ''' </remarks>
    Public Function PopulateInputList(ByVal engine As Engine) As Integer
        ' RePopulateInputList reads mEngine, so calling it before this has stored an engine fails
        ' on a Nothing reference.
        mEngine = engine
        Return RePopulateInputList()
    End Function

    ''' <summary>
    ''' Repopulate the Input list
    ''' </summary>
    ''' <returns>Integer</returns>
    ''' <remarks>
    ''' Returns the number of inputs in the Project that can be used to
    ''' determine whether or not the Next/Back button is enabled.  
    ''' The order value is set in the input object when it could
    ''' not be properly set in the methods that modify the order of the
    ''' inputs.
    ''' </remarks>
    Public Function RePopulateInputList() As Integer
        Dim lvItem As ListViewItem
        Dim iLoop As Integer
        Dim myInputs() As XpressInput
        Dim iCount As Integer

        ' Positions are 1-based; after the loop iCount is one past the last, so three inputs end
        ' at 4 and the method returns 3, while no inputs return 0.
        iCount = 1

        ' Clearing drops the selection, so the selection-dependent buttons are disabled until a
        ' row is chosen again.
        lvwFormItems.Items.Clear()

        ' disable buttons
        btnDelete.Enabled = False
        btnEdit.Enabled = False
        btnMoveDown.Enabled = False
        btnMoveUp.Enabled = False

        myInputs = mEngine.Group(Me.mProjectName).GetInputs(True)

        For iLoop = 0 To myInputs.Length - 1
            lvItem = New ListViewItem

            With myInputs(iLoop)
                lvItem = lvwFormItems.Items.Add(.InputName)
                lvItem.SubItems.Add(LocalizationHelper.GetInputLocalizedFromEnum(.InputType))
                lvItem.SubItems.Add(.Required)
                lvItem.SubItems.Add(.DefaultValue)
                lvItem.SubItems.Add(.CurrentValue)

                'based on inputtype, add a custom image.
                Select Case .InputType
                    Case XpressInputTypes.Text_Box
                        lvItem.ImageIndex = 0
                    Case XpressInputTypes.Numeric_Text_Box
                        lvItem.ImageIndex = 1
                    Case XpressInputTypes.Drop_Down
                        lvItem.ImageIndex = 2
                    Case XpressInputTypes.Check_Box
                        lvItem.ImageIndex = 4
                    Case XpressInputTypes.Spin_Button
                        lvItem.ImageIndex = 3

                End Select
                ' Stored orders are corrected to match list position; e.g. stored orders 1, 3, 4
                ' become 1, 2, 3, saving the second and third inputs and leaving the first
                ' untouched.
                If .Order <> iCount Then
                    .Order = iCount
                    mEngine.Group(mProjectName).Save(myInputs(iLoop), .InputName, "")
                End If
                iCount = iCount + 1
            End With

        Next

        Return iCount - 1

    End Function


    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' Adding is done entirely by the task pane.
        mTaskPane.ShowAddNewInput()
    End Sub


    Private Sub btnSetDefaults_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetDefaults.Click
        ' Reachable only in test mode, because the toggle enables this button only then.
        Me.FormRunner.BeginGeneration()
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        ' Reloads the runner's specification with blank options, again only available in test
        ' mode.
        Me.FormRunner.LoadSpecification(FormRunner.LoadOptions.Blank)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        DeleteInput()
    End Sub

    Private Sub DeleteInput()
        Dim sName As String
        Dim iIndex As Integer

        ' Only the first selected row is acted on.
        If lvwFormItems.SelectedItems.Count >= 1 Then
            sName = lvwFormItems.SelectedItems(0).Text

            If sName <> "" Then

                ' The index is captured before deletion so a neighbouring row can be selected
                ' afterwards.
                iIndex = lvwFormItems.SelectedItems(0).Index

                If mTaskPane.DeleteControl(sName) Then

                    ' When rows remain, the row now at the deleted index is selected, or the one
                    ' above it when that index is past the end; e.g. with 4 rows left after
                    ' deleting index 4, index 3 is selected.
                    If lvwFormItems.Items.Count > 0 Then

                        If lvwFormItems.Items.Count > iIndex Or iIndex = 0 Then
                            lvwFormItems.Items(iIndex).Selected = True
                        Else
                            lvwFormItems.Items(iIndex - 1).Selected = True
                        End If

                    Else
                        ' With nothing left to select, every selection-dependent button is turned
                        ' off.
                        btnDelete.Enabled = False
                        btnEdit.Enabled = False
                        btnMoveDown.Enabled = False
                        btnMoveUp.Enabled = False
                    End If

                Else
                    ' A failed deletion leaves the list as it was and only warns the user.
                    MessageBox.Show(Strings.ctlForm_UnabletoDeleteInput, "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        End If

    End Sub

    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        MoveUp()
    End Sub

    Private Sub MoveUp()
        Dim sName As String
        Dim iIndex As Integer

        If lvwFormItems.SelectedItems.Count >= 1 Then

            sName = lvwFormItems.SelectedItems(0).Text
            iIndex = lvwFormItems.SelectedItems(0).Index

            ' The top row has nowhere to move, so nothing is sent to the task pane.
            If iIndex > 0 Then
                If sName <> "" Then
                    If mTaskPane.MoveControlUp(sName) Then
                        ' The list is rebuilt to show the new order, and the moved input is
                        ' reselected one row higher; e.g. moving index 2 up selects index 1.
                        RePopulateInputList()
                        lvwFormItems.Items(iIndex - 1).Selected = True
                        lvwFormItems.Items(iIndex - 1).EnsureVisible()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        MoveDown()
    End Sub

    Private Sub MoveDown()
        Dim sName As String
        Dim iIndex As Integer

        If lvwFormItems.SelectedItems.Count >= 1 Then
            sName = lvwFormItems.SelectedItems(0).Text

            iIndex = lvwFormItems.SelectedItems(0).Index

            If iIndex < lvwFormItems.Items.Count Then
                If sName <> "" Then
                    If mTaskPane.MoveControlDown(sName) Then

                        ' After the rebuild the moved input sits one row lower, e.g. index 2
                        ' becomes 3, so that row is selected and scrolled into view.
                        RePopulateInputList()
                        lvwFormItems.Items(iIndex + 1).Selected = True
                        lvwFormItems.Items(iIndex + 1).EnsureVisible()

                    End If
                End If
            End If
        End If
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        EditInput()
    End Sub

    Private Sub EditInput()
        If lvwFormItems.SelectedItems.Count >= 1 Then
            Dim sName As String
            sName = lvwFormItems.SelectedItems(0).Text
            If sName <> "" Then
                mTaskPane.EditControl(sName)
            End If
        End If
    End Sub

    Private Sub lvwFormItems_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwFormItems.KeyDown
        ' Keyboard shortcuts run the same actions as the buttons: Enter edits, Up and Down reorder
        ' the selected input, Delete removes it.
        Select Case e.KeyCode
            Case Keys.Enter
                EditInput()
            Case Keys.Up
                MoveUp()
            Case Keys.Down
                MoveDown()
            Case Keys.Delete
                DeleteInput()
        End Select
    End Sub

    Private Sub lvwFormItems_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwFormItems.MouseDoubleClick
        ' Editing on double-click happens only when a row is selected.
        If lvwFormItems.SelectedItems IsNot Nothing AndAlso lvwFormItems.SelectedItems.Count > 0 Then
            EditInput()
        End If
    End Sub

    Private Sub lvwFormItems_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwFormItems.SelectedIndexChanged
        btnDelete.Enabled = True
        btnEdit.Enabled = True

        If lvwFormItems.SelectedItems.Count > 0 Then

            ' The last row cannot move down and the first cannot move up; with a single row both
            ' move buttons are disabled.
            If lvwFormItems.SelectedIndices(0) = lvwFormItems.Items.Count - 1 Then
                btnMoveDown.Enabled = False
            Else
                btnMoveDown.Enabled = True
            End If

            If lvwFormItems.SelectedIndices(0) = 0 Then
                btnMoveUp.Enabled = False
            Else
                btnMoveUp.Enabled = True
            End If

            btnDelete.Enabled = True
            btnEdit.Enabled = True
        Else
            ' No selection disables all four buttons, overriding the enabling at the top of this
            ' handler.
            btnMoveUp.Enabled = False
            btnMoveDown.Enabled = False

            btnDelete.Enabled = False
            btnEdit.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Test and Design share this handler; mIsTestMode decides which direction the swap goes.
    ''' </summary>
    Private Sub btnTest_Click(sender As Object, e As EventArgs) Handles btnTest.Click, btnDesign.Click

        If mIsTestMode Then
            TableLayoutPanel1.Controls.Remove(Me.FormRunner)
            TableLayoutPanel1.Controls.Add(Me.lvwFormItems, mListColumn, mListRow)
            ' Child index 0 brings the restored list to the front of the panel's z-order.
            TableLayoutPanel1.Controls.SetChildIndex(Me.lvwFormItems, 0)
        Else
            ' The cell is read before the list is removed, because after removal it is used to
            ' place the runner and later to restore the list.
            mListColumn = TableLayoutPanel1.GetColumn(Me.lvwFormItems)
            mListRow = TableLayoutPanel1.GetRow(Me.lvwFormItems)

            TableLayoutPanel1.Controls.Remove(Me.lvwFormItems)
            TableLayoutPanel1.Controls.Add(Me.FormRunner, mListColumn, mListRow)
            TableLayoutPanel1.Controls.SetChildIndex(Me.FormRunner, 0)
            TableLayoutPanel1.SetRowSpan(Me.FormRunner, TableLayoutPanel1.GetRowSpan(Me.lvwFormItems))
            Me.FormRunner.Dock = DockStyle.Fill
            Me.FormRunner.Margin = New Padding(3, 0, 0, 3)
            ' The runner is given the task pane's project before loading its default
            ' specification.
            Me.FormRunner.ProjectName = mTaskPane.ProjectModel
            Me.FormRunner.LoadSpecification(FormRunner.LoadOptions.Default)
        End If

        ' The flag flips after the swap, so the button states below describe the mode just
        ' entered: editing buttons only in design mode, Clear, Set Defaults and Design only in
        ' test mode.
        mIsTestMode = Not mIsTestMode
        btnAdd.Enabled = Not mIsTestMode
        btnDelete.Enabled = Not mIsTestMode
        btnEdit.Enabled = Not mIsTestMode
        btnMoveDown.Enabled = Not mIsTestMode
        btnMoveUp.Enabled = Not mIsTestMode
        btnClear.Enabled = mIsTestMode
        btnSetDefaults.Enabled = mIsTestMode
        btnDesign.Enabled = mIsTestMode
        btnTest.Enabled = Not mIsTestMode

    End Sub

    Private Sub mController_NextStepRequested(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mController.NextStepRequested
        ' Advancing the wizard is cancelled here; instead the task pane's rules group is
        ' activated.
        e.Cancel = True
        mTaskPane.mRulesGroup.Activate()
    End Sub

    Private Sub FormRunner_ApplySelected(inputResults As InputControl.Results()) Handles FormRunner.ApplySelected
        ' Results the runner applies are handed to the task pane to update input defaults.
        mTaskPane.UpdateDefaults(inputResults)
    End Sub

#End Region

End Class
