<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CapturePageCustomProps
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CapturePageCustomProps))
        Me.Instant3DLink = New System.Windows.Forms.LinkLabel()
        Me.AddText = New System.Windows.Forms.TextBox()
        Me.NoCustomPropertiesLink = New System.Windows.Forms.LinkLabel()
        Me.CapturedOnlyCheck = New System.Windows.Forms.CheckBox()
        Me.PropertiesList = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.AddButton = New System.Windows.Forms.Button()
        Me.AddLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.CustomPropertyImages = New System.Windows.Forms.ImageList(Me.components)
        Me.MissingCustomPropsLink = New System.Windows.Forms.LinkLabel()
        Me.LayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.FilterText = New MelbeVik.FilterTextBox()
        Me.AddLayoutPanel.SuspendLayout()
        Me.LayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Instant3DLink
        '
        resources.ApplyResources(Me.Instant3DLink, "Instant3DLink")
        Me.Instant3DLink.BackColor = System.Drawing.SystemColors.Info
        Me.Instant3DLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Instant3DLink.Name = "Instant3DLink"
        Me.Instant3DLink.TabStop = True
        '
        'AddText
        '
        resources.ApplyResources(Me.AddText, "AddText")
        Me.AddText.Name = "AddText"
        '
        'NoCustomPropertiesLink
        '
        resources.ApplyResources(Me.NoCustomPropertiesLink, "NoCustomPropertiesLink")
        Me.NoCustomPropertiesLink.BackColor = System.Drawing.SystemColors.Info
        Me.NoCustomPropertiesLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NoCustomPropertiesLink.Name = "NoCustomPropertiesLink"
        Me.NoCustomPropertiesLink.TabStop = True
        '
        'CapturedOnlyCheck
        '
        resources.ApplyResources(Me.CapturedOnlyCheck, "CapturedOnlyCheck")
        Me.CapturedOnlyCheck.Name = "CapturedOnlyCheck"
        Me.CapturedOnlyCheck.UseVisualStyleBackColor = True
        '
        'PropertiesList
        '
        resources.ApplyResources(Me.PropertiesList, "PropertiesList")
        Me.PropertiesList.CheckBoxes = True
        Me.PropertiesList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.PropertiesList.Name = "PropertiesList"
        Me.PropertiesList.UseCompatibleStateImageBehavior = False
        Me.PropertiesList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'AddButton
        '
        resources.ApplyResources(Me.AddButton, "AddButton")
        Me.AddButton.Name = "AddButton"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'AddLayoutPanel
        '
        resources.ApplyResources(Me.AddLayoutPanel, "AddLayoutPanel")
        Me.AddLayoutPanel.Controls.Add(Me.AddText, 0, 0)
        Me.AddLayoutPanel.Controls.Add(Me.AddButton, 1, 0)
        Me.AddLayoutPanel.Name = "AddLayoutPanel"
        '
        'CustomPropertyImages
        '
        Me.CustomPropertyImages.ImageStream = CType(resources.GetObject("CustomPropertyImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.CustomPropertyImages.TransparentColor = System.Drawing.Color.Transparent
        Me.CustomPropertyImages.Images.SetKeyName(0, "Uncaptured")
        Me.CustomPropertyImages.Images.SetKeyName(1, "Captured")
        '
        'MissingCustomPropsLink
        '
        resources.ApplyResources(Me.MissingCustomPropsLink, "MissingCustomPropsLink")
        Me.MissingCustomPropsLink.BackColor = System.Drawing.SystemColors.Info
        Me.MissingCustomPropsLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MissingCustomPropsLink.Name = "MissingCustomPropsLink"
        Me.MissingCustomPropsLink.TabStop = True
        '
        'LayoutPanel
        '
        resources.ApplyResources(Me.LayoutPanel, "LayoutPanel")
        Me.LayoutPanel.Controls.Add(Me.NoCustomPropertiesLink, 0, 0)
        Me.LayoutPanel.Controls.Add(Me.CapturedOnlyCheck, 0, 5)
        Me.LayoutPanel.Controls.Add(Me.PropertiesList, 0, 3)
        Me.LayoutPanel.Controls.Add(Me.AddLayoutPanel, 0, 4)
        Me.LayoutPanel.Controls.Add(Me.MissingCustomPropsLink, 0, 1)
        Me.LayoutPanel.Controls.Add(Me.FilterText, 0, 2)
        Me.LayoutPanel.Name = "LayoutPanel"
        '
        'FilterText
        '
        Me.FilterText.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.FilterText, "FilterText")
        Me.FilterText.Name = "FilterText"
        '
        'CapturePageCustomProps
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LayoutPanel)
        Me.Name = "CapturePageCustomProps"
        Me.AddLayoutPanel.ResumeLayout(False)
        Me.AddLayoutPanel.PerformLayout()
        Me.LayoutPanel.ResumeLayout(False)
        Me.LayoutPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Instant3DLink As System.Windows.Forms.LinkLabel
    Friend WithEvents AddText As System.Windows.Forms.TextBox
    Friend WithEvents NoCustomPropertiesLink As System.Windows.Forms.LinkLabel
    Friend WithEvents CapturedOnlyCheck As System.Windows.Forms.CheckBox
    Private WithEvents PropertiesList As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents AddLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CustomPropertyImages As System.Windows.Forms.ImageList
    Friend WithEvents MissingCustomPropsLink As System.Windows.Forms.LinkLabel
    Friend WithEvents LayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FilterText As MelbeVik.FilterTextBox
End Class
