<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportPage
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportPage))
        Me.tvwReporting = New System.Windows.Forms.TreeView()
        Me.imjGoNoGo = New System.Windows.Forms.ImageList(Me.components)
        Me.lnkMoreInformation = New System.Windows.Forms.LinkLabel()
        Me.lblMoreInformation = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnFinish = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvwReporting
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.tvwReporting, 2)
        resources.ApplyResources(Me.tvwReporting, "tvwReporting")
        Me.tvwReporting.ImageList = Me.imjGoNoGo
        Me.tvwReporting.Name = "tvwReporting"
        '
        'imjGoNoGo
        '
        Me.imjGoNoGo.ImageStream = CType(resources.GetObject("imjGoNoGo.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imjGoNoGo.TransparentColor = System.Drawing.Color.Transparent
        Me.imjGoNoGo.Images.SetKeyName(0, "check2_16p.png")
        Me.imjGoNoGo.Images.SetKeyName(1, "delete2_16p.png")
        '
        'lnkMoreInformation
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.lnkMoreInformation, 2)
        resources.ApplyResources(Me.lnkMoreInformation, "lnkMoreInformation")
        Me.lnkMoreInformation.Name = "lnkMoreInformation"
        Me.lnkMoreInformation.TabStop = True
        '
        'lblMoreInformation
        '
        resources.ApplyResources(Me.lblMoreInformation, "lblMoreInformation")
        Me.TableLayoutPanel1.SetColumnSpan(Me.lblMoreInformation, 2)
        Me.lblMoreInformation.Name = "lblMoreInformation"
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.lblMoreInformation, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.tvwReporting, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lnkMoreInformation, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnEdit, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.btnFinish, 1, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'btnEdit
        '
        resources.ApplyResources(Me.btnEdit, "btnEdit")
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnFinish
        '
        resources.ApplyResources(Me.btnFinish, "btnFinish")
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.UseVisualStyleBackColor = True
        '
        'ReportPage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "ReportPage"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tvwReporting As System.Windows.Forms.TreeView
    Friend WithEvents lnkMoreInformation As System.Windows.Forms.LinkLabel
    Friend WithEvents lblMoreInformation As System.Windows.Forms.Label
    Friend WithEvents imjGoNoGo As System.Windows.Forms.ImageList
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnFinish As System.Windows.Forms.Button

End Class
