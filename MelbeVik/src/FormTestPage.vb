' Runs a form test as a wizard step: it passes the task pane to FormRunnerTest, loads a project's
' specification, pushes applied input results into the task pane's defaults, and redirects "next"
' to the input-list step.
Imports System.ComponentModel
Imports System.Resources

Friend Class FormTestPage
    Implements IWizardStep(Of FormTestPage)
    Implements IRequiresTaskPane

    Private WithEvents mController As WizardStepController(Of FormTestPage)
    Private mTaskPane As SWTaskPane

    Public Sub Initialize(ByVal controller As WizardStepController(Of FormTestPage)) Implements IWizardStep(Of FormTestPage).Initialize
        Me.mController = controller
    End Sub

    ''' <summary>
    ''' This must run before ApplySelected or NextStepRequested fires, because both handlers use
    ''' mTaskPane.
    ''' </summary>
    Public Sub IRequiresTaskPane_Initialize(ByVal taskPane As SWTaskPane) Implements IRequiresTaskPane.Initialize
        mTaskPane = taskPane

        FormRunnerTest.TaskPane = taskPane

    End Sub

    Friend Sub LoadSpecification(ByVal projectName As String)
        FormRunnerTest.ProjectName = projectName
        FormRunnerTest.LoadSpecification(FormRunner.LoadOptions.Default)
    End Sub

    Private Sub FormRunnerTest_ApplySelected(ByVal InputResults() As MelbeVik.InputControl.Results) Handles FormRunnerTest.ApplySelected
        mTaskPane.UpdateDefaults(InputResults)
    End Sub

    Private Sub mController_NextStepRequested(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mController.NextStepRequested
        ' Cancelling stops the controller's own advance, so the explicit Activate call below
        ' decides where the wizard goes.
        e.Cancel = True
        mTaskPane.mListInputsStep.Activate(True)
    End Sub

    Public ReadOnly Property IsValid() As Boolean Implements IWizardStep(Of FormTestPage).IsValid
        Get
            ' The step never blocks validation.
            Return True
        End Get
    End Property

End Class
