' Hosts the SolidWorks task pane that leads the user through a wizard of step groups: welcome,
' project selection, capture, forms, rules and run. Command bar buttons activate groups. The
' wizard's step-activated event docks each step's page into CurrentStepHost, and
' UpdateCommandStates then works out which buttons are enabled from the database path, the current
' project and the count of runnable projects. Connect must run before anything that reaches Engine
' or mSolidWorks, because both come from the SWIntegration it stores. SolidWorks document events
' refresh the cached model fields through UpdateActiveModel, except while mGenerating is set
' during CreateModels, which fills the calculation engine, evaluates the specification and then
' generates or opens the resulting assembly while writing a report.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinExplorerBar
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.IO
Imports System.Reflection

Partial Public Class SWTaskPane

    ''' <summary>
    ''' Window message id that WndProc answers with a zero result instead of passing it to the base
    ''' class, so this control never shows its own context menu.
    ''' </summary>
    Private Const WM_CONTEXTMENU As Integer = &H7B

    ''' <summary>
    ''' Groups and steps are created by the field initializers below, in declaration order. These
    ''' run before the constructor's own statements, so the wizard already holds every group when
    ''' InitializeWizard activates the welcome group.
    ''' </summary>
    Private WithEvents mWizard As New Wizard
    Private mCurrentWizardGroup As WizardStepGroup

    Private mWelcomeGroup As WizardStepGroup = mWizard.AddGroup
    Private WithEvents mWelcomeStep As WizardStep(Of WelcomePage) = _
        mWelcomeGroup.AddStep(Of WelcomePage)( _
            Strings.ctlWelcome_HeaderText, _
            Strings.ctlWelcome_HeaderDescription, _
            HelpTopicId.IDD_QUADEFEN_OVERVIEW)

    Friend mProjectGroup As WizardStepGroup = mWizard.AddGroup
    Private WithEvents mProjectSelectionStep As WizardStep(Of CaptureSelectProjectPage) = _
    mProjectGroup.AddStep(Of CaptureSelectProjectPage)( _
    Strings.ctlCaptureModelList_HeaderText, _
    Strings.ctlCaptureModelList_HeaderDescription)

    Friend mCaptureGroup As WizardStepGroup = mWizard.AddGroup
    Private WithEvents mCaptureStep As WizardStep(Of CapturePage) = _
        mCaptureGroup.AddStep(Of CapturePage)( _
            Strings.ctlCaptureModel_HeaderText, _
            Strings.ctlCaptureModel_HeaderDescription, _
            HelpTopicId.IDD_QUADEFEN_GETTING_STARTED)

    Private mFormsGroup As WizardStepGroup = mWizard.AddGroup
    Friend WithEvents mListInputsStep As WizardStep(Of FormPage) = _
        mFormsGroup.AddStep(Of FormPage)( _
            Strings.ctlForm_HeaderText, _
            Strings.ctlForm_HeaderDescription, _
            HelpTopicId.IDD_QUADEFEN_CREATE_FORM)

    Private WithEvents mAddInputStep As WizardStep(Of FormAddInputPage) = _
        mFormsGroup.AddStep(Of FormAddInputPage)( _
            Strings.ctlFormControl_HeaderText, _
            Strings.ctlFormControl_HeaderDescription, _
            HelpTopicId.IDD_QUADEFEN_CREATE_FORM)

    Friend mRulesGroup As WizardStepGroup = mWizard.AddGroup

    Private WithEvents mRulesSummaryStep As WizardStep(Of RuleSummaryPage) = _
        mRulesGroup.AddStep(Of RuleSummaryPage)( _
            Strings.ctlRulesSummary_HeaderText, _
            Strings.ctlRulesSummary_HeaderDescription, _
            HelpTopicId.IDD_QUADEFEN_CREATE_RULES)

    Friend WithEvents mRulesListStep As WizardStep(Of RulesPage) = _
        mRulesGroup.AddStep(Of RulesPage)( _
            Strings.ctlRules_HeaderText, _
            Strings.ctlRules_HeaderDescription, _
            HelpTopicId.IDD_QUADEFEN_CREATE_RULES)

    ''' <summary>
    ''' Holds three steps in order: choosing among several runnable projects, entering input values
    ''' for mRunningProject, and showing the generation report.
    ''' </summary>
    Friend mRunGroup As WizardStepGroup = mWizard.AddGroup

    Friend WithEvents mRunSelectProjectPage As WizardStep(Of RunSelectProjectPage) = _
    mRunGroup.AddStep(Of RunSelectProjectPage)( _
        Strings.ctlCreate_HeaderText, _
        Strings.ctlCreate_HeaderDescription, _
        HelpTopicId.IDD_QUADEFEN_RUN_FORM)


    Friend WithEvents mRunStep As WizardStep(Of RunPage) = _
        mRunGroup.AddStep(Of RunPage)( _
            Strings.ctlInputForm_HeaderText, _
            Strings.ctlInputForm_HeaderDescription, _
            HelpTopicId.IDD_QUADEFEN_RUN_FORM)
    Private WithEvents mReportStep As WizardStep(Of ReportPage) = _
        mRunGroup.AddStep(Of ReportPage)( _
            Strings.ctlReporting_HeaderText, _
            Strings.ctlReporting_HeaderDescription)

    Private mCommandBar As CommandBar

    Private WithEvents mWelcomeButton As ButtonElement
    Private WithEvents mProjectsButton As ButtonElement
    Private WithEvents mCaptureButton As ButtonElement
    Private WithEvents mFormButton As ButtonElement
    Private WithEvents mRuleButton As ButtonElement
    Private WithEvents mRunButton As ButtonElement
    Private WithEvents mCloseButton As ButtonElement
    Private WithEvents mHelpButton As ButtonElement
    Private mToolTipHelper As ToolTipHelper
    Private mMyView As TaskpaneView
    Private WithEvents mIntegration As SWIntegration
    ''' <summary>
    ''' Copied onto the capture page each time UpdateActiveModel runs.
    ''' </summary>
    Private mIsDisabled As Boolean

    Private WithEvents mSolidWorks As SldWorks
    Private mSWModelType As swDocumentTypes_e
    Private mSWModel As ModelDoc2
    Private mSWModelExtension As ModelDocExtension
    Private mSWModelActiveConfig As Configuration
    Private mSWModelComponent As Component2
    Private mSWModelChildComponents As Component2()
    Private mSWAngleUnits As UserUnit
    Private mSWDistanceUnits As UserUnit
    Private WithEvents mSWPart As PartDoc
    Private WithEvents mSWAssembly As AssemblyDoc
    Private WithEvents mSWDrawing As DrawingDoc
    Private mSolidWorksApplication As SolidWorksApplication

    ''' <summary>
    ''' mModelOpenFileName is the full path of the active SolidWorks document, and mCurrentFile is
    ''' that path with the directory and extension removed. For example, Frame.SLDASM gives Frame.
    ''' Both are Nothing when no document is active.
    ''' </summary>
    Private mModelOpenName As String
    Friend mModelOpenFileName As String
    Private mIsAssembly As Boolean
    Private mActiveModel As Boolean
    Private mSWSelectionManager As SelectionMgr
    Private mIsModelSaved As Boolean
    ''' <summary>
    ''' mProjectModel names the project being edited in the capture, form and rules groups.
    ''' mRunningProject names the project the run group evaluates. The two are set independently.
    ''' </summary>
    Private mProjectModel As String
    Private mRunningProject As String
    Private mDrivePart As PartInformation.DrivePart
    Private mCurrentFile As String
    Private mIsSelectionSuppressed As Boolean
    ''' <summary>
    ''' Filled by SetProjectQuantities from the group's assembly dictionary and used by the
    ''' run-related branches to pick between the select page, the run page or going back.
    ''' </summary>
    Private mNumberofReadyModels As Integer
    Private mNumberOfProjects As Integer
    Private mRunnableProjects As List(Of String)
    Private WithEvents mModelGeneration As SolidWorksGeneration
    ''' <summary>
    ''' True only while CreateModels is running. The SolidWorks notify handlers check it so that
    ''' documents opened or created during generation do not reset the pane's model state.
    ''' </summary>
    Friend mGenerating As Boolean
    ''' <summary>
    ''' Raised twice per CreateModels call, once after mGenerating becomes True and once after it
    ''' returns to False, including when generation throws.
    ''' </summary>
    Public Event GeneratingChanged As EventHandler(Of EventArgs)

    Public Sub New()
        MyBase.New()
        Me.mActiveModel = False
        mIsSelectionSuppressed = False
        mGenerating = False
        Me.Font = DWFonts.StandardFont

        InitializeComponent()
        Me.mToolTipHelper = New ToolTipHelper(Me.mToolTip)
        Me.lblStepTitle.Text += ""
        BuildCommandBar()
        InitializeWizard()
        ' Goes through the property setter so that the capture, form and rule steps start disabled
        ' and the project label shows the no-project text.
        ProjectModel = Nothing

    End Sub

    ''' <summary>
    ''' Builds two bars. The main bar holds the six checkable navigation buttons, a separator and
    ''' the non-checkable close button. The help button sits alone on a second bar in
    ''' HelpCommandBarPlaceHolder and gets the same hover handlers by hand, because it does not go
    ''' through AddCommandBarButton.
    ''' </summary>
    Private Sub BuildCommandBar()
        mCommandBar = New CommandBar
        mCommandBar.Dock = DockStyle.Fill
        mCommandBar.ElementHost.ReducedMode = True
        mCommandBar.Parent = Me.CommandBarPlaceHolder

        mWelcomeButton = AddCommandBarButton( _
            IntegrationResources.WelcomeTitle, My.Resources.Resources.information2_16p, True, True)

        mProjectsButton = AddCommandBarButton(IntegrationResources.ProjectsTitle, _
            My.Resources.Resources.ProjectPlain16, True, False)

        mCaptureButton = AddCommandBarButton( _
            IntegrationResources.CaptureTitle, My.Resources.Resources.camera_16p, True, False)

        mFormButton = AddCommandBarButton(IntegrationResources.FormTitle, _
            My.Resources.Resources.form_blue_16p, True, False)

        mRuleButton = AddCommandBarButton(IntegrationResources.RulesTitle, _
            My.Resources.Resources.rule_16p, True, False)

        mRunButton = AddCommandBarButton(IntegrationResources.RunTitle, _
            My.Resources.Resources.media_play_green_16p, True, False)

        mCommandBar.Elements.Add(New SeparatorElement())

        mCloseButton = AddCommandBarButton(IntegrationResources.CloseTitle, _
            My.Resources.Resources.navigate_cross_16p, False, False)

        Dim helpCommandBar As New CommandBar()
        helpCommandBar.Dock = DockStyle.Fill
        helpCommandBar.ElementHost.ReducedMode = True
        helpCommandBar.Parent = Me.HelpCommandBarPlaceHolder
        mHelpButton = New ButtonElement( _
            IntegrationResources.HelpTitle, _
            My.Resources.Resources.HelpPlain16)

        helpCommandBar.Elements.Add(mHelpButton)
        AddHandler mHelpButton.MouseEnter, AddressOf EnterElement
        AddHandler mHelpButton.MouseLeave, AddressOf LeaveElement
    End Sub
    Private Function AddCommandBarButton(ByVal text As String, _
        ByVal image As Image) As ButtonElement

        Return AddCommandBarButton(text, image, False, False)
    End Function
    ''' <summary>
    ''' Every button made here is added to mCommandBar and wired to EnterElement and LeaveElement,
    ''' so its tooltip follows the mouse without further setup.
    ''' </summary>
    Private Function AddCommandBarButton(ByVal text As String, _
        ByVal image As Image, ByVal isCheckable As Boolean, _
        ByVal isChecked As Boolean) As ButtonElement

        Dim btn As New ButtonElement(text, image) With {.IsCheckable = isCheckable}
        Me.mCommandBar.Elements.Add(btn)
        AddHandler btn.MouseEnter, AddressOf EnterElement
        AddHandler btn.MouseLeave, AddressOf LeaveElement

        Return btn
    End Function
    ''' <summary>
    ''' Starting on the welcome group makes GetCurrentGroup non-null before the first
    ''' UpdateCommandStates call, which reads the current group's step without checking for Nothing.
    ''' </summary>
    Private Sub InitializeWizard()
        Me.mWelcomeGroup.Activate()
    End Sub
    ''' <summary>
    ''' Order matters here. The integration is stored first because Engine reads through it, then
    ''' the last used database is opened, and then the welcome page, generation helper, active model
    ''' and button states are refreshed from that state.
    ''' </summary>
    Friend Sub Connect( _
        ByVal integration As SWIntegration, _
        ByVal myView As TaskpaneView)

        mIntegration = integration
        mMyView = myView
        mSolidWorks = integration.SolidWorks

        ' A failure to open the remembered database is swallowed so the pane still connects.
        ' PopulateWelcome then shows no database when Engine.Group is Nothing.
        Try
            Me.Engine.OpenGroup( _
                Settings.CurrentInstance.General.LastDatabase)
        Catch ex As Exception

        End Try

        PopulateWelcome()

        Me.mModelGeneration = New SolidWorksGeneration(mSolidWorks)

        UpdateActiveModel()
        UpdateCommandStates()
    End Sub

    ''' <summary>
    ''' After this call, Engine and any member that uses mSolidWorks would hit a null reference
    ''' until Connect runs again.
    ''' </summary>
    Friend Sub Disconnect()
        mIntegration = Nothing
        mMyView = Nothing
        mSolidWorks = Nothing
    End Sub

    Public ReadOnly Property HasOpenSolidWorksModel() As Boolean
        Get
            Return (Me.mSWModel IsNot Nothing)
        End Get
    End Property

    Public ReadOnly Property IsGenerating() As Boolean
        Get
            Return (Me.mGenerating)
        End Get
    End Property

    Friend ReadOnly Property Engine() As Engine
        Get
            Return Me.mIntegration.Engine
        End Get
    End Property
    Friend ReadOnly Property Wizard() As Wizard
        Get
            Return Me.mWizard
        End Get
    End Property

    ''' <summary>
    ''' The mouse position is relative to the button's visual. It is converted to screen coordinates
    ''' and then into the client coordinates of the control that hosts the bar, because the tooltip
    ''' helper positions the tip relative to that control.
    ''' </summary>
    Private Sub EnterElement(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim btn As ButtonElement = TryCast(sender, ButtonElement)
        If btn IsNot Nothing Then
            Dim parentControl As Control = btn.Visual.GetHost().ParentControl
            Dim location As Point = btn.Visual.PointToScreen(e.Location)
            Dim controlLocation As Point = parentControl.PointToClient(location)
            Me.mToolTipHelper.NotifyEnter(parentControl, btn, controlLocation, _
                SWTaskPane.StripAmpersands(btn.Text))
        End If
    End Sub
    Private Sub LeaveElement(ByVal sender As Object, _
        ByVal e As System.EventArgs)

        Dim element As Composition.UIElement = TryCast(sender, Composition.UIElement)
        If element IsNot Nothing Then
            Dim parentControl As Control = element.Visual.GetHost().ParentControl
            Me.mToolTipHelper.NotifyLeave(parentControl, element)
        End If
    End Sub

    ''' <summary>
    ''' Removes mnemonic markers from button text for tooltips. A single ampersand is dropped and a
    ''' doubled one becomes a literal ampersand. For example, "&amp;Run" gives "Run", "Save
    ''' &amp;&amp; Close" gives "Save &amp; Close", and a trailing "A&amp;" gives "A", because there
    ''' is no next character to pair with.
    ''' </summary>
    Private Shared Function StripAmpersands(ByVal text As String) As String
        If String.IsNullOrEmpty(text) Then
            Return String.Empty
        End If

        Dim result As New System.Text.StringBuilder(text.Length)
        Dim length As Integer = text.Length - 1

        Dim i As Integer = 0
        While i <= length
            Dim c As Char = text.Chars(i)
            If c = "&"c Then
                ' When a pair is found, one ampersand is kept and i is advanced an extra step, so
                ' the second ampersand is not read as the start of another marker.
                If i < length AndAlso text.Chars(i + 1) = "&"c Then
                    result.Append(c)
                    i += 1
                End If
            Else
                result.Append(c)
            End If
            i += 1
        End While

        Return result.ToString()
    End Function

#Region " button clicks "

    Private Sub mWelcomeButton_ButtonClicked(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles mWelcomeButton.ButtonClicked

        mWelcomeGroup.Activate()
    End Sub
    Private Sub mProjectsButton_ButtonClicked(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles mProjectsButton.ButtonClicked

        mProjectGroup.Activate()
    End Sub
    Private Sub mCaptureButton_ButtonClicked(ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs) _
         Handles mCaptureButton.ButtonClicked

        mCaptureGroup.Activate()

    End Sub

    Private Sub mFormButton_ButtonClicked(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles mFormButton.ButtonClicked

        mFormsGroup.Activate()
    End Sub

    Private Sub mRuleButton_ButtonClicked(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles mRuleButton.ButtonClicked

        mRulesGroup.Activate()
    End Sub

    Private Sub mRunButton_ButtonClicked(ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs) _
       Handles mRunButton.ButtonClicked

        mRunGroup.Activate()
    End Sub

    ''' <summary>
    ''' Every step activation, whether it comes from a button, the wizard's own navigation or an
    ''' Activate call in code, ends up in OnStepActivated.
    ''' </summary>
    Private Sub mWizard_WizardStepActivated( _
       ByVal sender As Object, _
       ByVal e As WizardStepActivatedEventArgs) _
       Handles mWizard.WizardStepActivated

        Me.OnStepActivated(e.WizardStep)
    End Sub

    ''' <summary>
    ''' Instant3d is restored before anything is torn down. The project is cleared without closing
    ''' the model, the engine's group is closed, and the integration then removes the pane's UI.
    ''' </summary>
    Private Sub mCloseButton_ButtonClicked(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles mCloseButton.ButtonClicked

        EnsureInstant3dReset()

        CloseProjectState(False)

        mIntegration.Engine.CloseGroup()
        mIntegration.UITeardown()
    End Sub

    Private Sub mHelpButton_ButtonClicked(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles mHelpButton.ButtonClicked

        LaunchContextualHelp()
    End Sub

    ''' <summary>
    ''' Picks the help topic of the active step, or falls back to the overview topic when no group
    ''' or step is current.
    ''' </summary>
    Friend Sub LaunchContextualHelp()
        Dim currentGroup As WizardStepGroup = Me.mWizard.GetCurrentGroup()
        Dim currentStep As WizardStep = Nothing
        If currentGroup IsNot Nothing Then
            currentStep = currentGroup.GetCurrentStep()
        End If

        If (currentStep Is Me.mCaptureStep) Then
            ' Show the help based on selected tab
            Dim captureStep As CapturePage = Me.mCaptureStep.GetStep(False)
            ShowContextualHelp(captureStep.HelpTopic)
        ElseIf (currentStep IsNot Nothing) Then
            ShowContextualHelp(currentStep.HelpTopic)
        Else
            ' No step is active; show help for the root page
            ShowContextualHelp(HelpTopicId.IDD_QUADEFEN_OVERVIEW)
        End If
    End Sub

    ''' <summary>
    ''' The Static locals are read from SolidWorks on the first call for this pane instance and
    ''' reused afterwards. The help topic enum is formatted with "D", so its numeric value rather
    ''' than its name goes into the argument array passed to the SolidWorks Command call.
    ''' </summary>
    Friend Sub ShowContextualHelp(ByVal helpTopicId As HelpTopicId)
        Static solidWorksLocation As String = Me.mSolidWorks.GetExecutablePath()
        Static solidWorksLanguage As String = Me.mSolidWorks.GetCurrentLanguage()

        ' The path takes the form <SolidWorks path>\lang\<language>\quadefenxpress.chm. The topic
        ' id is passed in decimal form.
        Dim helpPath As String = Path.Combine(solidWorksLocation, "lang")
        helpPath = Path.Combine(helpPath, solidWorksLanguage)
        helpPath = Path.Combine(helpPath, "quadefenxpress.chm")
        Dim args() As String = {helpPath, helpTopicId.ToString("D"), ""}
        Me.mSolidWorks.Command(7001, args)
    End Sub

