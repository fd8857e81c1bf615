' Shows the final node of an XML process report as a fully expanded tree, and offers Edit and
' Finish actions. The wizard controller arrives through Initialize and the task pane through
' InitializeTaskPane. The button, next-step and report-update handlers read mTaskPane without a
' null check, so the task pane must be set before they run. Edit and Finish stay enabled only
' while a valid report exists and no generation is running.
Imports MelbeVik.Reporting
Imports System.ComponentModel

'''<summary>
''' Basic reporting page.
'''</summary>
Friend Class ReportPage
    Implements IWizardStep(Of ReportPage), IRequiresTaskPane

#Region "Controller"

    Private WithEvents mController As WizardStepController(Of ReportPage)

    Public Sub Initialize(ByVal controller As WizardStepController(Of ReportPage)) Implements IWizardStep(Of ReportPage).Initialize
        '
        '   The controller must be set before this call it
        '

        mController = controller


    End Sub

    '''<summary>
    ''' Clears localized info.
    '''</summary>
    Public Sub Clear()

        tvwReporting.Nodes.Clear()

    End Sub

#End Region

#Region "Report details"

    Private WithEvents mReport As XMLProcessReportWriter
    ''' <summary>
    ''' The value must not be Nothing, because FinalNode is read at once. When FinalNode is Nothing,
    ''' the tree keeps whatever it showed before.
    ''' </summary>
    Public Property ReportDetails() As XMLProcessReportWriter
        Get
            Return mReport
        End Get
        Set(ByVal value As XMLProcessReportWriter)
            mReport = value
            If mReport.FinalNode IsNot Nothing Then
                ' Suspending layout around the clear and add lets the tree redraw once instead of
                ' once per change.
                tvwReporting.SuspendLayout()
                tvwReporting.Nodes.Clear()
                tvwReporting.Nodes.Add(mReport.FinalNode)
                tvwReporting.ExpandAll()
                tvwReporting.ResumeLayout()
            End If


        End Set
    End Property

#End Region

    Private Sub lnkMoreInformation_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkMoreInformation.LinkClicked
        System.Diagnostics.Process.Start("http://product-info.example/more")
    End Sub

#Region "ICanCompleteProcess"

    ''' <summary>
    ''' True only when a report is assigned and has produced a final node. Both button-enabling
    ''' handlers use this value.
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean Implements IWizardStep(Of ReportPage).IsValid
        Get
            Return mReport IsNot Nothing AndAlso mReport.FinalNode IsNot Nothing
        End Get
    End Property

    Private Sub mController_NextStepRequested(sender As Object, e As CancelEventArgs) Handles mController.NextStepRequested
        ' Cancelling stops the controller's own advance. Navigation goes to the select-project
        ' page instead, and falls back to the run step when that Activate returns False.
        e.Cancel = True
        If Not mTaskPane.mRunSelectProjectPage.Activate Then
            mTaskPane.mRunStep.Activate()
        End If

    End Sub
#End Region

#Region "TaskPane"

    Private WithEvents mTaskPane As SWTaskPane

    Public Sub InitializeTaskPane(taskPane As SWTaskPane) Implements IRequiresTaskPane.Initialize
        mTaskPane = taskPane

    End Sub

    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        mTaskPane.mRunStep.Activate()
        ' Goes back to the run step and reloads the last specification into its form runner, so
        ' the user can change it and run again.
        mTaskPane.mRunStep.GetStep(True).FormRunnerRunning.LoadSpecification(FormRunner.LoadOptions.Last)
    End Sub

    Private Sub btnFinish_Click(sender As Object, e As EventArgs) Handles btnFinish.Click
        If Not mTaskPane.mRunSelectProjectPage.Activate Then
            mTaskPane.mRunStep.Activate()
        End If
    End Sub

    Private Sub mReport_Updated(sender As Object, e As EventArgs) Handles mReport.Updated
        btnEdit.Enabled = Not mTaskPane.IsGenerating AndAlso IsValid
        btnFinish.Enabled = Not mTaskPane.IsGenerating AndAlso IsValid
    End Sub

#End Region


    ''' <summary>
    ''' This handler applies the same rule as mReport_Updated. The buttons then follow both report
    ''' updates and changes in generation state.
    ''' </summary>
    Private Sub mTaskPane_GeneratingChanged(sender As Object, e As EventArgs) Handles mTaskPane.GeneratingChanged
        btnEdit.Enabled = IsValid AndAlso Not mTaskPane.IsGenerating
        btnFinish.Enabled = IsValid AndAlso Not mTaskPane.IsGenerating
    End Sub


End Class
