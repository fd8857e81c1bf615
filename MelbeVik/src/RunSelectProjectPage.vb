' Wizard step that lists candidate projects and lets the user choose one to run. Assigning
' ProjectsToRun fills the list view, selects any entry matching the task pane's ProjectModel or
' else the first entry, and updates btnRun. Double-clicking or pressing Run advances the wizard
' only while something is selected. On advancing, NextStepRequested hands the first selected
' item's text to the task pane as the running project. The task pane must be set before a
' non-empty list is assigned, because the setter reads ProjectModel.
Imports System.ComponentModel

Friend Class RunSelectProjectPage
    Implements IWizardStep(Of RunSelectProjectPage), IRequiresTaskPane

    Private WithEvents mController As WizardStepController(Of RunSelectProjectPage)

    Private mProjectList As List(Of String)
    Private mTaskPane As SWTaskPane

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "IWizardStep (Interface)"

    Public Sub Initialize(ByVal controller As WizardStepController(Of RunSelectProjectPage)) Implements IWizardStep(Of RunSelectProjectPage).Initialize
        Me.mController = controller
    End Sub

#End Region

#Region "IRequiresTaskPane (Interface)"

    Public Sub IRequiresTaskPane_Initialize(ByVal taskPane As SWTaskPane) Implements IRequiresTaskPane.Initialize
        Me.mTaskPane = taskPane
    End Sub

#End Region

#Region "Properties"

    Public Property ProjectsToRun() As List(Of String)
        Get
            Return Me.mProjectList
        End Get
        Set(ByVal Value As List(Of String))
            ' The list is kept as given. Old items are cleared first so that repeated assignments
            ' do not accumulate, and Nothing leaves the view empty.
            Me.mProjectList = Value
            Me.lsvModelList.Items.Clear()

            If Value IsNot Nothing Then
                For Each prj As String In Value
                    Dim lvwIitem As System.Windows.Forms.ListViewItem
                    lvwIitem = Me.lsvModelList.Items.Add(prj)

                    ' Matching ignores case, so "Alpha" matches a ProjectModel of "ALPHA". Every
                    ' matching item is marked selected.
                    If String.Equals(prj, Me.mTaskPane.ProjectModel, StringComparison.OrdinalIgnoreCase) Then
                        lvwIitem.Selected = True

                    End If
                Next
            End If

            ' Fallback when nothing matched. For example, with {"A", "B"} and ProjectModel "C",
            ' item "A" at index 0 is selected. An empty list leaves no selection, so btnRun ends
            ' up disabled.
            If Me.lsvModelList.SelectedIndices.Count = 0 AndAlso Me.lsvModelList.Items.Count > 0 Then
                Me.lsvModelList.SelectedIndices.Add(0)
            End If

            Me.btnRun.Enabled = Me.IsValid

        End Set
    End Property

#End Region

#Region "Private Members"

    Private Sub mController_NextStepRequested(ByVal sender As Object, ByVal e As CancelEventArgs) Handles mController.NextStepRequested
        ' Cancelling the request keeps the wizard on this page when no project is chosen.
        If Me.lsvModelList.SelectedIndices.Count = 0 Then
            e.Cancel = True

        Else
            Me.mTaskPane.SetRunningProject(Me.lsvModelList.SelectedItems.Item(0).Text)

        End If
    End Sub

#Region "lsvModelList"

    Private Sub lsvModelList_MouseDoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lsvModelList.DoubleClick
        If Me.IsValid Then
            Me.mTaskPane.Wizard.MoveNext()
        End If
    End Sub

    ''' <summary>
    ''' Also drives btnRun's enabled state whenever the selection changes or the list is reassigned.
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean Implements IWizardStep(Of RunSelectProjectPage).IsValid
        Get
            Return Me.lsvModelList.SelectedIndices.Count > 0
        End Get
    End Property

    Private Sub lsvModelList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lsvModelList.SelectedIndexChanged
        Me.btnRun.Enabled = Me.IsValid
    End Sub

#End Region

#Region "btnRun"

    Private Sub btnRun_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRun.Click

        If Me.IsValid Then
            Me.mTaskPane.Wizard.MoveNext()

        End If
    End Sub

#End Region

#End Region

End Class
