<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InputControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InputControl))
        Me.chkConfig = New System.Windows.Forms.CheckBox()
        Me.txtConfig = New System.Windows.Forms.TextBox()
        Me.spnConfig = New System.Windows.Forms.NumericUpDown()
        Me.cboConfig = New System.Windows.Forms.ComboBox()
        Me.picWarning = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        CType(Me.spnConfig, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picWarning, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkConfig
        '
        Me.chkConfig.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkConfig.AutoSize = True
        Me.chkConfig.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkConfig.Location = New System.Drawing.Point(0, 0)
        Me.chkConfig.Margin = New System.Windows.Forms.Padding(0)
        Me.chkConfig.Name = "chkConfig"
        Me.chkConfig.Size = New System.Drawing.Size(15, 14)
        Me.chkConfig.TabIndex = 0
        Me.chkConfig.UseVisualStyleBackColor = True
        '
        'txtConfig
        '
        Me.txtConfig.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtConfig.Location = New System.Drawing.Point(0, 14)
        Me.txtConfig.Margin = New System.Windows.Forms.Padding(0)
        Me.txtConfig.Name = "txtConfig"
        Me.txtConfig.Size = New System.Drawing.Size(208, 20)
        Me.txtConfig.TabIndex = 3
        '
        'spnConfig
        '
        Me.spnConfig.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.spnConfig.Location = New System.Drawing.Point(0, 34)
        Me.spnConfig.Margin = New System.Windows.Forms.Padding(0)
        Me.spnConfig.Name = "spnConfig"
        Me.spnConfig.Size = New System.Drawing.Size(211, 20)
        Me.spnConfig.TabIndex = 2
        '
        'cboConfig
        '
        Me.cboConfig.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cboConfig.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboConfig.FormattingEnabled = True
        Me.cboConfig.Location = New System.Drawing.Point(0, 54)
        Me.cboConfig.Margin = New System.Windows.Forms.Padding(0)
        Me.cboConfig.Name = "cboConfig"
        Me.cboConfig.Size = New System.Drawing.Size(260, 21)
        Me.cboConfig.TabIndex = 1
        '
        'picWarning
        '
        Me.picWarning.Dock = System.Windows.Forms.DockStyle.Top
        Me.picWarning.Image = CType(resources.GetObject("picWarning.Image"), System.Drawing.Image)
        Me.picWarning.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.picWarning.Location = New System.Drawing.Point(269, 3)
        Me.picWarning.Name = "picWarning"
        Me.picWarning.Size = New System.Drawing.Size(16, 16)
        Me.picWarning.TabIndex = 0
        Me.picWarning.TabStop = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.picWarning, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(288, 81)
        Me.TableLayoutPanel1.TabIndex = 4
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.chkConfig, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.txtConfig, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.spnConfig, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.cboConfig, 0, 3)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(260, 75)
        Me.TableLayoutPanel2.TabIndex = 4
        '
        'InputControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "InputControl"
        Me.Size = New System.Drawing.Size(288, 81)
        CType(Me.spnConfig, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picWarning, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkConfig As System.Windows.Forms.CheckBox
    Friend WithEvents txtConfig As System.Windows.Forms.TextBox
    Friend WithEvents spnConfig As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboConfig As System.Windows.Forms.ComboBox
    Friend WithEvents picWarning As System.Windows.Forms.PictureBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel

End Class
