' Wizard step that runs a loaded project specification through the FormRunnerRunning control and
' passes its input results to the shared task pane. The controller arrives through Initialize and
' the task pane through IRequiresTaskPane_Initialize. The event handlers dereference mTaskPane, so
' the pane must be supplied before they fire. A Next request starts generation unless the pane is
' already generating, applying results asks the pane to create models, and Cancel steps the wizard
' back.
Imports System.ComponentModel

Friend Class RunPage
    Implements IWizardStep(Of RunPage), IRequiresTaskPane

    Private WithEvents mController As WizardStepController(Of RunPage)

    Private mTaskPane As SWTaskPane

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "IWizardStep (Interface)"

    Public Sub Initialize(ByVal controller As WizardStepController(Of RunPage)) Implements IWizardStep(Of RunPage).Initialize
        Me.mController = controller
    End Sub

    Public ReadOnly Property IsValid() As Boolean Implements IWizardStep(Of RunPage).IsValid
        Get
            Return Not Me.FormRunnerRunning.HasErrors
        End Get
    End Property

#End Region

#Region "IRequiresTaskPane (Interface)"

    Public Sub IRequiresTaskPane_Initialize(ByVal taskPane As SWTaskPane) Implements IRequiresTaskPane.Initialize
        Me.mTaskPane = taskPane
        ' The runner control gets the same pane instance, so it and this page work against one
        ' pane.
        Me.FormRunnerRunning.TaskPane = taskPane
    End Sub

#End Region

#Region "Private Members"

    Friend Sub LoadSpecification(ByVal projectName As String)
        Me.FormRunnerRunning.ProjectName = projectName
        Me.FormRunnerRunning.LoadSpecification(FormRunner.LoadOptions.Default)

    End Sub

#Region "FormRunnerRunning"

    Private Sub FormRunnerRunning_ApplySelected(ByVal InputResults() As InputControl.Results) Handles FormRunnerRunning.ApplySelected
        Me.mTaskPane.CreateModels(InputResults)
    End Sub

    Private Sub mController_NextStepRequested(ByVal sender As Object, ByVal e As CancelEventArgs) Handles mController.NextStepRequested
        ' Generation is not started again while the pane reports a run in progress. e.Cancel is
        ' never set here.
        If Not Me.mTaskPane.mGenerating Then
            Me.FormRunnerRunning.BeginGeneration()

        End If

    End Sub

    Private Sub FormRunnerRunning_Cancel() Handles FormRunnerRunning.Cancel

        Me.mTaskPane.Wizard.MovePrevious()

    End Sub

#End Region

#End Region

End Class
