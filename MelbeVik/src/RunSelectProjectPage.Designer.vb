<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RunSelectProjectPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RunSelectProjectPage))
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lsvModelList = New System.Windows.Forms.ListView()
        Me.btnRun = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel2
        '
        resources.ApplyResources(Me.TableLayoutPanel2, "TableLayoutPanel2")
        Me.TableLayoutPanel2.Controls.Add(Me.lsvModelList, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnRun, 0, 1)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        '
        'lsvModelList
        '
        resources.ApplyResources(Me.lsvModelList, "lsvModelList")
        Me.lsvModelList.FullRowSelect = True
        Me.lsvModelList.HideSelection = False
        Me.lsvModelList.MultiSelect = False
        Me.lsvModelList.Name = "lsvModelList"
        Me.lsvModelList.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lsvModelList.UseCompatibleStateImageBehavior = False
        Me.lsvModelList.View = System.Windows.Forms.View.List
        '
        'btnRun
        '
        resources.ApplyResources(Me.btnRun, "btnRun")
        Me.btnRun.Image = My.Resources.Resources.media_play_green_16p
        Me.btnRun.Name = "btnRun"
        Me.btnRun.UseVisualStyleBackColor = True
        '
        'RunSelectProjectPage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Name = "RunSelectProjectPage"
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lsvModelList As System.Windows.Forms.ListView
    Friend WithEvents btnRun As System.Windows.Forms.Button
End Class
