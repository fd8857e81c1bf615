Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SWTaskPane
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
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SWTaskPane))
        Me.CommandBarPlaceHolder = New System.Windows.Forms.Panel
        Me.CurrentStepHost = New System.Windows.Forms.Panel
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.HelpCommandBarPlaceHolder = New System.Windows.Forms.Panel
        Me.HeaderLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.lblStepDescription = New System.Windows.Forms.Label
        Me.lblStepTitle = New MelbeVik.DWBigHeadingLabel
        Me.picWizardImage = New System.Windows.Forms.PictureBox
        Me.HeaderPanel = New MelbeVik.HeaderPanel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblActiveDabase = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblActiveProject = New System.Windows.Forms.ToolStripStatusLabel()
        Me.mToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.HeaderLayoutPanel.SuspendLayout()
        CType(Me.picWizardImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CommandBarPlaceHolder
        '
        resources.ApplyResources(Me.CommandBarPlaceHolder, "CommandBarPlaceHolder")
        Me.CommandBarPlaceHolder.Name = "CommandBarPlaceHolder"
        '
        'CurrentStepHost
        '
        resources.ApplyResources(Me.CurrentStepHost, "CurrentStepHost")
        Me.TableLayoutPanel1.SetColumnSpan(Me.CurrentStepHost, 2)
        Me.CurrentStepHost.Name = "CurrentStepHost"
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.HelpCommandBarPlaceHolder, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.CommandBarPlaceHolder, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.HeaderLayoutPanel, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.HeaderPanel, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.CurrentStepHost, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.StatusStrip1, 0, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'HelpCommandBarPlaceHolder
        '
        resources.ApplyResources(Me.HelpCommandBarPlaceHolder, "HelpCommandBarPlaceHolder")
        Me.HelpCommandBarPlaceHolder.Name = "HelpCommandBarPlaceHolder"
        '
        'HeaderLayoutPanel
        '
        resources.ApplyResources(Me.HeaderLayoutPanel, "HeaderLayoutPanel")
        Me.HeaderLayoutPanel.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.SetColumnSpan(Me.HeaderLayoutPanel, 2)
        Me.HeaderLayoutPanel.Controls.Add(Me.lblStepDescription, 0, 1)
        Me.HeaderLayoutPanel.Controls.Add(Me.lblStepTitle, 0, 0)
        Me.HeaderLayoutPanel.Controls.Add(Me.picWizardImage, 1, 0)
        Me.HeaderLayoutPanel.Name = "HeaderLayoutPanel"
        '
        'lblStepDescription
        '
        resources.ApplyResources(Me.lblStepDescription, "lblStepDescription")
        Me.lblStepDescription.Name = "lblStepDescription"
        '
        'lblStepTitle
        '
        resources.ApplyResources(Me.lblStepTitle, "lblStepTitle")
        Me.lblStepTitle.Name = "lblStepTitle"
        '
        'picWizardImage
        '
        resources.ApplyResources(Me.picWizardImage, "picWizardImage")
        Me.picWizardImage.BackColor = System.Drawing.Color.Transparent
        Me.picWizardImage.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picWizardImage.Name = "picWizardImage"
        Me.HeaderLayoutPanel.SetRowSpan(Me.picWizardImage, 2)
        Me.picWizardImage.TabStop = False
        '
        'HeaderPanel
        '
        resources.ApplyResources(Me.HeaderPanel, "HeaderPanel")
        Me.HeaderPanel.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.SetColumnSpan(Me.HeaderPanel, 2)
        Me.HeaderPanel.Name = "HeaderPanel"
        '
        'StatusStrip1
        '
        resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
        Me.TableLayoutPanel1.SetColumnSpan(Me.StatusStrip1, 2)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblActiveDabase, Me.lblActiveProject})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.SizingGrip = False
        '
        'lblActiveDabase
        '
        Me.lblActiveDabase.BackColor = System.Drawing.Color.Transparent
        Me.lblActiveDabase.Name = "lblActiveDabase"
        resources.ApplyResources(Me.lblActiveDabase, "lblActiveDabase")
        '
        'lblActiveProject
        '
        Me.lblActiveProject.BackColor = System.Drawing.Color.Transparent
        Me.lblActiveProject.Name = "lblActiveProject"
        Me.lblActiveProject.Padding = New System.Windows.Forms.Padding(9, 0, 0, 0)
        resources.ApplyResources(Me.lblActiveProject, "lblActiveProject")
        '
        'SWTaskPane
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.Controls.Add(Me.TableLayoutPanel1)
        resources.ApplyResources(Me, "$this")
        Me.Name = "SWTaskPane"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.HeaderLayoutPanel.ResumeLayout(False)
        Me.HeaderLayoutPanel.PerformLayout()
        CType(Me.picWizardImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CommandBarPlaceHolder As System.Windows.Forms.Panel
    Friend WithEvents CurrentStepHost As System.Windows.Forms.Panel
    Friend WithEvents HeaderPanel As MelbeVik.HeaderPanel
    Friend WithEvents HeaderLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblStepTitle As MelbeVik.DWBigHeadingLabel
    Friend WithEvents picWizardImage As System.Windows.Forms.PictureBox
    Friend WithEvents lblStepDescription As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents HelpCommandBarPlaceHolder As System.Windows.Forms.Panel
    Friend WithEvents mToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblActiveProject As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblActiveDabase As System.Windows.Forms.ToolStripStatusLabel

End Class
