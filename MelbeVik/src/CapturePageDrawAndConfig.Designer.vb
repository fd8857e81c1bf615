<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CapturePageDrawAndConfig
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CapturePageDrawAndConfig))
        Me.hpMain = New System.Windows.Forms.HelpProvider()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblDrawingName = New System.Windows.Forms.Label()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.SectionHeader2 = New SectionHeader()
        Me.lblDwaringNameLabel = New System.Windows.Forms.Label()
        Me.optConfigDrivenYes = New System.Windows.Forms.RadioButton()
        Me.optConfigDrivenNo = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SectionHeader1 = New SectionHeader()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblConfigDrivenNo = New System.Windows.Forms.Label()
        Me.lblConfigDrivenYes = New System.Windows.Forms.Label()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.lblDrawingName, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnAdd, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnDelete, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.SectionHeader2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblDwaringNameLabel, 0, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.hpMain.SetShowHelp(Me.TableLayoutPanel1, CType(resources.GetObject("TableLayoutPanel1.ShowHelp"), Boolean))
        '
        'lblDrawingName
        '
        Me.lblDrawingName.BackColor = System.Drawing.Color.White
        Me.lblDrawingName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblDrawingName, "lblDrawingName")
        Me.lblDrawingName.Name = "lblDrawingName"
        Me.TableLayoutPanel1.SetRowSpan(Me.lblDrawingName, 2)
        Me.hpMain.SetShowHelp(Me.lblDrawingName, CType(resources.GetObject("lblDrawingName.ShowHelp"), Boolean))
        '
        'btnAdd
        '
        Me.btnAdd.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.btnAdd, "btnAdd")
        Me.btnAdd.Name = "btnAdd"
        Me.hpMain.SetShowHelp(Me.btnAdd, CType(resources.GetObject("btnAdd.ShowHelp"), Boolean))
        Me.btnAdd.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.Name = "btnDelete"
        Me.hpMain.SetShowHelp(Me.btnDelete, CType(resources.GetObject("btnDelete.ShowHelp"), Boolean))
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'SectionHeader2
        '
        Me.SectionHeader2.Active = False
        resources.ApplyResources(Me.SectionHeader2, "SectionHeader2")
        Me.TableLayoutPanel1.SetColumnSpan(Me.SectionHeader2, 2)
        Me.SectionHeader2.DrawBottom = False
        Me.SectionHeader2.DrawLeft = True
        Me.SectionHeader2.DrawRight = True
        Me.SectionHeader2.DrawTop = True
        Me.SectionHeader2.DynamicResponse = False
        Me.SectionHeader2.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.SectionHeader2.Image = Nothing
        Me.SectionHeader2.LeftAligned = True
        Me.SectionHeader2.Name = "SectionHeader2"
        Me.hpMain.SetShowHelp(Me.SectionHeader2, CType(resources.GetObject("SectionHeader2.ShowHelp"), Boolean))
        Me.SectionHeader2.TransparentColor = System.Drawing.Color.Magenta
        Me.SectionHeader2.TrimText = False
        Me.SectionHeader2.WrapText = False
        '
        'lblDwaringNameLabel
        '
        resources.ApplyResources(Me.lblDwaringNameLabel, "lblDwaringNameLabel")
        Me.TableLayoutPanel1.SetColumnSpan(Me.lblDwaringNameLabel, 2)
        Me.lblDwaringNameLabel.Name = "lblDwaringNameLabel"
        Me.hpMain.SetShowHelp(Me.lblDwaringNameLabel, CType(resources.GetObject("lblDwaringNameLabel.ShowHelp"), Boolean))
        '
        'optConfigDrivenYes
        '
        resources.ApplyResources(Me.optConfigDrivenYes, "optConfigDrivenYes")
        Me.optConfigDrivenYes.Name = "optConfigDrivenYes"
        Me.hpMain.SetShowHelp(Me.optConfigDrivenYes, CType(resources.GetObject("optConfigDrivenYes.ShowHelp"), Boolean))
        Me.optConfigDrivenYes.TabStop = True
        Me.optConfigDrivenYes.UseVisualStyleBackColor = True
        '
        'optConfigDrivenNo
        '
        resources.ApplyResources(Me.optConfigDrivenNo, "optConfigDrivenNo")
        Me.optConfigDrivenNo.Name = "optConfigDrivenNo"
        Me.hpMain.SetShowHelp(Me.optConfigDrivenNo, CType(resources.GetObject("optConfigDrivenNo.ShowHelp"), Boolean))
        Me.optConfigDrivenNo.TabStop = True
        Me.optConfigDrivenNo.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.TableLayoutPanel3.SetColumnSpan(Me.Label1, 2)
        Me.Label1.Name = "Label1"
        Me.hpMain.SetShowHelp(Me.Label1, CType(resources.GetObject("Label1.ShowHelp"), Boolean))
        '
        'SectionHeader1
        '
        Me.SectionHeader1.Active = False
        resources.ApplyResources(Me.SectionHeader1, "SectionHeader1")
        Me.TableLayoutPanel3.SetColumnSpan(Me.SectionHeader1, 2)
        Me.SectionHeader1.DrawBottom = False
        Me.SectionHeader1.DrawLeft = True
        Me.SectionHeader1.DrawRight = True
        Me.SectionHeader1.DrawTop = True
        Me.SectionHeader1.DynamicResponse = False
        Me.SectionHeader1.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.SectionHeader1.Image = Nothing
        Me.SectionHeader1.LeftAligned = True
        Me.SectionHeader1.Name = "SectionHeader1"
        Me.hpMain.SetShowHelp(Me.SectionHeader1, CType(resources.GetObject("SectionHeader1.ShowHelp"), Boolean))
        Me.SectionHeader1.TransparentColor = System.Drawing.Color.Magenta
        Me.SectionHeader1.TrimText = False
        Me.SectionHeader1.WrapText = False
        '
        'TableLayoutPanel2
        '
        resources.ApplyResources(Me.TableLayoutPanel2, "TableLayoutPanel2")
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel3, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel1, 0, 1)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.hpMain.SetShowHelp(Me.TableLayoutPanel2, CType(resources.GetObject("TableLayoutPanel2.ShowHelp"), Boolean))
        '
        'TableLayoutPanel3
        '
        resources.ApplyResources(Me.TableLayoutPanel3, "TableLayoutPanel3")
        Me.TableLayoutPanel3.Controls.Add(Me.lblConfigDrivenNo, 1, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.lblConfigDrivenYes, 1, 3)
        Me.TableLayoutPanel3.Controls.Add(Me.SectionHeader1, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Label1, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.optConfigDrivenNo, 0, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.optConfigDrivenYes, 0, 3)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        '
        'lblConfigDrivenNo
        '
        resources.ApplyResources(Me.lblConfigDrivenNo, "lblConfigDrivenNo")
        Me.lblConfigDrivenNo.Name = "lblConfigDrivenNo"
        Me.hpMain.SetShowHelp(Me.lblConfigDrivenNo, CType(resources.GetObject("lblConfigDrivenNo.ShowHelp"), Boolean))
        '
        'lblConfigDrivenYes
        '
        resources.ApplyResources(Me.lblConfigDrivenYes, "lblConfigDrivenYes")
        Me.lblConfigDrivenYes.Name = "lblConfigDrivenYes"
        Me.hpMain.SetShowHelp(Me.lblConfigDrivenYes, CType(resources.GetObject("lblConfigDrivenYes.ShowHelp"), Boolean))
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.DefaultExt = "slddrw"
        resources.ApplyResources(Me.OpenFileDialog, "OpenFileDialog")
        '
        'CapturePageDrawAndConfig
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Name = "CapturePageDrawAndConfig"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents hpMain As System.Windows.Forms.HelpProvider
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SectionHeader2 As SectionHeader
    Friend WithEvents optConfigDrivenYes As System.Windows.Forms.RadioButton
    Friend WithEvents optConfigDrivenNo As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SectionHeader1 As SectionHeader
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblDrawingName As System.Windows.Forms.Label
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents lblDwaringNameLabel As System.Windows.Forms.Label
    Friend WithEvents lblConfigDrivenNo As System.Windows.Forms.Label
    Friend WithEvents lblConfigDrivenYes As System.Windows.Forms.Label
End Class
