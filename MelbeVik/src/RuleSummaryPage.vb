''' <summary>
''' Wizard page that shows, for each rule category and in total, how many rules are complete and
''' incomplete, and lets the user pick categories with checkboxes. Other code sets the counts
''' through the properties and then calls UpdateLabels to refresh the labels and enable or disable
''' the checkboxes. Each checkbox change re-checks whether anything is selected, updates the Edit
''' button and raises SelectionChanged. The controller's NextStepRequested is handled here to block
''' moving on while nothing is checked. Both Initialize and Initialize_TaskPane must run before the
''' user can advance or press Edit, because those handlers use mTaskPane directly.
''' </summary>
Friend Class RuleSummaryPage
    Implements IWizardStep(Of RuleSummaryPage)
    Implements IRequiresTaskPane

#Region "Private Data Members"

    ''' <summary>
    ''' Declared WithEvents, so the NextStepRequested handler below is only attached once Initialize
    ''' assigns a controller.
    ''' </summary>
    Private WithEvents mController As WizardStepController(Of RuleSummaryPage)
    ''' <summary>
    ''' Nothing until Initialize_TaskPane runs; read by the NextStepRequested and Edit handlers.
    ''' </summary>
    Private mTaskPane As SWTaskPane
    ''' <summary>
    ''' Each category has a complete and an incomplete count, all starting at zero. The "All" pair
    ''' is its own tally set by callers and is never computed here from the per-category fields.
    ''' </summary>
    Private mRuleCountAllComplete As Integer = 0
    Private mRuleCountAllIncomplete As Integer = 0
    Private mRuleCountFileNameComplete As Integer = 0
    Private mRuleCountFileNameIncomplete As Integer = 0
    Private mRuleCountConfigurationComplete As Integer = 0
    Private mRuleCountConfigurationIncomplete As Integer = 0
    Private mRuleCountCustomPropertyComplete As Integer = 0
    Private mRuleCountCustomPropertyIncomplete As Integer = 0
    Private mRuleCountDimensionComplete As Integer = 0
    Private mRuleCountDimensionIncomplete As Integer = 0
    Private mRuleCountFeatureComplete As Integer = 0
    Private mRuleCountFeatureIncomplete As Integer = 0

#End Region

#Region "Public Methods"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Assigning the WithEvents field here also hooks this page to the controller's
    ''' NextStepRequested event.
    ''' </summary>
    Public Sub Initialize(ByVal controller As WizardStepController(Of RuleSummaryPage)) Implements IWizardStep(Of RuleSummaryPage).Initialize

        ' Remember the controller so other members can use it
        mController = controller

    End Sub

#End Region

#Region "IRequiresTaskPane Implementation"

    ''' <summary>
    ''' Stores the task pane used later for activating the run group, refreshing the rules list step
    ''' and moving the wizard forward.
    ''' </summary>
    Public Sub Initialize_TaskPane(ByVal taskPane As SWTaskPane) Implements IRequiresTaskPane.Initialize

        ' Remember the TaskPane so other members can use it
        mTaskPane = taskPane

    End Sub

#End Region

