<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RunPage
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RunPage))
        Me.FormRunnerRunning = New MelbeVik.FormRunner()
        Me.SuspendLayout()
        '
        'FormRunnerRunning
        '
        Me.FormRunnerRunning.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.FormRunnerRunning, "FormRunnerRunning")
        Me.FormRunnerRunning.Name = "FormRunnerRunning"
        Me.FormRunnerRunning.ProjectName = Nothing
        Me.FormRunnerRunning.TaskPane = Nothing
        Me.FormRunnerRunning.TestMode = False
        '
        'RunPage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.FormRunnerRunning)
        Me.Name = "RunPage"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FormRunnerRunning As FormRunner
End Class
