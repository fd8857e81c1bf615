' Lets the user pick output rules for one project from a tree or list view and edit their formulas
' in a dialog. The wizard controller and the task pane are supplied through the two Initialize
' methods. PopulateTree then fills the view. SelectedRules turns the current selection into rules
' keyed by path, and it feeds both the Build button's enabled state and BuildRules. BuildRules
' saves the dialog's formula under every selected key and then reloads the tree.
Imports System.Windows.Forms
Partial Class RulesPage
    Implements IWizardStep(Of RulesPage)
    Implements IRequiresTaskPane

    ''' <summary>
    ''' Declared WithEvents so that controller events can be handled here, even though this code
    ''' handles none of them.
    ''' </summary>
    Private WithEvents mController As WizardStepController(Of RulesPage)

    Private mEngine As Engine
    Private mProject As String
    ''' <summary>
    ''' Set to False while the ViewStyle setter changes the option buttons, so their CheckedChanged
    ''' handlers do not call the setter again.
    ''' </summary>
    Dim doReact As Boolean = True
    ''' <summary>
    ''' BuildRules and btnSummary_Click use this without a null check, so it must be set before
    ''' either one runs.
    ''' </summary>
    Private mTaskPane As SWTaskPane

    Public Sub Initialize(controller As WizardStepController(Of RulesPage)) Implements IWizardStep(Of RulesPage).Initialize
        mController = controller
        ' The page starts in list view, which also shows the missing-rules checkbox.
        ViewStyle = ModelTreeView.ViewStyles.List
    End Sub

    Public Sub IRequiresTaskPane_Initialize(taskPane As SWTaskPane) Implements IRequiresTaskPane.Initialize
        mTaskPane = taskPane
    End Sub
    ''' <summary>
    ''' Event Lets the caller know that the user double-clicked an item.  
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ItemDoubleClicked()
    Public Sub PopulateTree(Engine As Engine, Project As String, RuleSelection As OutputRuleType.RuleType)
        Me.mEngine = Engine
        Me.mProject = Project
        mEngine = Engine
        ' The tree is loaded for the single stored project with project nodes hidden and the
        ' checkbox filter applied, then fully expanded.
        tvwCapture.PopulateOnDemand = False
        tvwCapture.ShowProjects = False
        tvwCapture.RuleSelection = RuleSelection
        tvwCapture.MissingRulesOnly = chkMissingRulesOnly.Checked
        tvwCapture.PopulateTreeview(Engine, {mProject}, True)
        tvwCapture.ExpandAll()
    End Sub
    ''' <summary>
    ''' Structure used to handle data that needs to be attached to a listview item
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure Rule
        Public ModelName As String
        Public FieldType As XpressOutputTypes
        Public FieldName As String
        Public Formula As String
    End Structure

    ''' <summary>
    ''' Returns which rules were selected.  It's the Responsibiliy of the Caller to have a Sub that uses this as a 
    ''' Parameter to handle the selection.  
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectedRules As Dictionary(Of String, Rule)
        Get
            Dim DReturn As New Dictionary(Of String, Rule)
            'populate each row
            If ViewStyle = ModelTreeView.ViewStyles.List Then
                ' In list view, columns are read by index: model 1, localized type 2, formula 4,
                ' field name 5 and key 6. A key repeated among the selected rows would make
                ' Dictionary.Add throw.
                For Each Row In tvwCapture.SelectedListItems
                    Dim rls As New Rule
                    rls.ModelName = Row.SubItems(1).Text
                    ' The list shows the type as localized text, so it is mapped back to the enum
                    ' here.
                    rls.FieldType = LocalizationHelper.GetOutputEnumFromLocalized(Row.SubItems(2).Text)
                    rls.FieldName = Row.SubItems(5).Text
                    rls.Formula = Row.SubItems(4).Text
                    DReturn.Add(Row.SubItems(6).Text, rls)
                Next
            Else
                Dim MdlTreeNode As ModelNode = tvwCapture.SelectedNode
                ' In tree view, only a selected ModelDetail node yields a rule, so the result
                ' holds zero or one entry.
                If MdlTreeNode IsNot Nothing AndAlso MdlTreeNode.ItemType = ModelTreeView.ItemType.ModelDetail Then
                    Dim rls As New Rule
                    rls.ModelName = MdlTreeNode.Modelname
                    rls.FieldType = MdlTreeNode.FieldType
                    rls.FieldName = MdlTreeNode.FieldName
                    rls.Formula = MdlTreeNode.Formula
                    If MdlTreeNode.FieldName = String.Empty Then
                        DReturn.Add(MdlTreeNode.FullPath, rls)
                    Else
                        ' The field name is appended to the node path, so path "P" with field "F"
                        ' gives the key "P.F".
                        DReturn.Add(MdlTreeNode.FullPath & "." & MdlTreeNode.FieldName, rls)
                    End If
                End If
            End If
            Return DReturn
        End Get
    End Property

#Region "View Style"

    Private Sub optTree_CheckedChanged(sender As Object, e As EventArgs) Handles optTree.CheckedChanged
        If doReact Then ViewStyle = ModelTreeView.ViewStyles.Tree
    End Sub

    Private Sub optList_CheckedChanged(sender As Object, e As EventArgs) Handles optList.CheckedChanged
        If doReact Then ViewStyle = ModelTreeView.ViewStyles.List
    End Sub

    Property ViewStyle As ModelTreeView.ViewStyles
        Get
            Return tvwCapture.ViewStyle
        End Get
        Set(value As ModelTreeView.ViewStyles)
            tvwCapture.ViewStyle = value
            doReact = False
            ' In tree view the checkbox is hidden and btnSummary spans 3 columns. In list view the
            ' checkbox is shown and btnSummary spans 2.
            Select Case value
                Case ModelTreeView.ViewStyles.Tree
                    optTree.Checked = True
                    chkMissingRulesOnly.Visible = False
                    Me.TableLayoutPanel1.SetColumnSpan(Me.btnSummary, 3)
                Case ModelTreeView.ViewStyles.List
                    optList.Checked = True
                    chkMissingRulesOnly.Visible = True
                    Me.TableLayoutPanel1.SetColumnSpan(Me.btnSummary, 2)
            End Select
            doReact = True
        End Set
    End Property

#End Region

    Private Sub tvwCapture_ItemDoubleClicked(sender As Object, e As ModelTreeViewEventArgs) Handles tvwCapture.ItemDoubleClicked
        BuildRules()
    End Sub

    Private Sub tvwCapture_ListItemDoubleClicked(sender As Object, e As ModelListViewEventArgs) Handles tvwCapture.ListItemDoubleClicked
        BuildRules()
    End Sub

    Private Sub tvwCapture_SelectedItemChanged(sender As Object, e As EventArgs) Handles tvwCapture.SelectedItemChanged, tvwCapture.SelectedListItemChanged
        ' The selection is converted again on each change, and Build is enabled only when it gives
        ' at least one rule.
        btnBuild.Enabled = SelectedRules.Count > 0
    End Sub

    Private Sub chkMissingRulesOnly_CheckedChanged(sender As Object, e As EventArgs) Handles chkMissingRulesOnly.CheckedChanged
        ' Returns until PopulateTree has stored an engine, so setting Checked earlier, for example
        ' from UpdateRuleDisplayState, does not reload the tree.
        If Me.mEngine Is Nothing Then Return
        tvwCapture.MissingRulesOnly = chkMissingRulesOnly.Checked
        tvwCapture.PopulateTreeview(mEngine, {mProject}, True)
        tvwCapture.ExpandAll()
    End Sub

    Private Sub btnBuild_Click(sender As Object, e As EventArgs) Handles btnBuild.Click
        BuildRules()
    End Sub

    Friend Sub UpdateRuleDisplayState()
        ' Setting Checked raises chkMissingRulesOnly_CheckedChanged, which reloads the tree with
        ' the new filter.
        chkMissingRulesOnly.Checked = tvwCapture.HasMissingRules
    End Sub

    ''' <summary>
    ''' Initiate Rule Building for the selected rules
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BuildRules()
        Dim Dialog As New RulesDialog(mTaskPane)
        Dim Rules = SelectedRules
        If Rules.Count > 0 Then
            Dim Formula As String = String.Empty
            ' Only the first selected rule sets the dialog's starting formula, type and name.
            For Each Rule In Rules
                Formula = Rule.Value.Formula
                Dialog.RuleType = Rule.Value.FieldType
                Dialog.RuleName = Rule.Key
                Exit For
            Next
            Dialog.PopulateInputs()
            Dialog.Rule = Formula
            mTaskPane.AddDefaultInputsToCalculationEngine()

            If Dialog.ShowDialog() = DialogResult.OK Then
                For Each Rule In Rules
                    ' The one edited formula is stored under every selected key, so a multi-row
                    ' list selection receives the same formula.
                    mEngine.Group.StoreFormula(mTaskPane.ProjectModel, Rule.Key, Dialog.Rule, "")
                Next
                ' Reloads the tree with the same rule selection so that it shows the stored
                ' formulas.
                PopulateTree(mEngine, mTaskPane.ProjectModel, tvwCapture.RuleSelection)
            End If
        End If
        ' The dialog is disposed and the rule state is updated on every path, including cancel and
        ' empty selection.
        Dialog.Dispose()
        mTaskPane.UpdateRuleState()
    End Sub

    ReadOnly Property IsValid As Boolean Implements IWizardStep(Of RulesPage).IsValid
        Get
            ' The step counts as valid only when the view reports no missing rules.
            Return Not tvwCapture.HasMissingRules
        End Get
    End Property

    Private Sub btnSummary_Click(sender As Object, e As EventArgs) Handles btnSummary.Click
        ' The summary button moves the wizard back one step.
        mTaskPane.Wizard.MovePrevious()
    End Sub
End Class
