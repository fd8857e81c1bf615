<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPage))
        Me.imgFiles = New System.Windows.Forms.ImageList(Me.components)
        Me.clmRequired = New System.Windows.Forms.ColumnHeader()
        Me.lvwFormItems = New System.Windows.Forms.ListView()
        Me.clmName = New System.Windows.Forms.ColumnHeader()
        Me.clmType = New System.Windows.Forms.ColumnHeader()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnMoveDown = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnMoveUp = New System.Windows.Forms.Button()
        Me.btnTest = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnDesign = New System.Windows.Forms.Button()
        Me.btnSetDefaults = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'imgFiles
        '
        Me.imgFiles.ImageStream = CType(resources.GetObject("imgFiles.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgFiles.TransparentColor = System.Drawing.Color.Transparent
        Me.imgFiles.Images.SetKeyName(0, "TextBoxPlain16.png")
        Me.imgFiles.Images.SetKeyName(1, "NumericTextBoxPlain16.png")
        Me.imgFiles.Images.SetKeyName(2, "ComboBoxPlain16.png")
        Me.imgFiles.Images.SetKeyName(3, "SpinButtonPlain16.png")
        Me.imgFiles.Images.SetKeyName(4, "CheckBoxPlain16.png")
        '
        'clmRequired
        '
        resources.ApplyResources(Me.clmRequired, "clmRequired")
        '
        'lvwFormItems
        '
        Me.lvwFormItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clmName, Me.clmType, Me.clmRequired})
        resources.ApplyResources(Me.lvwFormItems, "lvwFormItems")
        Me.lvwFormItems.FullRowSelect = True
        Me.lvwFormItems.HideSelection = False
        Me.lvwFormItems.LargeImageList = Me.imgFiles
        Me.lvwFormItems.Name = "lvwFormItems"
        Me.TableLayoutPanel1.SetRowSpan(Me.lvwFormItems, 10)
        Me.lvwFormItems.SmallImageList = Me.imgFiles
        Me.lvwFormItems.UseCompatibleStateImageBehavior = False
        Me.lvwFormItems.View = System.Windows.Forms.View.Details
        '
        'clmName
        '
        resources.ApplyResources(Me.clmName, "clmName")
        '
        'clmType
        '
        resources.ApplyResources(Me.clmType, "clmType")
        '
        'btnAdd
        '
        resources.ApplyResources(Me.btnAdd, "btnAdd")
        Me.btnAdd.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TableLayoutPanel1.SetColumnSpan(Me.btnAdd, 2)
        Me.btnAdd.Image = Global.MelbeVik.My.Resources.Resources.FormStepAddPlain16
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnMoveDown
        '
        resources.ApplyResources(Me.btnMoveDown, "btnMoveDown")
        Me.btnMoveDown.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnMoveDown.Image = Global.MelbeVik.My.Resources.Resources.navigate_down_16p
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        resources.ApplyResources(Me.btnEdit, "btnEdit")
        Me.btnEdit.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TableLayoutPanel1.SetColumnSpan(Me.btnEdit, 2)
        Me.btnEdit.Image = Global.MelbeVik.My.Resources.Resources.FormStepEditPlain16
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnMoveUp
        '
        Me.btnMoveUp.BackColor = System.Drawing.SystemColors.ButtonFace
        resources.ApplyResources(Me.btnMoveUp, "btnMoveUp")
        Me.btnMoveUp.ForeColor = System.Drawing.Color.Transparent
        Me.btnMoveUp.Image = Global.MelbeVik.My.Resources.Resources.navigate_up_16p
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.UseVisualStyleBackColor = True
        '
        'btnTest
        '
        resources.ApplyResources(Me.btnTest, "btnTest")
        Me.btnTest.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TableLayoutPanel1.SetColumnSpan(Me.btnTest, 2)
        Me.btnTest.Image = Global.MelbeVik.My.Resources.Resources.FormStepTestPlain16
        Me.btnTest.Name = "btnTest"
        Me.btnTest.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TableLayoutPanel1.SetColumnSpan(Me.btnDelete, 2)
        Me.btnDelete.Image = Global.MelbeVik.My.Resources.Resources.FormStepDeletePlain16
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.lvwFormItems, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnAdd, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnEdit, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnDelete, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnMoveUp, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.btnMoveDown, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.btnTest, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.btnDesign, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSetDefaults, 1, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.btnClear, 1, 8)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'btnDesign
        '
        resources.ApplyResources(Me.btnDesign, "btnDesign")
        Me.btnDesign.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TableLayoutPanel1.SetColumnSpan(Me.btnDesign, 2)
        Me.btnDesign.Image = Global.MelbeVik.My.Resources.Resources.FormStepTestPlain16
        Me.btnDesign.Name = "btnDesign"
        Me.btnDesign.UseVisualStyleBackColor = True
        '
        'btnSetDefaults
        '
        resources.ApplyResources(Me.btnSetDefaults, "btnSetDefaults")
        Me.btnSetDefaults.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TableLayoutPanel1.SetColumnSpan(Me.btnSetDefaults, 2)
        Me.btnSetDefaults.Name = "btnSetDefaults"
        Me.btnSetDefaults.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        resources.ApplyResources(Me.btnClear, "btnClear")
        Me.btnClear.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TableLayoutPanel1.SetColumnSpan(Me.btnClear, 2)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'FormPage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "FormPage"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents imgFiles As System.Windows.Forms.ImageList
    Friend WithEvents clmRequired As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwFormItems As System.Windows.Forms.ListView
    Friend WithEvents clmName As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmType As System.Windows.Forms.ColumnHeader
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnSetDefaults As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnDesign As Button
End Class