#Region "Custom Events"

    ''' <summary>
    ''' Raised after every checkbox change, once the Edit button state has been updated.
    ''' </summary>
    Public Event SelectionChanged()

#End Region

#Region "Properties"

    ''' <summary>
    ''' When the "All" box is checked, its value wins and the individual boxes are ignored.
    ''' Otherwise the flags of the checked categories are combined with Or: File Name and Dimension
    ''' checked gives FileNames Or Dimensions, and nothing checked gives None.
    ''' </summary>
    Public ReadOnly Property RulesSelected() As OutputRuleType.RuleType
        Get
            If Me.chkAllRules.Checked Then
                Return OutputRuleType.RuleType.All
            Else
                Dim ruleType As OutputRuleType.RuleType = OutputRuleType.RuleType.None

                If Me.chkFileNameRules.Checked Then ruleType = ruleType Or OutputRuleType.RuleType.FileNames
                If Me.chkConfigurationRules.Checked Then ruleType = ruleType Or OutputRuleType.RuleType.Configurations
                If Me.chkCustomPropertyRules.Checked Then ruleType = ruleType Or OutputRuleType.RuleType.CustomProperties
                If Me.chkDimensionRules.Checked Then ruleType = ruleType Or OutputRuleType.RuleType.Dimensions
                If Me.chkFeatureRules.Checked Then ruleType = ruleType Or OutputRuleType.RuleType.Features

                Return ruleType
            End If
        End Get
    End Property

    ''' <summary>
    ''' True whenever the "All" incomplete count is zero, which includes the default state before
    ''' any counts are set.
    ''' </summary>
    Public ReadOnly Property AllRulesComplete() As Boolean
        Get
            Return mRuleCountAllIncomplete = 0
        End Get
    End Property

    ''' <summary>
    ''' Setting a count does not refresh the page; call UpdateLabels afterwards to update labels and
    ''' checkbox states.
    ''' </summary>
    Public Property RuleCountAllComplete() As Integer
        Get
            Return mRuleCountAllComplete
        End Get
        Set(ByVal value As Integer)
            mRuleCountAllComplete = value
        End Set
    End Property

    Public Property RuleCountAllIncomplete() As Integer
        Get
            Return mRuleCountAllIncomplete
        End Get
        Set(ByVal value As Integer)
            mRuleCountAllIncomplete = value
        End Set
    End Property

    Public Property RuleCountFileNameComplete() As Integer
        Get
            Return mRuleCountFileNameComplete
        End Get
        Set(ByVal value As Integer)
            mRuleCountFileNameComplete = value
        End Set
    End Property

    Public Property RuleCountFileNameIncomplete() As Integer
        Get
            Return mRuleCountFileNameIncomplete
        End Get
        Set(ByVal value As Integer)
            mRuleCountFileNameIncomplete = value
        End Set
    End Property

    Public Property RuleCountConfigurationComplete() As Integer
        Get
            Return mRuleCountConfigurationComplete
        End Get
        Set(ByVal value As Integer)
            mRuleCountConfigurationComplete = value
        End Set
    End Property

    Public Property RuleCountConfigurationIncomplete() As Integer
        Get
            Return mRuleCountConfigurationIncomplete
        End Get
        Set(ByVal value As Integer)
            mRuleCountConfigurationIncomplete = value
        End Set
    End Property

    Public Property RuleCountCustomPropertyComplete() As Integer
        Get
            Return mRuleCountCustomPropertyComplete
        End Get
        Set(ByVal value As Integer)
            mRuleCountCustomPropertyComplete = value
        End Set
    End Property

    Public Property RuleCountCustomPropertyIncomplete() As Integer
        Get
            Return mRuleCountCustomPropertyIncomplete
        End Get
        Set(ByVal value As Integer)
            mRuleCountCustomPropertyIncomplete = value
        End Set
    End Property

    Public Property RuleCountDimensionComplete() As Integer
        Get
            Return mRuleCountDimensionComplete
        End Get
        Set(ByVal value As Integer)
            mRuleCountDimensionComplete = value
        End Set
    End Property

    Public Property RuleCountDimensionIncomplete() As Integer
        Get
            Return mRuleCountDimensionIncomplete
        End Get
        Set(ByVal value As Integer)
            mRuleCountDimensionIncomplete = value
        End Set
    End Property

    Public Property RuleCountFeatureComplete() As Integer
        Get
            Return mRuleCountFeatureComplete
        End Get
        Set(ByVal value As Integer)
            mRuleCountFeatureComplete = value
        End Set
    End Property

    Public Property RuleCountFeatureIncomplete() As Integer
        Get
            Return mRuleCountFeatureIncomplete
        End Get
        Set(ByVal value As Integer)
            mRuleCountFeatureIncomplete = value
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Rebuilds the checkbox enabled states and all count labels from the stored counts. The "All"
    ''' checkbox handler also calls it, so checking or unchecking "All" toggles the individual
    ''' boxes.
    ''' </summary>
    Public Sub UpdateLabels()
        'Disable the individual checkboxes if all rules are checked
        If Me.chkAllRules.Checked Then
            ' Only Enabled is changed here, so the individual boxes keep whatever Checked state
            ' they already had.
            Me.chkFileNameRules.Enabled = False
            Me.chkConfigurationRules.Enabled = False
            Me.chkCustomPropertyRules.Enabled = False
            Me.chkDimensionRules.Enabled = False
            Me.chkFeatureRules.Enabled = False
        Else
            'Enable or disable checkboxes depending on the number of rules for each type
            If (mRuleCountAllComplete + mRuleCountAllIncomplete) = 0 Then
                Me.chkAllRules.Enabled = False
                ' If "All" was checked this raises its CheckedChanged handler, which calls
                ' UpdateLabels again with "All" now unchecked.
                Me.chkAllRules.Checked = False
            Else
                Me.chkAllRules.Enabled = True
            End If

            If (mRuleCountFileNameComplete + mRuleCountFileNameIncomplete) = 0 Then
                Me.chkFileNameRules.Enabled = False
                ' Unchecking a box raises its handler, so the Edit button and SelectionChanged are
                ' updated as a side effect.
                Me.chkFileNameRules.Checked = False
            Else
                Me.chkFileNameRules.Enabled = True
            End If

            If (mRuleCountConfigurationComplete + mRuleCountConfigurationIncomplete) = 0 Then
                Me.chkConfigurationRules.Enabled = False
                Me.chkConfigurationRules.Checked = False
            Else
                Me.chkConfigurationRules.Enabled = True
            End If

            If (mRuleCountCustomPropertyComplete + mRuleCountCustomPropertyIncomplete) = 0 Then
                Me.chkCustomPropertyRules.Enabled = False
                Me.chkCustomPropertyRules.Checked = False
            Else
                Me.chkCustomPropertyRules.Enabled = True
            End If

            If (mRuleCountDimensionComplete + mRuleCountDimensionIncomplete) = 0 Then
                Me.chkDimensionRules.Enabled = False
                Me.chkDimensionRules.Checked = False
            Else
                Me.chkDimensionRules.Enabled = True
            End If

            If (mRuleCountFeatureComplete + mRuleCountFeatureIncomplete) = 0 Then
                Me.chkFeatureRules.Enabled = False
                Me.chkFeatureRules.Checked = False
            Else
                Me.chkFeatureRules.Enabled = True
            End If
        End If

        ' Totals are complete plus incomplete. For example, 3 complete and 2 incomplete file name
        ' rules show "5".
        Me.lblTotalTotal.Text = (mRuleCountAllComplete + mRuleCountAllIncomplete).ToString()
        Me.lblTotalFileName.Text = (mRuleCountFileNameComplete + mRuleCountFileNameIncomplete).ToString()
        Me.lblTotalConfiguration.Text = (mRuleCountConfigurationComplete + mRuleCountConfigurationIncomplete).ToString()
        Me.lblTotalCustomProperty.Text = (mRuleCountCustomPropertyComplete + mRuleCountCustomPropertyIncomplete).ToString()
        Me.lblTotalDimension.Text = (mRuleCountDimensionComplete + mRuleCountDimensionIncomplete).ToString()
        Me.lblTotalFeature.Text = (mRuleCountFeatureComplete + mRuleCountFeatureIncomplete).ToString()

        ' The incomplete labels show the raw incomplete counts, separately from the totals above.
        Me.lblIncompleteTotal.Text = mRuleCountAllIncomplete.ToString()
        Me.lblIncompleteFileName.Text = mRuleCountFileNameIncomplete.ToString()
        Me.lblIncompleteConfiguration.Text = mRuleCountConfigurationIncomplete.ToString()
        Me.lblIncompleteCustomProperty.Text = mRuleCountCustomPropertyIncomplete.ToString()
        Me.lblIncompleteDimension.Text = mRuleCountDimensionIncomplete.ToString()
        Me.lblIncompleteFeature.Text = mRuleCountFeatureIncomplete.ToString()


        ' Any incomplete count above zero turns its label red; zero resets it to black.
        If mRuleCountAllIncomplete > 0 Then
            Me.lblIncompleteTotal.ForeColor = Color.Red
        Else
            Me.lblIncompleteTotal.ForeColor = Color.Black
        End If

        If mRuleCountFileNameIncomplete > 0 Then
            Me.lblIncompleteFileName.ForeColor = Color.Red
        Else
            Me.lblIncompleteFileName.ForeColor = Color.Black
        End If

        If mRuleCountConfigurationIncomplete > 0 Then
            Me.lblIncompleteConfiguration.ForeColor = Color.Red
        Else
            Me.lblIncompleteConfiguration.ForeColor = Color.Black
        End If

        If mRuleCountCustomPropertyIncomplete > 0 Then
            Me.lblIncompleteCustomProperty.ForeColor = Color.Red
        Else
            Me.lblIncompleteCustomProperty.ForeColor = Color.Black
        End If

        If mRuleCountDimensionIncomplete > 0 Then
            Me.lblIncompleteDimension.ForeColor = Color.Red
        Else
            Me.lblIncompleteDimension.ForeColor = Color.Black
        End If

        If mRuleCountFeatureIncomplete > 0 Then
            Me.lblIncompleteFeature.ForeColor = Color.Red
        Else
            Me.lblIncompleteFeature.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Each individual category box only revalidates and notifies listeners; it does not call
    ''' UpdateLabels.
    ''' </summary>
    Private Sub chkConfigurationRules_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConfigurationRules.CheckedChanged
        ValidateSelection()
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub chkCustomPropertyRules_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCustomPropertyRules.CheckedChanged
        ValidateSelection()
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub chkDimensionRules_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDimensionRules.CheckedChanged
        ValidateSelection()
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub chkFeatureRules_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFeatureRules.CheckedChanged
        ValidateSelection()
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub chkFileNameRules_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFileNameRules.CheckedChanged
        ValidateSelection()
        RaiseEvent SelectionChanged()
    End Sub

    ''' <summary>
    ''' Unlike the other boxes, "All" also calls UpdateLabels, because its state decides whether the
    ''' individual boxes are enabled.
    ''' </summary>
    Private Sub chkAllRules_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllRules.CheckedChanged
        ValidateSelection()
        UpdateLabels()
        RaiseEvent SelectionChanged()
    End Sub

    ''' <summary>
    ''' Each assignment that actually changes a box raises its CheckedChanged handler, so
    ''' SelectionChanged can fire several times during one reset.
    ''' </summary>
    Public Sub ResetChecks()
        Me.chkAllRules.Checked = False
        Me.chkFileNameRules.Checked = False
        Me.chkConfigurationRules.Checked = False
        Me.chkCustomPropertyRules.Checked = False
        Me.chkDimensionRules.Checked = False
        Me.chkFeatureRules.Checked = False
    End Sub

    ''' <summary>
    ''' Edit is enabled only while at least one box, including "All", is checked.
    ''' </summary>
    Private Sub ValidateSelection()
        Me.btnEdit.Enabled = IsAnythingChecked()
    End Sub

    ''' <summary>
    ''' The step is valid when no rules are incomplete, or when the user has checked something. For
    ''' example, 2 incomplete rules with nothing checked gives False, and 0 incomplete with nothing
    ''' checked gives True.
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean Implements IWizardStep(Of RuleSummaryPage).IsValid
        Get
            Return AllRulesComplete OrElse IsAnythingChecked()
        End Get
    End Property

    ''' <summary>
    ''' Short-circuits on the first checked box, with "All" tested first.
    ''' </summary>
    Private Function IsAnythingChecked() As Boolean

        Return Me.chkAllRules.Checked OrElse _
            Me.chkFileNameRules.Checked OrElse _
            Me.chkConfigurationRules.Checked OrElse _
            Me.chkCustomPropertyRules.Checked OrElse _
            Me.chkDimensionRules.Checked OrElse _
            Me.chkFeatureRules.Checked

    End Function

    ''' <summary>
    ''' Runs when the controller asks to advance. This test looks only at the checkboxes, not at
    ''' AllRulesComplete, so advancing is cancelled whenever nothing is checked, even when IsValid
    ''' is True.
    ''' </summary>
    Private Sub mController_NextStepRequested(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mController.NextStepRequested

        If Not IsAnythingChecked() Then
            ' Setting Cancel stops the move, and activating the run group moves the user there
            ' instead of the next step.
            e.Cancel = True
            mTaskPane.mRunGroup.Activate()
            Return
        End If

        ' Before the move goes ahead, the rules list step is told to refresh its display state so
        ' that it reflects the current selection.
        mTaskPane.mRulesListStep.GetStep(True).UpdateRuleDisplayState()
    End Sub

    ''' <summary>
    ''' Edit is only enabled while something is checked, so this moves forward with a non-empty
    ''' selection.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click

        ' Move to the next step
        mTaskPane.Wizard.MoveNext()

    End Sub
#End Region

End Class