#End Region

    ''' <summary>
    ''' The page is parented to CurrentStepHost and brought to the front, so it covers any page
    ''' docked there earlier. Pages that implement IRequiresTaskPane get this pane through
    ''' Initialize on every activation, not only the first.
    ''' </summary>
    Private Sub OnStepActivated(ByVal ws As WizardStep)
        Dim pageControl As Control = ws.GetStepUntyped(True)
        pageControl.Dock = DockStyle.Fill
        pageControl.Parent = Me.CurrentStepHost
        pageControl.BringToFront()

        Dim pageTaskPane As IRequiresTaskPane = TryCast(pageControl, IRequiresTaskPane)
        If pageTaskPane IsNot Nothing Then
            pageTaskPane.Initialize(Me)
        End If

        ' The header shows the title, plus the description on a second line only when the
        ' description is not empty.
        lblStepDescription.Text = ws.Title
        If Not String.IsNullOrEmpty(ws.Description) Then
            lblStepDescription.Text += System.Environment.NewLine + ws.Description
        End If
        UpdateCommandStates()

        ' Instant3d is turned off only while the capture step is showing. Every other step
        ' restores it, so leaving capture always undoes the change.
        If ws Is Me.mCaptureStep Then
            Me.mCaptureStep.GetStep(True).DisableInstant3d()
        Else
            Me.EnsureInstant3dReset()
        End If
    End Sub


    ''' <summary>
    ''' Works out enablement from three facts: the welcome page's database path (connected or not),
    ''' whether mProjectModel is set, and the welcome page's ready-model count. Form and rule
    ''' buttons also need the capture button enabled, so without a project all three stay disabled.
    ''' The IsEnabledOverride flags let JustRun and AboutToCapture switch groups off or on on top of
    ''' this.
    ''' </summary>
    Friend Sub UpdateCommandStates()
        Dim currentGroup As WizardStepGroup = Me.mWizard.GetCurrentGroup()
        Dim currentStep As WizardStep = currentGroup.GetCurrentStep()

        Dim isConnected As Boolean = Not String.IsNullOrEmpty( _
            mWelcomeStep.GetStep(True).DatabasePath)

        Me.mWelcomeButton.IsChecked = (currentGroup Is Me.mWelcomeGroup)

        Me.mCaptureButton.IsEnabled = isConnected AndAlso Not (Me.mProjectModel Is Nothing)
        Me.mCaptureButton.IsChecked = (currentGroup Is Me.mCaptureGroup)

        Me.mProjectsButton.IsEnabled = isConnected AndAlso Me.mProjectGroup.IsEnabledOverride
        Me.mProjectsButton.IsChecked = (currentGroup Is Me.mProjectGroup)

        Me.mFormButton.IsEnabled = Me.mCaptureButton.IsEnabled AndAlso Me.mFormsGroup.IsEnabledOverride
        Me.mFormButton.IsChecked = (currentGroup Is Me.mFormsGroup)

        Me.mRuleButton.IsEnabled = Me.mCaptureButton.IsEnabled AndAlso Me.mRulesGroup.IsEnabledOverride
        Me.mRuleButton.IsChecked = (currentGroup Is Me.mRulesGroup)

        ' The run button ignores the database and project checks and depends only on the
        ' ready-model count that PopulateWelcome last pushed to the welcome page.
        Me.mRunButton.IsEnabled = mWelcomeStep.GetStep(True).NumberofReadyModels > 0
        Me.mRunButton.IsChecked = (currentGroup Is Me.mRunGroup)

        Me.mCommandBar.Invalidate()
    End Sub

    ''' <summary>
    ''' The capture page may not have been created yet, so the reset is skipped when there is no
    ''' page.
    ''' </summary>
    Private Sub EnsureInstant3dReset()
        If Me.mCaptureStep.GetStep(False) IsNot Nothing Then
            Me.mCaptureStep.GetStep(False).EnsureInstant3dReset()
        End If
    End Sub

    ''' <summary>
    ''' Before Connect, mIntegration is Nothing and PopulateWelcome would fail on Engine.Group, so
    ''' activation before connecting leaves the page as it is.
    ''' </summary>
    Private Sub mWelcomeStep_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles mWelcomeStep.Activated
        If Not mIntegration Is Nothing Then
            PopulateWelcome()
        End If
    End Sub
    Private Sub mProjectSelectionStep_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles mProjectSelectionStep.Activated
        Me.mProjectSelectionStep.GetStep(False).PopulateModelList(Me.mModelOpenFileName)
    End Sub
    ''' <summary>
    ''' A project that already has inputs disables the add-input step, and one with none enables it.
    ''' </summary>
    Private Sub mCaptureStep_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles mCaptureStep.Activated
        ' Need to do this here incase any rules have been added to the model when changes made in SolidWorks window before re-entering this page, interupting any progress.
        If Me.Engine.Group(mProjectModel).GetInputs(True).Count > 0 Then
            mAddInputStep.IsEnabled = False
        Else
            mAddInputStep.IsEnabled = True
        End If
    End Sub
    Private Sub mListInputsStep_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles mListInputsStep.Activated
        Me.mListInputsStep.GetStep(False).ProjectName = mProjectModel
        Me.mListInputsStep.GetStep(False).PopulateInputList(Me.Engine)
    End Sub
    ''' <summary>
    ''' Refreshes the input list page for the current project when the add-input step opens, so the
    ''' ItemCount that AddFormControl uses as the new input's position is current.
    ''' </summary>
    Private Sub mAddInputStep_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles mAddInputStep.Activated
        Me.mListInputsStep.GetStep(True).ProjectName = mProjectModel
        Me.mListInputsStep.GetStep(True).PopulateInputList(Me.Engine)
    End Sub
    ''' <summary>
    ''' The calculation engine is refilled with the project's default input values before the rules
    ''' tree is built from the engine. Project counts and then rule counts are refreshed afterwards
    ''' so the summary labels match.
    ''' </summary>
    Private Sub mRulesSummaryStep_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles mRulesSummaryStep.Activated
        Call AddDefaultInputsToCalculationEngine()
        Me.mRulesListStep.GetStep(True).PopulateTree(Me.Engine, mProjectModel, OutputRuleType.RuleType.All)
        mRunnableProjects = Me.SetProjectQuantities()
        Me.SetRuleQuantities()
    End Sub
    ''' <summary>
    ''' The tree is filtered by whichever rule types the summary page has selected, instead of the
    ''' All filter used when the summary opens.
    ''' </summary>
    Private Sub mRulesListStep_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles mRulesListStep.Activated
        Me.mRulesListStep.GetStep(False).PopulateTree(Me.Engine, mProjectModel, Me.mRulesSummaryStep.GetStep(False).RulesSelected)
    End Sub

    ''' <summary>
    ''' With several runnable projects the page lists them for the user. With exactly one, it skips
    ''' straight to the run step for that project. With none, the wizard moves back, because there
    ''' is nothing to run.
    ''' </summary>
    Private Sub mRunSelectProjectPage_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles mRunSelectProjectPage.Activated
        mRunnableProjects = Me.SetProjectQuantities()
        If mNumberofReadyModels > 1 Then
            mRunSelectProjectPage.GetStep(False).ProjectsToRun = mRunnableProjects
        ElseIf mNumberofReadyModels = 1 Then
            mRunningProject = mRunnableProjects(0)
            mRunStep.Activate(True)

        Else
            mWizard.MovePrevious()
        End If
    End Sub

    ''' <summary>
    ''' Runs on Activating so the header already carries the project name. The header description
    ''' string is used as a format string with mRunningProject as its only argument.
    ''' </summary>
    Private Sub mRunStep_Activating(ByVal sender As Object, ByVal e As EventArgs) Handles mRunStep.Activating
        Me.mRunStep.Description = String.Format(Strings.ctlInputForm_HeaderDescription, mRunningProject)
    End Sub
    Private Sub mRunStep_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles mRunStep.Activated
        Me.mRunStep.GetStep(True).LoadSpecification(mRunningProject)
    End Sub

    ''' <summary>
    ''' The remembered database path is shown only when the engine actually has a group open.
    ''' Otherwise it is replaced by Nothing. This matters beyond the label, because
    ''' UpdateCommandStates treats an empty DatabasePath on the welcome page as not connected.
    ''' </summary>
    Friend Sub PopulateWelcome()
        Dim welcomePage As WelcomePage = Me.mWelcomeStep.GetStep(False)
        Dim databasePath As String = Settings.CurrentInstance.General.LastDatabase
        If mIntegration.Engine.Group Is Nothing Then
            databasePath = Nothing
        End If
        welcomePage.DatabasePath = databasePath

        If String.IsNullOrEmpty(databasePath) Then
            Me.lblActiveDabase.Text = Strings.SWTaskPane_lblActiveDatabase_NoDatabase
        Else
            Me.lblActiveDabase.Text = _
                String.Format(Strings.SWTaskPane_lblActiveDatabase, _
                    Path.GetFileNameWithoutExtension(databasePath))
        End If

        ' Also recomputes mRunningProject and the run group's enablement through
        ' SetProjectQuantities. The ready count then drives both the welcome page's run button and
        ' the command bar's run button.
        mRunnableProjects = Me.SetProjectQuantities()
        welcomePage.NumberOfProjects = Me.mNumberOfProjects
        welcomePage.NumberofReadyModels = Me.mNumberofReadyModels
        welcomePage.btnRunModels.Enabled = (mNumberofReadyModels > 0)
        welcomePage.btnAddEditModels.Enabled = (Not String.IsNullOrEmpty(welcomePage.DatabasePath))


        Me.mRunButton.IsEnabled = welcomePage.btnRunModels.Enabled


    End Sub

    ''' <summary>
    ''' The SolidWorksApplication wrapper is created on first use. Only the future-version,
    ''' wrong-type and unknown-error results return False. Any other result, FileNotFound included,
    ''' goes on to refresh the active model and make sure a drive part exists.
    ''' </summary>
    Function OpenModelInSolidWorks(ByVal modelPath As String) As Boolean
        If mSolidWorksApplication Is Nothing Then
            mSolidWorksApplication = New SolidWorksApplication(Me.mSolidWorks)
        End If
        Select Case Me.mSolidWorksApplication.OpenFile(modelPath)
            Case SolidWorksApplication.FileOpenErrors.FileNotFound
                Me.mSolidWorks.SendMsgToUser2(String.Format(Strings.Generic_Components_Missing_From_Assembly, modelPath), 0, 0)
            Case SolidWorksApplication.FileOpenErrors.FutureVersion
                Me.mSolidWorks.SendMsgToUser2(String.Format(Strings.SolidWorks_Unable_To_Load_File_Future_Version, modelPath), 0, 0)
                Return False
            Case SolidWorksApplication.FileOpenErrors.IncorrectFileType
                Me.mSolidWorks.SendMsgToUser2(String.Format(Strings.SolidWorks_Unable_To_Load_File_File_Not_SW_File, modelPath), 0, 0)
                Return False
            Case SolidWorksApplication.FileOpenErrors.UnknownError
                Me.mSolidWorks.SendMsgToUser2(String.Format(Strings.SolidWorks_Unable_To_Load_File_UnKnown_Error, modelPath), 0, 0)
                Return False
        End Select


        UpdateActiveModel()
        ' The drive part is looked up by the document's file name without extension. If the group
        ' has none, one is added from the document's full path and that name.
        mDrivePart = Me.Engine.Group.GetDrivePart(Me.mCurrentFile, PartInformation.DrivePart.OpenStyle.SubAssemblies, "")
        If mDrivePart Is Nothing Then
            mDrivePart = Me.Engine.Group.AddDrivePart(Me.mSWModel.GetPathName, Me.mCurrentFile)
        End If
        Return True

    End Function

    ''' <summary>
    ''' Callers pass True from a destroy notification so the pane drops the model instead of reading
    ''' ActiveDoc. Any document type other than a part takes the assembly branch and sets
    ''' mIsAssembly.
    ''' </summary>
    Friend Sub UpdateActiveModel(Optional ByVal modelWasClosed As Boolean = False)
        If modelWasClosed Then
            mSWModel = Nothing
        Else
            mSWModel = Me.mSolidWorks.ActiveDoc
        End If

        If Not mSWModel Is Nothing Then
            If mSWModel.GetType = swDocumentTypes_e.swDocPART Then
                mSWPart = mSWModel       ' Part
                mIsAssembly = False
            Else
                mSWAssembly = mSWModel   ' Assembly
                mIsAssembly = True
            End If
            mModelOpenFileName = mSWModel.GetPathName
            mCurrentFile = System.IO.Path.GetFileNameWithoutExtension(mModelOpenFileName)
        Else
            mModelOpenFileName = Nothing
            mCurrentFile = Nothing
            mSWPart = Nothing       ' Part
            mSWAssembly = Nothing
        End If

        ' Each refresh pushes the group, integration, disabled flag and SolidWorks instance onto
        ' the capture page and reloads its SolidWorks state, so the page never works against an
        ' older model.
        mCaptureStep.GetStep(True).Group = Me.Engine.Group
        mCaptureStep.GetStep(False).Integration = Me.mIntegration
        mCaptureStep.GetStep(False).IsDisabled = Me.mIsDisabled

        mCaptureStep.GetStep(False).SolidWorks = Me.mSolidWorks
        mCaptureStep.GetStep(False).ReloadSolidWorksState(True)
        ' The project selection page must hold a reference to this pane before PopulateModelList,
        ' so it is initialized here if no step activation has done it yet.
        If mProjectSelectionStep.GetStep(True).mTaskPane Is Nothing Then
            mProjectSelectionStep.GetStep(False).IRequiresTaskPane_Initialize(Me)
        End If

        mProjectSelectionStep.GetStep(False).PopulateModelList(Me.mModelOpenFileName)
        ' Rule checks are cleared and the rules group goes back to its first step, so after a
        ' model change the next visit to rules opens on the summary.
        mRulesSummaryStep.GetStep(True).ResetChecks()
        mRulesGroup.StepIndex = 0

    End Sub
    ''' <summary>
    ''' Setting Nothing disables every capture, form and rule step. Any non-null name, even an empty
    ''' one, enables them all and shows that name in the project label.
    ''' </summary>
    Friend Property ProjectModel() As String
        Get
            Return mProjectModel
        End Get
        Set(ByVal Value As String)
            mProjectModel = Value
            If mProjectModel Is Nothing Then
                mCaptureStep.IsEnabled = False
                mListInputsStep.IsEnabled = False
                mAddInputStep.IsEnabled = False
                mRulesSummaryStep.IsEnabled = False
                mRulesListStep.IsEnabled = False
                lblActiveProject.Text = Strings.SWTaskPane_lblActiveProject_NoProject
            Else
                mCaptureStep.IsEnabled = True
                mListInputsStep.IsEnabled = True
                mAddInputStep.IsEnabled = True
                mRulesSummaryStep.IsEnabled = True
                mRulesListStep.IsEnabled = True
                lblActiveProject.Text = _
                    String.Format(Strings.SWTaskPane_lblActiveProject, mProjectModel)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The pane moves to the projects group when that button is usable, and otherwise to the
    ''' welcome step, before any state is cleared. The drive part's assembly is closed only when
    ''' closeModel is True. Clearing the WithEvents document fields also detaches their event
    ''' handlers.
    ''' </summary>
    Friend Sub CloseProjectState(ByVal closeModel As Boolean)
        If mProjectsButton.IsEnabled Then
            mProjectGroup.Activate()
        Else
            mWelcomeStep.Activate(True)
        End If

        If closeModel AndAlso mDrivePart IsNot Nothing Then
            mIntegration.SolidWorks.CloseDoc(mDrivePart.AssemblyFileName)
        End If

        mDrivePart = Nothing
        ProjectModel = Nothing

        mSWPart = Nothing
        mSWAssembly = Nothing
        mSWDrawing = Nothing
    End Sub

    ''' <summary>
    ''' Rejects a name that already exists in the project with a warning and returns False.
    ''' Otherwise the new input takes the position after the last listed item, so with three inputs
    ''' it becomes the fourth. Its default and current values start empty, and the part data and
    ''' input list are refreshed after saving.
    ''' </summary>
    Friend Function AddFormControl(ByVal control As XpressInput) As Boolean
        If Me.Engine.Group(mProjectModel).AlreadyExists(control.InputName) Then
            GlobalizationHelper.Show(Strings.ctlForm_InputAlreadyExists, "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Else
            Dim NewControl As XpressInput = Me.Engine.Group(mProjectModel).CreateInput(control.InputName, Me.mListInputsStep.GetStep(True).ItemCount + 1)
            NewControl.InputType = control.InputType
            NewControl.ListData = control.ListData
            NewControl.Required = control.Required
            NewControl.Increment = control.Increment
            NewControl.MaximumValue = control.MaximumValue
            NewControl.MinimumValue = control.MinimumValue
            NewControl.DefaultValue = ""
            NewControl.CurrentValue = ""
            Me.Engine.Group(mProjectModel).Save(NewControl, NewControl.InputName, "")
            Me.Engine.Group.PartInfo.RefreshBaseData()
            Me.mListInputsStep.GetStep(False).PopulateInputList(Me.Engine)
            Return True

        End If
    End Function
    ''' <summary>
    ''' The duplicate check runs only on a rename. Keeping the same name skips it, and renaming
    ''' "Width" to an existing "Length" returns False without changes. Save receives both the
    ''' original and the new name, and the stored input keeps its default and current values.
    ''' </summary>
    Friend Function UpdateFormControl(ByVal control As XpressInput, ByVal originalName As String) As Boolean
        Dim storedInput As XpressInput

        If originalName = control.InputName Then
            storedInput = Me.Engine.Group(mProjectModel).GetInput(originalName)
        Else
            If Me.Engine.Group(mProjectModel).AlreadyExists(control.InputName) Then
                GlobalizationHelper.Show(Strings.ctlForm_InputAlreadyExists, "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            storedInput = Me.Engine.Group(mProjectModel).GetInput(originalName)
        End If

        storedInput.InputType = control.InputType
        storedInput.ListData = control.ListData
        storedInput.Required = control.Required
        storedInput.Increment = control.Increment
        storedInput.MaximumValue = control.MaximumValue
        storedInput.MinimumValue = control.MinimumValue
        Me.Engine.Group(mProjectModel).Save(storedInput, originalName, control.InputName)
        Me.mListInputsStep.GetStep(False).PopulateInputList(Me.Engine)
        Return True
    End Function
    Friend Sub EditControl(ByVal controlName As String)
        Dim Control As XpressInput = Me.Engine.Group(mProjectModel).GetInput(controlName)
        mAddInputStep.Activate(True)
        mAddInputStep.GetStep(True).EditExisting(Control)
    End Sub
    ''' <summary>
    ''' A successful delete also calls UpdateRuleState, because removing an input can change rule
    ''' counts, the welcome totals and button enablement.
    ''' </summary>
    Friend Function DeleteControl(ByVal controlName As String) As Boolean
        If Me.Engine.Group(mProjectModel).Delete(controlName) Then
            Me.mListInputsStep.GetStep(False).PopulateInputList(Me.Engine)
            Me.UpdateRuleState()
            Return True
        End If
        Return False
    End Function
    Friend Function MoveControlUp(ByVal controlName As String) As Boolean
        Return Me.Engine.Group(mProjectModel).MoveUp(controlName)
    End Function
    Friend Function MoveControlDown(ByVal controlName As String) As Boolean
        Return Me.Engine.Group(mProjectModel).MoveDown(controlName)
    End Function
    Friend Function ShowAddNewInput() As Boolean
        mAddInputStep.Activate(True)
        mAddInputStep.GetStep(True).ClearForm()
        mAddInputStep.GetStep(True).ViewMode = FormAddInputPage.ViewModes.TextBox
    End Function
    ''' <summary>
    ''' Each project input whose name matches a result gets that result's value as its new default
    ''' and is saved. Inputs with no matching result keep their old default. The calculation engine
    ''' is then refilled so it sees the new defaults.
    ''' </summary>
    Friend Sub UpdateDefaults(ByVal InputResults() As InputControl.Results)
        Dim GetDefaults As XpressInput()

        GetDefaults = Me.Engine.Group(mProjectModel).GetInputs(True)
        For Each Item As XpressInput In GetDefaults
            For Each Results As InputControl.Results In InputResults
                If Item.InputName = Results.Name Then
                    Item.DefaultValue = Results.Value
                    Me.Engine.Group(mProjectModel).Save(Item, Item.InputName, "")
                    Exit For
                End If
            Next
        Next
        Call AddDefaultInputsToCalculationEngine()

    End Sub
    ''' <summary>
    ''' Walks the group's assembly dictionary and counts projects and runnable entries separately,
    ''' so a runnable entry adds to the ready count whether or not it is flagged as a project. For
    ''' example, two projects of which one is runnable give a project count of 2 and a ready count
    ''' of 1. The single runnable key then becomes mRunningProject, the run step is enabled and the
    ''' select page is disabled.
    ''' </summary>
    Private Function SetProjectQuantities() As List(Of String)
        Dim myReadyProjectCount As Integer = 0
        Dim TotalProjectsCount As Integer = 0
        Dim myReadyProjectName As New List(Of String)
        Dim Aggregate As KeyValuePair(Of String, PartInformation.PartInfo.AssemblyTypeDetails)

        ' With no open group, both counts stay zero and the list comes back empty.
        If Me.Engine.Group IsNot Nothing Then

            For Each Aggregate In Me.Engine.Group.PartInfo.AssemblyDictionary

                ' Determine how many Total Projects are being tracked
                If Aggregate.Value.IsProject Then
                    TotalProjectsCount += 1
                End If

                ' Determine if there are any ready projects available to be run.
                If Aggregate.Value.IsRunnable Then
                    myReadyProjectCount += 1
                    myReadyProjectName.Add(Aggregate.Key)
                End If
            Next
        End If
        Me.mNumberofReadyModels = myReadyProjectCount
        Me.mNumberOfProjects = TotalProjectsCount
        ' Exceptions while switching step enablement are swallowed, so the counts and the returned
        ' list are still valid.
        Try
            If Me.mNumberofReadyModels > 1 Then
                Me.mRunGroup.IsEnabledOverride = True
                Me.mRunSelectProjectPage.IsEnabled = True
                Me.mRunStep.IsEnabled = True
            ElseIf mNumberofReadyModels = 0 Then
                Me.mRunGroup.IsEnabledOverride = False
            Else
                Me.mRunningProject = myReadyProjectName.Item(0)
                Me.mRunGroup.IsEnabledOverride = True
                Me.mRunStep.IsEnabled = True
                Me.mRunSelectProjectPage.IsEnabled = False
            End If

        Catch ex As Exception

        End Try
        Return myReadyProjectName
    End Function
    ''' <summary>
    ''' The dictionary indexer needs all twelve keys to be present after RefreshRuleSummaryData. A
    ''' missing key throws KeyNotFoundException before the labels are updated.
    ''' </summary>
    Private Sub SetRuleQuantities()
        Call Me.Engine.Group.PartInfo.RefreshRuleSummaryData(mProjectModel)
        Dim Counts As Dictionary(Of String, Integer) = Me.Engine.Group.PartInfo.OutputDataCountDictionary
        Me.mRulesSummaryStep.GetStep(False).RuleCountAllComplete = Counts("RuleCountAllComplete")
        Me.mRulesSummaryStep.GetStep(False).RuleCountAllIncomplete = Counts("RuleCountAllIncomplete")
        Me.mRulesSummaryStep.GetStep(False).RuleCountFileNameComplete = Counts("RuleCountFileNameComplete")
        Me.mRulesSummaryStep.GetStep(False).RuleCountFileNameIncomplete = Counts("RuleCountFileNameIncomplete")
        Me.mRulesSummaryStep.GetStep(False).RuleCountConfigurationComplete = Counts("RuleCountConfigurationComplete")
        Me.mRulesSummaryStep.GetStep(False).RuleCountConfigurationIncomplete = Counts("RuleCountConfigurationIncomplete")
        Me.mRulesSummaryStep.GetStep(False).RuleCountCustomPropertyComplete = Counts("RuleCountCustomPropertyComplete")
        Me.mRulesSummaryStep.GetStep(False).RuleCountCustomPropertyIncomplete = Counts("RuleCountCustomPropertyIncomplete")
        Me.mRulesSummaryStep.GetStep(False).RuleCountDimensionComplete = Counts("RuleCountDimensionComplete")
        Me.mRulesSummaryStep.GetStep(False).RuleCountDimensionIncomplete = Counts("RuleCountDimensionIncomplete")
        Me.mRulesSummaryStep.GetStep(False).RuleCountFeatureComplete = Counts("RuleCountFeatureComplete")
        Me.mRulesSummaryStep.GetStep(False).RuleCountFeatureIncomplete = Counts("RuleCountFeatureIncomplete")
        Me.mRulesSummaryStep.GetStep(False).UpdateLabels()
    End Sub
    ''' <summary>
    ''' Clears the calculation engine and loads each input's default value under its name with
    ''' spaces removed, so "Wall Thickness" becomes WallThickness. The last argument is True for
    ''' every input type except the numeric text box.
    ''' </summary>
    Friend Sub AddDefaultInputsToCalculationEngine()
        Dim Inputs As XpressInput()
        Me.Engine.CalculationEngine.Clear()
        Inputs = Me.Engine.Group(mProjectModel).GetInputs(True)
        For Each item As XpressInput In Inputs

            Dim notNumeric As Boolean = (item.InputType <> XpressInputTypes.Numeric_Text_Box)
            Me.Engine.CalculationEngine.SetValue(item.InputName.Replace(" ", ""), item.DefaultValue, notNumeric)
        Next
    End Sub
    ''' <summary>
    ''' Same loading as AddDefaultInputsToCalculationEngine, but it uses the values the user entered
    ''' for a run instead of the stored defaults.
    ''' </summary>
    Friend Sub AddInputsToCalculationEngine(ByVal InputResults() As InputControl.Results)
        Me.Engine.CalculationEngine.Clear()
        For Each item As InputControl.Results In InputResults
            Dim notNumeric As Boolean = (item.Type <> XpressInputTypes.Numeric_Text_Box)
            Me.Engine.CalculationEngine.SetValue(item.Name.Replace(" ", ""), item.Value, notNumeric)
        Next
    End Sub

    ''' <summary>
    ''' Rule counts are refreshed first, then the part base data, and then the welcome totals and
    ''' button states that depend on them.
    ''' </summary>
    Friend Sub UpdateRuleState()
        Me.SetRuleQuantities()
        If Me.Engine.Group.PartInfo IsNot Nothing Then
            Me.Engine.Group.PartInfo.RefreshBaseData()
        End If
        Me.PopulateWelcome()
        Me.UpdateCommandStates()
    End Sub
    Friend Sub SetRunningProject(ByVal projectName As String)
        mRunningProject = projectName
    End Sub

    ''' <summary>
    ''' Reverses what JustRun switches off, so the earlier groups can be used again.
    ''' </summary>
    Friend Sub AboutToCapture()
        Me.mProjectGroup.IsEnabledOverride = True
        Me.mCaptureGroup.IsEnabledOverride = True
        Me.mFormsGroup.IsEnabledOverride = True
        Me.mRulesGroup.IsEnabledOverride = True
    End Sub
    ''' <summary>
    ''' Returns False and leaves the pane where it is when nothing is runnable. Otherwise it opens
    ''' the select page or the run step, as mRunSelectProjectPage_Activated would, and then switches
    ''' off the project, capture, form and rule groups and their buttons.
    ''' </summary>
    Friend Function JustRun() As Boolean
        mRunnableProjects = Me.SetProjectQuantities()
        If Me.mNumberofReadyModels > 1 Then
            Me.mRunSelectProjectPage.Activate()
            Me.mRunSelectProjectPage.GetStep(True).ProjectsToRun = mRunnableProjects

        ElseIf mNumberofReadyModels = 1 Then
            mRunningProject = mRunnableProjects(0)
            Me.mRunStep.Activate(True)

        Else
            Return False
        End If

        ' Since they already know the setup they don't need to go through the group earlier in the workflow, so disable them.
        Me.mProjectGroup.IsEnabledOverride = False
        Me.mCaptureGroup.IsEnabledOverride = False
        Me.mFormsGroup.IsEnabledOverride = False
        Me.mRulesGroup.IsEnabledOverride = False
        Me.mProjectsButton.IsEnabled = False
        Me.mCaptureButton.IsEnabled = False
        Me.mFormButton.IsEnabled = False
        Me.mRuleButton.IsEnabled = False
        Return True
    End Function
    ''' <summary>
    ''' The Finally block makes sure mGenerating is cleared and the second GeneratingChanged is
    ''' raised even when CreateModelsCore throws.
    ''' </summary>
    Friend Sub CreateModels(ByVal InputResults() As InputControl.Results)
        mGenerating = True
        RaiseEvent GeneratingChanged(Me, EventArgs.Empty)
        Try
            CreateModelsCore(InputResults)
        Finally
            mGenerating = False
            RaiseEvent GeneratingChanged(Me, EventArgs.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' The capture page is disabled while this runs. The report step is shown and cleared, and the
    ''' user's inputs are loaded into the calculation engine before the specification values for
    ''' mRunningProject are read. If the target file already exists it is opened rather than
    ''' generated, and either way the report and the inputs' current values are saved at the end.
    ''' </summary>
    Private Sub CreateModelsCore(ByVal inputResults() As InputControl.Results)
        Dim ReportWriter As Reporting.XMLProcessReportWriter
        Dim Specification As New Specification
        Dim Data As SpecificationDataCollection
        Dim NewDrivePart As MelbeVik.PartInformation.DrivePart

        If Me.mCaptureStep.GetStep(False) IsNot Nothing Then
            Me.mCaptureStep.GetStep(False).IsDisabled = True
        End If
        ReportWriter = New Reporting.XMLProcessReportWriter
        Me.mReportStep.Activate(True)
        Me.mReportStep.GetStep(True).Clear()
        Me.AddInputsToCalculationEngine(inputResults)
        Me.Engine.Group.PartInfo.RefreshDrivePartData() 'This was in to fix the issue of certain rules (e.g.Center of mass) not re-running properly.
        Data = Me.Engine.GetSpecificationValues(mRunningProject, MelbeVik.Strings.InvalidFormula)

        Dim DoGeneration As Boolean = True
        Dim value As SpecificationData

        ' Only entries whose type is "File Name" are checked. The start-process record is written
        ' once, at the first bad name while DoGeneration is still True, and each bad name then
        ' adds its own failure line.
        For Each value In Data.Select(Nothing, "File Name", Nothing, Nothing, Nothing)
            If Not IsValidFileNameResult(value.Result) Then
                If DoGeneration Then
                    ReportWriter.WriteStartProcess(mRunningProject, String.Empty)
                End If
                ReportWriter.WriteUpdateProcess(String.Format(Strings.ctlInputForm_InvalidOutPutCharacters, value.Assembly, value.Result), False)
                DoGeneration = False
            End If
        Next

        ' One bad file name is enough to stop the run. The report is closed as failed, nothing
        ' is generated or opened, and the capture page is enabled again.
        If Not DoGeneration Then
            ReportWriter.WriteEndProcess(False)
            Me.mReportStep.GetStep(True).ReportDetails = ReportWriter
            If Me.mCaptureStep.GetStep(False) IsNot Nothing Then
                Me.mCaptureStep.GetStep(False).IsDisabled = False
            End If
            Return
        End If


        NewDrivePart = Specification.InitialiseXpressAssembly(Me.Engine, Data, mRunningProject, Nothing, Nothing)

        ' When the generated file name already exists on disk, the existing file is opened and
        ' each open result is reported, with only Success marked as passed. The process end is
        ' written as True in every case. Otherwise the model is generated and the generation
        ' helper writes into the same report.
        If System.IO.File.Exists(NewDrivePart.NewFileName) Then
            ReportWriter.WriteStartProcess(String.Format(Strings.Reporting_already_exists, NewDrivePart.NewFileName), "File Exists")
            Select Case Me.mModelGeneration.OpenFileInCad(NewDrivePart.NewFileName)
                Case SolidWorksApplication.FileOpenErrors.FileNotFound
                    ReportWriter.WriteUpdateProcess(String.Format(Strings.Reporting_Unable_to_locate_the_file_The_file_is_not_loaded_or_the_referenced_file_that_is_component_is_suppressed, NewDrivePart.NewFileName), False)
                Case SolidWorksApplication.FileOpenErrors.FutureVersion
                    ReportWriter.WriteUpdateProcess(String.Format(Strings.Reporting_Document_being_opened_is_of_a_future_version, NewDrivePart.NewFileName), False)
                Case SolidWorksApplication.FileOpenErrors.IncorrectFileType
                    ReportWriter.WriteUpdateProcess(String.Format(Strings.Reporting_The_file_being_opened_is_not_a_SolidWorks_File, NewDrivePart.NewFileName), False)
                Case SolidWorksApplication.FileOpenErrors.UnknownError
                    ReportWriter.WriteUpdateProcess(String.Format(Strings.Reporting_An_Unknown_Error_Occurred_Whilst_Opening_This_File, NewDrivePart.NewFileName), False)
                Case SolidWorksApplication.FileOpenErrors.Success
                    ReportWriter.WriteUpdateProcess(String.Format(Strings.Reporting_File_Opened_Successfully, NewDrivePart.NewFileName), True)
            End Select
            ReportWriter.WriteEndProcess(True)
        Else
            mModelGeneration.GenerateModelNow(NewDrivePart.AssemblyType, NewDrivePart, Me.Engine, ReportWriter, True, True)
        End If
        Me.mReportStep.GetStep(True).ReportDetails = ReportWriter
        Dim RunningProjectInputs As XpressInput()

        ' Saves the values used in this run as each matching input's current value, matched by
        ' name in the same way as UpdateDefaults.
        RunningProjectInputs = Me.Engine.Group(mRunningProject).GetInputs(True)
        For Each Item As XpressInput In RunningProjectInputs
            For Each Results As InputControl.Results In inputResults
                If Item.InputName = Results.Name Then
                    Item.CurrentValue = Results.Value
                    Me.Engine.Group(mRunningProject).Save(Item, Item.InputName, "")
                    Exit For
                End If
            Next
        Next

        If Me.mCaptureStep.GetStep(False) IsNot Nothing Then
            Me.mCaptureStep.GetStep(False).IsDisabled = False
        End If

    End Sub

    ''' <summary>
    ''' Rejects Nothing, an empty string and any result that contains one of the characters listed
    ''' in the Case. For example, "Bracket_01" passes, while "A/B" and "Part?" fail.
    ''' </summary>
    Private Shared Function IsValidFileNameResult(ByVal fileNameResult As String) As Boolean

        If fileNameResult Is Nothing Then
            Return False
        End If

        If fileNameResult = "" Then
            Return False
        End If

        Dim lastChar As Integer = fileNameResult.Length - 1
        Dim i As Integer = 0
        While i <= lastChar
            Select Case fileNameResult.Chars(i)
                Case ":"c, "\"c, "<"c, ">"c, "/"c, "?"c, "*"c, """"c, "|"c
                    Return False
            End Select
            i += 1
        End While

        Return True
    End Function

    ''' <summary>
    ''' The report page gets a new writer whose final node is a clone of the running writer's
    ''' current node and its subtree. The page therefore shows a snapshot that later writes to the
    ''' running report do not change.
    ''' </summary>
    Private Sub ModelGeneration_RefreshForm(ByVal MyReport As Reporting.XMLProcessReportWriter) Handles mModelGeneration.RefreshForm
        Dim RefreshReport As New Reporting.XMLProcessReportWriter
        Dim NodeClone As TreeNode

        NodeClone = CType(MyReport.CurrentNode.Clone(), TreeNode)
        RefreshReport.FinalNode = NodeClone
        Me.mReportStep.GetStep(True).ReportDetails = RefreshReport

    End Sub


#Region "Command Button  Code"
    ''' <summary>
    ''' The welcome, form, capture, rule and run clicks also come here to set the check marks. The
    ''' projects button is not in this list, and the check marks are set again by
    ''' UpdateCommandStates when the step activates.
    ''' </summary>
    Private Sub Group_ButtonClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mWelcomeButton.ButtonClicked, mFormButton.ButtonClicked, mCaptureButton.ButtonClicked, mRuleButton.ButtonClicked, mRunButton.ButtonClicked
        UpdateButtons(CType(sender, ButtonElement))
    End Sub

    Private Sub UpdateButtons(ByVal activeButton As ButtonElement)
        UpdateButton(mWelcomeButton, activeButton)
        UpdateButton(mCaptureButton, activeButton)
        UpdateButton(mFormButton, activeButton)
        UpdateButton(mRuleButton, activeButton)
        UpdateButton(mRunButton, activeButton)
    End Sub
    ''' <summary>
    ''' IsChecked is assigned only when it would change, so buttons that are already in the right
    ''' state are not set again.
    ''' </summary>
    Private Sub UpdateButton(ByVal buttonToChange As ButtonElement, ByVal activeButton As ButtonElement)
        Dim shouldBeChecked As Boolean = (buttonToChange Is activeButton)
        If buttonToChange.IsChecked <> shouldBeChecked Then
            buttonToChange.IsChecked = shouldBeChecked
        End If
    End Sub

    ''' <summary>
    ''' Failures to start the external process are swallowed so that clicking the image cannot raise
    ''' an error.
    ''' </summary>
    Private Sub picWizardImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picWizardImage.Click
        Try
            Process.Start("Http://www.product-site.example/")
        Catch
        End Try
    End Sub

    Private Function mSolidWorks_ActiveModelDocChangeNotify() As Integer Handles mSolidWorks.ActiveModelDocChangeNotify
        If mGenerating = True Then
            Exit Function
        End If

        UpdateActiveModel()
        UpdateCommandStates()
    End Function
    ''' <summary>
    ''' When the part is destroyed, the pane forgets the model, resets the project state without
    ''' trying to close any document, and then recomputes the buttons.
    ''' </summary>
    Private Function mSWPart_DestroyNotify2(ByVal DestroyType As Integer) As Integer Handles mSWPart.DestroyNotify2
        UpdateActiveModel(True)
        CloseProjectState(False)
        UpdateCommandStates()
    End Function


    Private Function mSolidWorks_FileNewNotify2(ByVal newDoc As Object, ByVal DocType As Integer, ByVal TemplateName As String) As Integer Handles mSolidWorks.FileNewNotify2
        If mGenerating = True Then
            Exit Function
        End If

        UpdateActiveModel()
        UpdateCommandStates()
    End Function
    ''' <summary>
    ''' Refreshing after a save makes mModelOpenFileName and mCurrentFile reflect the path the
    ''' document was saved to.
    ''' </summary>
    Private Function mSWPart_FileSavePostNotify(ByVal saveType As Integer, ByVal FileName As String) As Integer Handles mSWPart.FileSavePostNotify
        If mGenerating = True Then
            Exit Function
        End If
        UpdateActiveModel()
        UpdateCommandStates()
    End Function


#End Region

    ''' <summary>
    ''' BeginInvoke cannot be used before the window handle exists, so until then the base resize
    ''' runs directly.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal eventargs As System.EventArgs)
        If Me.IsHandleCreated Then

            ' Use BeginInvoke to marshal the OnResize call from the Windows
            ' UI event loop called by WinForms to the MTA thread which creates
            ' the controls.
            ' 
            ' Note:  Posting to the message queue can cause strange behavior
            '        if there are dialogs on the stack, pending paint calls,
            '        or even resize calls; however, it is the best of the least.
            ' The base call sits in a lambda: Mono invokes a delegate made from
            ' AddressOf MyBase.OnResize virtually, which would post this again.
            Me.BeginInvoke( _
                New Action(Of EventArgs)(Sub(args) MyBase.OnResize(args)), _
                eventargs)
        Else
            MyBase.OnResize(eventargs)
        End If
    End Sub

    ''' <summary>
    ''' Exceptions other than critical ones go to the integration's OnException, so they do not
    ''' propagate out of the window procedure.
    ''' </summary>
    <DebuggerStepThrough()>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Don't show this context menu; SolidWorks already brings their own.
        Try
            If m.Msg = WM_CONTEXTMENU Then
                m.Result = IntPtr.Zero
            Else
                MyBase.WndProc(m)
            End If
        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)
            Me.mIntegration.OnException(ex)
        End Try
    End Sub

End Class
