<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RulesDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RulesDialog))
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.tsInputs = New System.Windows.Forms.ToolStripDropDownButton()
        Me.CustomerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsQuickText = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsModify = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsQuickSplit = New System.Windows.Forms.ToolStripSeparator()
        Me.tsRecentSplit = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsOperators = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsAddition = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsSubtract = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsDivision = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsMultiply = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsAmpersand = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsOpenBrace = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsCloseBrace = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsEquality = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsSmaller = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsGreater = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsEquals = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsNotEquals = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsSmallerEquals = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsGreaterEquals = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsNot = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsOr = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsAnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsIf = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsHelp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsClearRule = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsIncreaseTextSize = New System.Windows.Forms.ToolStripButton()
        Me.tsDecreaseTextSize = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.txtFormulaResult = New System.Windows.Forms.RichTextBox()
        Me.lblResult = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.rtbRuleHelper = New System.Windows.Forms.Label()
        Me.HeaderPanel = New MelbeVik.HeaderPanel()
        Me.HeaderLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.picWizardImage = New System.Windows.Forms.PictureBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.FooterPanel1 = New MelbeVik.FooterPanel()
        Me.tsMain.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.HeaderPanel.SuspendLayout()
        Me.HeaderLayoutPanel.SuspendLayout()
        CType(Me.picWizardImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FooterPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tsMain
        '
        Me.tsMain.BackColor = System.Drawing.Color.Transparent
        Me.tsMain.GripMargin = New System.Windows.Forms.Padding(0)
        Me.tsMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsInputs, Me.ToolStripSeparator3, Me.tsQuickText, Me.ToolStripSeparator7, Me.tsOperators, Me.ToolStripSeparator8, Me.tsEquality, Me.ToolStripSeparator9, Me.tsHelp, Me.ToolStripSeparator4, Me.tsClearRule, Me.ToolStripSeparator10, Me.tsIncreaseTextSize, Me.tsDecreaseTextSize, Me.ToolStripSeparator11})
        resources.ApplyResources(Me.tsMain, "tsMain")
        Me.tsMain.Name = "tsMain"
        '
        'tsInputs
        '
        Me.tsInputs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsInputs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CustomerToolStripMenuItem})
        resources.ApplyResources(Me.tsInputs, "tsInputs")
        Me.tsInputs.Name = "tsInputs"
        '
        'CustomerToolStripMenuItem
        '
        Me.CustomerToolStripMenuItem.Name = "CustomerToolStripMenuItem"
        resources.ApplyResources(Me.CustomerToolStripMenuItem, "CustomerToolStripMenuItem")
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'tsQuickText
        '
        Me.tsQuickText.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsQuickText.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsModify, Me.tsQuickSplit, Me.tsRecentSplit})
        resources.ApplyResources(Me.tsQuickText, "tsQuickText")
        Me.tsQuickText.Name = "tsQuickText"
        '
        'tsModify
        '
        Me.tsModify.Name = "tsModify"
        resources.ApplyResources(Me.tsModify, "tsModify")
        '
        'tsQuickSplit
        '
        Me.tsQuickSplit.Name = "tsQuickSplit"
        resources.ApplyResources(Me.tsQuickSplit, "tsQuickSplit")
        '
        'tsRecentSplit
        '
        Me.tsRecentSplit.Name = "tsRecentSplit"
        resources.ApplyResources(Me.tsRecentSplit, "tsRecentSplit")
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        resources.ApplyResources(Me.ToolStripSeparator7, "ToolStripSeparator7")
        '
        'tsOperators
        '
        Me.tsOperators.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsOperators.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsAddition, Me.tsSubtract, Me.tsDivision, Me.tsMultiply, Me.ToolStripSeparator1, Me.tsAmpersand, Me.tsOpenBrace, Me.tsCloseBrace})
        resources.ApplyResources(Me.tsOperators, "tsOperators")
        Me.tsOperators.Name = "tsOperators"
        '
        'tsAddition
        '
        Me.tsAddition.Name = "tsAddition"
        resources.ApplyResources(Me.tsAddition, "tsAddition")
        '
        'tsSubtract
        '
        Me.tsSubtract.Name = "tsSubtract"
        resources.ApplyResources(Me.tsSubtract, "tsSubtract")
        '
        'tsDivision
        '
        Me.tsDivision.Name = "tsDivision"
        resources.ApplyResources(Me.tsDivision, "tsDivision")
        '
        'tsMultiply
        '
        Me.tsMultiply.Name = "tsMultiply"
        resources.ApplyResources(Me.tsMultiply, "tsMultiply")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'tsAmpersand
        '
        Me.tsAmpersand.Name = "tsAmpersand"
        resources.ApplyResources(Me.tsAmpersand, "tsAmpersand")
        '
        'tsOpenBrace
        '
        Me.tsOpenBrace.Name = "tsOpenBrace"
        resources.ApplyResources(Me.tsOpenBrace, "tsOpenBrace")
        '
        'tsCloseBrace
        '
        Me.tsCloseBrace.Name = "tsCloseBrace"
        resources.ApplyResources(Me.tsCloseBrace, "tsCloseBrace")
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        resources.ApplyResources(Me.ToolStripSeparator8, "ToolStripSeparator8")
        '
        'tsEquality
        '
        Me.tsEquality.BackColor = System.Drawing.Color.Transparent
        Me.tsEquality.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsEquality.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsSmaller, Me.tsGreater, Me.tsEquals, Me.tsNotEquals, Me.tsSmallerEquals, Me.tsGreaterEquals, Me.ToolStripSeparator2, Me.tsNot, Me.tsOr, Me.tsAnd, Me.ToolStripSeparator5, Me.tsIf})
        Me.tsEquality.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.tsEquality, "tsEquality")
        Me.tsEquality.Name = "tsEquality"
        '
        'tsSmaller
        '
        Me.tsSmaller.Name = "tsSmaller"
        resources.ApplyResources(Me.tsSmaller, "tsSmaller")
        '
        'tsGreater
        '
        Me.tsGreater.Name = "tsGreater"
        resources.ApplyResources(Me.tsGreater, "tsGreater")
        '
        'tsEquals
        '
        Me.tsEquals.Name = "tsEquals"
        resources.ApplyResources(Me.tsEquals, "tsEquals")
        '
        'tsNotEquals
        '
        Me.tsNotEquals.Name = "tsNotEquals"
        resources.ApplyResources(Me.tsNotEquals, "tsNotEquals")
        '
        'tsSmallerEquals
        '
        Me.tsSmallerEquals.Name = "tsSmallerEquals"
        resources.ApplyResources(Me.tsSmallerEquals, "tsSmallerEquals")
        '
        'tsGreaterEquals
        '
        Me.tsGreaterEquals.Name = "tsGreaterEquals"
        resources.ApplyResources(Me.tsGreaterEquals, "tsGreaterEquals")
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'tsNot
        '
        Me.tsNot.Name = "tsNot"
        resources.ApplyResources(Me.tsNot, "tsNot")
        '
        'tsOr
        '
        Me.tsOr.Name = "tsOr"
        resources.ApplyResources(Me.tsOr, "tsOr")
        '
        'tsAnd
        '
        Me.tsAnd.Name = "tsAnd"
        resources.ApplyResources(Me.tsAnd, "tsAnd")
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        '
        'tsIf
        '
        Me.tsIf.Name = "tsIf"
        resources.ApplyResources(Me.tsIf, "tsIf")
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        resources.ApplyResources(Me.ToolStripSeparator9, "ToolStripSeparator9")
        '
        'tsHelp
        '
        Me.tsHelp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsHelp, "tsHelp")
        Me.tsHelp.Name = "tsHelp"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'tsClearRule
        '
        Me.tsClearRule.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsClearRule.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.tsClearRule, "tsClearRule")
        Me.tsClearRule.Name = "tsClearRule"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        resources.ApplyResources(Me.ToolStripSeparator10, "ToolStripSeparator10")
        '
        'tsIncreaseTextSize
        '
        Me.tsIncreaseTextSize.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsIncreaseTextSize.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.tsIncreaseTextSize, "tsIncreaseTextSize")
        Me.tsIncreaseTextSize.Name = "tsIncreaseTextSize"
        '
        'tsDecreaseTextSize
        '
        Me.tsDecreaseTextSize.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsDecreaseTextSize.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.tsDecreaseTextSize, "tsDecreaseTextSize")
        Me.tsDecreaseTextSize.Name = "tsDecreaseTextSize"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        resources.ApplyResources(Me.ToolStripSeparator11, "ToolStripSeparator11")
        '
        'txtFormulaResult
        '
        Me.txtFormulaResult.AutoWordSelection = True
        Me.txtFormulaResult.BackColor = System.Drawing.Color.White
        Me.txtFormulaResult.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtFormulaResult, "txtFormulaResult")
        Me.txtFormulaResult.HideSelection = False
        Me.txtFormulaResult.Name = "txtFormulaResult"
        Me.txtFormulaResult.Text = Strings.ctlRulesBuilder_Dimension_HelperLines_5
        '
        'lblResult
        '
        resources.ApplyResources(Me.lblResult, "lblResult")
        Me.lblResult.Name = "lblResult"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnOK, 1, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'TableLayoutPanel2
        '
        resources.ApplyResources(Me.TableLayoutPanel2, "TableLayoutPanel2")
        Me.TableLayoutPanel2.Controls.Add(Me.lblResult, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox1, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox2, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.rtbRuleHelper, 1, 1)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.MelbeVik.My.Resources.Resources.RulesDialogHelpPlain32
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = Global.MelbeVik.My.Resources.Resources.RuleResultPlain32
        resources.ApplyResources(Me.PictureBox2, "PictureBox2")
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabStop = False
        '
        'rtbRuleHelper
        '
        resources.ApplyResources(Me.rtbRuleHelper, "rtbRuleHelper")
        Me.rtbRuleHelper.Name = "rtbRuleHelper"
        '
        'HeaderPanel
        '
        Me.HeaderPanel.BackColor = System.Drawing.Color.White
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
        'FooterPanel1
        '
        Me.FooterPanel1.Controls.Add(Me.TableLayoutPanel1)
        resources.ApplyResources(Me.FooterPanel1, "FooterPanel1")
        Me.FooterPanel1.Name = "FooterPanel1"
        '
        'RulesDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.txtFormulaResult)
        Me.Controls.Add(Me.tsMain)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.FooterPanel1)
        Me.Controls.Add(Me.HeaderPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "RulesDialog"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.tsMain.ResumeLayout(False)
        Me.tsMain.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.HeaderPanel.ResumeLayout(False)
        Me.HeaderLayoutPanel.ResumeLayout(False)
        Me.HeaderLayoutPanel.PerformLayout()
        CType(Me.picWizardImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FooterPanel1.ResumeLayout(False)
        Me.FooterPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsInputs As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents CustomerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsQuickText As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsModify As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsQuickSplit As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsRecentSplit As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsOperators As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsAddition As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsSubtract As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsDivision As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsMultiply As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsAmpersand As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsOpenBrace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsCloseBrace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsEquality As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsSmaller As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsGreater As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsEquals As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsNotEquals As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsSmallerEquals As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsGreaterEquals As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsNot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsOr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsAnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsIf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsClearRule As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsIncreaseTextSize As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsDecreaseTextSize As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents txtFormulaResult As System.Windows.Forms.RichTextBox
    Friend WithEvents lblResult As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents rtbRuleHelper As System.Windows.Forms.Label
    Friend WithEvents HeaderPanel As HeaderPanel
    Friend WithEvents HeaderLayoutPanel As TableLayoutPanel
    Friend WithEvents lblTitle As Label
    Friend WithEvents picWizardImage As PictureBox
    Friend WithEvents lblDescription As Label
    Friend WithEvents FooterPanel1 As FooterPanel
    Friend WithEvents tsHelp As ToolStripButton
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
End Class
