<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QuickText
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(QuickText))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnFinish = New System.Windows.Forms.Button()
        Me.txtQuickText = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.HeaderPanel = New HeaderPanel()
        Me.HeaderLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.picWizardImage = New System.Windows.Forms.PictureBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.HeaderPanel.SuspendLayout()
        Me.HeaderLayoutPanel.SuspendLayout()
        CType(Me.picWizardImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnFinish
        '
        resources.ApplyResources(Me.btnFinish, "btnFinish")
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.UseVisualStyleBackColor = True
        '
        'txtQuickText
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.txtQuickText, 2)
        resources.ApplyResources(Me.txtQuickText, "txtQuickText")
        Me.txtQuickText.Name = "txtQuickText"
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.btnFinish, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancel, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.txtQuickText, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.HeaderPanel, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'HeaderPanel
        '
        Me.HeaderPanel.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.SetColumnSpan(Me.HeaderPanel, 2)
        Me.HeaderPanel.Controls.Add(Me.HeaderLayoutPanel)
        resources.ApplyResources(Me.HeaderPanel, "HeaderPanel")
        Me.HeaderPanel.Name = "HeaderPanel"
        '
        'HeaderLayoutPanel
        '
        Me.HeaderLayoutPanel.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.HeaderLayoutPanel, "HeaderLayoutPanel")
        Me.HeaderLayoutPanel.Controls.Add(Me.lblTitle, 0, 0)
        Me.HeaderLayoutPanel.Controls.Add(Me.picWizardImage, 1, 0)
        Me.HeaderLayoutPanel.Controls.Add(Me.lblDescription, 0, 1)
        Me.HeaderLayoutPanel.Name = "HeaderLayoutPanel"
        '
        'lblTitle
        '
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.Name = "lblTitle"
        '
        'picWizardImage
        '
        resources.ApplyResources(Me.picWizardImage, "picWizardImage")
        Me.picWizardImage.BackColor = System.Drawing.Color.Transparent
        Me.picWizardImage.Name = "picWizardImage"
        Me.HeaderLayoutPanel.SetRowSpan(Me.picWizardImage, 2)
        Me.picWizardImage.TabStop = False
        '
        'lblDescription
        '
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.Name = "lblDescription"
        '
        'QuickText
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "QuickText"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.HeaderPanel.ResumeLayout(False)
        Me.HeaderLayoutPanel.ResumeLayout(False)
        Me.HeaderLayoutPanel.PerformLayout()
        CType(Me.picWizardImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnFinish As System.Windows.Forms.Button
    Friend WithEvents txtQuickText As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents HeaderPanel As HeaderPanel
    Friend WithEvents HeaderLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents picWizardImage As System.Windows.Forms.PictureBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
End Class
