<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAddInputPage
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAddInputPage))
        Me.lblOptions = New System.Windows.Forms.Label()
        Me.txtItemIncrement = New System.Windows.Forms.TextBox()
        Me.lblIncrement = New System.Windows.Forms.Label()
        Me.txtItemMaximumValue = New System.Windows.Forms.TextBox()
        Me.lblMaximum = New System.Windows.Forms.Label()
        Me.txtItemMinimumValue = New System.Windows.Forms.TextBox()
        Me.lblMinimum = New System.Windows.Forms.Label()
        Me.chkItemRequired = New System.Windows.Forms.CheckBox()
        Me.lblRequired = New System.Windows.Forms.Label()
        Me.cboItemType = New System.Windows.Forms.ComboBox()
        Me.lblType = New System.Windows.Forms.Label()
        Me.txtItemName = New System.Windows.Forms.TextBox()
        Me.lblItemName = New System.Windows.Forms.Label()
        Me.Errors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtItemOptions = New MelbeVik.TheTextBoxThatWorks(Me.components)
        Me.bottomPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnCreate = New System.Windows.Forms.Button()
        CType(Me.Errors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.bottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblOptions
        '
        resources.ApplyResources(Me.lblOptions, "lblOptions")
        Me.lblOptions.Name = "lblOptions"
        '
        'txtItemIncrement
        '
        resources.ApplyResources(Me.txtItemIncrement, "txtItemIncrement")
        Me.txtItemIncrement.Name = "txtItemIncrement"
        '
        'lblIncrement
        '
        resources.ApplyResources(Me.lblIncrement, "lblIncrement")
        Me.lblIncrement.Name = "lblIncrement"
        '
        'txtItemMaximumValue
        '
        resources.ApplyResources(Me.txtItemMaximumValue, "txtItemMaximumValue")
        Me.txtItemMaximumValue.Name = "txtItemMaximumValue"
        '
        'lblMaximum
        '
        resources.ApplyResources(Me.lblMaximum, "lblMaximum")
        Me.lblMaximum.Name = "lblMaximum"
        '
        'txtItemMinimumValue
        '
        resources.ApplyResources(Me.txtItemMinimumValue, "txtItemMinimumValue")
        Me.txtItemMinimumValue.Name = "txtItemMinimumValue"
        '
        'lblMinimum
        '
        resources.ApplyResources(Me.lblMinimum, "lblMinimum")
        Me.lblMinimum.Name = "lblMinimum"
        '
        'chkItemRequired
        '
        resources.ApplyResources(Me.chkItemRequired, "chkItemRequired")
        Me.chkItemRequired.Name = "chkItemRequired"
        Me.chkItemRequired.UseVisualStyleBackColor = True
        '
        'lblRequired
        '
        resources.ApplyResources(Me.lblRequired, "lblRequired")
        Me.lblRequired.Name = "lblRequired"
        '
        'cboItemType
        '
        resources.ApplyResources(Me.cboItemType, "cboItemType")
        Me.cboItemType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboItemType.FormattingEnabled = True
        Me.cboItemType.Items.AddRange(New Object() {resources.GetString("cboItemType.Items"), resources.GetString("cboItemType.Items1"), resources.GetString("cboItemType.Items2"), resources.GetString("cboItemType.Items3"), resources.GetString("cboItemType.Items4")})
        Me.cboItemType.Name = "cboItemType"
        '
        'lblType
        '
        resources.ApplyResources(Me.lblType, "lblType")
        Me.lblType.Name = "lblType"
        '
        'txtItemName
        '
        resources.ApplyResources(Me.txtItemName, "txtItemName")
        Me.txtItemName.Name = "txtItemName"
        '
        'lblItemName
        '
        resources.ApplyResources(Me.lblItemName, "lblItemName")
        Me.lblItemName.Name = "lblItemName"
        '
        'Errors
        '
        Me.Errors.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.Errors.ContainerControl = Me
        resources.ApplyResources(Me.Errors, "Errors")
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.lblItemName, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtItemName, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblType, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.cboItemType, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblRequired, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.chkItemRequired, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblMinimum, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.txtItemMinimumValue, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.lblMaximum, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.txtItemMaximumValue, 0, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.lblIncrement, 0, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.txtItemIncrement, 0, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.lblOptions, 0, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.txtItemOptions, 0, 13)
        Me.TableLayoutPanel1.Controls.Add(Me.bottomPanel, 0, 14)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'txtItemOptions
        '
        Me.txtItemOptions.AcceptsReturn = True
        resources.ApplyResources(Me.txtItemOptions, "txtItemOptions")
        Me.txtItemOptions.Name = "txtItemOptions"
        '
        'bottomPanel
        '
        resources.ApplyResources(Me.bottomPanel, "bottomPanel")
        Me.bottomPanel.Controls.Add(Me.btnCancel, 0, 0)
        Me.bottomPanel.Controls.Add(Me.btnCreate, 1, 0)
        Me.bottomPanel.Name = "bottomPanel"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnCreate
        '
        resources.ApplyResources(Me.btnCreate, "btnCreate")
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'FormAddInputPage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "FormAddInputPage"
        CType(Me.Errors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.bottomPanel.ResumeLayout(False)
        Me.bottomPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents txtItemIncrement As System.Windows.Forms.TextBox
    Friend WithEvents txtItemMaximumValue As System.Windows.Forms.TextBox
    Friend WithEvents txtItemMinimumValue As System.Windows.Forms.TextBox
    Friend WithEvents chkItemRequired As System.Windows.Forms.CheckBox
    Friend WithEvents cboItemType As System.Windows.Forms.ComboBox
    Friend WithEvents txtItemName As System.Windows.Forms.TextBox
    Friend WithEvents lblOptions As System.Windows.Forms.Label
    Friend WithEvents lblIncrement As System.Windows.Forms.Label
    Friend WithEvents lblMaximum As System.Windows.Forms.Label
    Friend WithEvents lblMinimum As System.Windows.Forms.Label
    Friend WithEvents lblRequired As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents lblItemName As System.Windows.Forms.Label
    Friend WithEvents Errors As System.Windows.Forms.ErrorProvider
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents txtItemOptions As TheTextBoxThatWorks
    Friend WithEvents btnCreate As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents bottomPanel As TableLayoutPanel
End Class
