<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CapturePageDimsAndFeats
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CapturePageDimsAndFeats))
        Me.SplitPanel = New System.Windows.Forms.SplitContainer()
        Me.TopLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.TypeImage = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.FeaturesAndDimensionsTree = New System.Windows.Forms.TreeView()
        Me.AddUpdateButton = New System.Windows.Forms.Button()
        Me.AddressText = New System.Windows.Forms.TextBox()
        Me.NameText = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.MissingDimsOrFeatsLink = New System.Windows.Forms.LinkLabel()
        Me.NoDimsOrFeatsLink = New System.Windows.Forms.LinkLabel()
        Me.Instant3DLink = New System.Windows.Forms.LinkLabel()
        Me.ValidationProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.RemoveFeatureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FeatureContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveDimensionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DimensionContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.SplitPanel.Panel1.SuspendLayout()
        Me.SplitPanel.SuspendLayout()
        Me.TopLayoutPanel.SuspendLayout()
        CType(Me.TypeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.ValidationProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FeatureContextMenu.SuspendLayout()
        Me.DimensionContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitPanel
        '
        resources.ApplyResources(Me.SplitPanel, "SplitPanel")
        Me.SplitPanel.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitPanel.Name = "SplitPanel"
        '
        'SplitPanel.Panel1
        '
        Me.SplitPanel.Panel1.Controls.Add(Me.TopLayoutPanel)
        '
        'SplitPanel.Panel2
        '
        resources.ApplyResources(Me.SplitPanel.Panel2, "SplitPanel.Panel2")
        Me.SplitPanel.Panel2Collapsed = True
        '
        'TopLayoutPanel
        '
        resources.ApplyResources(Me.TopLayoutPanel, "TopLayoutPanel")
        Me.TopLayoutPanel.Controls.Add(Me.TypeImage, 0, 1)
        Me.TopLayoutPanel.Controls.Add(Me.Label2, 1, 2)
        Me.TopLayoutPanel.Controls.Add(Me.Label1, 1, 1)
        Me.TopLayoutPanel.Controls.Add(Me.CancelButton, 4, 3)
        Me.TopLayoutPanel.Controls.Add(Me.FeaturesAndDimensionsTree, 0, 0)
        Me.TopLayoutPanel.Controls.Add(Me.AddUpdateButton, 3, 3)
        Me.TopLayoutPanel.Controls.Add(Me.AddressText, 3, 1)
        Me.TopLayoutPanel.Controls.Add(Me.NameText, 3, 2)
        Me.TopLayoutPanel.Controls.Add(Me.RemoveButton, 5, 3)
        Me.TopLayoutPanel.Name = "TopLayoutPanel"
        '
        'TypeImage
        '
        resources.ApplyResources(Me.TypeImage, "TypeImage")
        Me.TypeImage.Name = "TypeImage"
        Me.TopLayoutPanel.SetRowSpan(Me.TypeImage, 2)
        Me.TypeImage.TabStop = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'CancelButton
        '
        resources.ApplyResources(Me.CancelButton, "CancelButton")
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'FeaturesAndDimensionsTree
        '
        Me.TopLayoutPanel.SetColumnSpan(Me.FeaturesAndDimensionsTree, 6)
        resources.ApplyResources(Me.FeaturesAndDimensionsTree, "FeaturesAndDimensionsTree")
        Me.FeaturesAndDimensionsTree.HideSelection = False
        Me.FeaturesAndDimensionsTree.Name = "FeaturesAndDimensionsTree"
        '
        'AddUpdateButton
        '
        resources.ApplyResources(Me.AddUpdateButton, "AddUpdateButton")
        Me.AddUpdateButton.Name = "AddUpdateButton"
        Me.AddUpdateButton.UseVisualStyleBackColor = True
        '
        'AddressText
        '
        resources.ApplyResources(Me.AddressText, "AddressText")
        Me.TopLayoutPanel.SetColumnSpan(Me.AddressText, 3)
        Me.AddressText.Name = "AddressText"
        Me.AddressText.ReadOnly = True
        '
        'NameText
        '
        resources.ApplyResources(Me.NameText, "NameText")
        Me.TopLayoutPanel.SetColumnSpan(Me.NameText, 3)
        Me.ValidationProvider.SetIconPadding(Me.NameText, CType(resources.GetObject("NameText.IconPadding"), Integer))
        Me.NameText.Name = "NameText"
        Me.NameText.ReadOnly = True
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.MissingDimsOrFeatsLink, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.NoDimsOrFeatsLink, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.SplitPanel, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Instant3DLink, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'MissingDimsOrFeatsLink
        '
        resources.ApplyResources(Me.MissingDimsOrFeatsLink, "MissingDimsOrFeatsLink")
        Me.MissingDimsOrFeatsLink.BackColor = System.Drawing.SystemColors.Info
        Me.MissingDimsOrFeatsLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MissingDimsOrFeatsLink.Name = "MissingDimsOrFeatsLink"
        Me.MissingDimsOrFeatsLink.TabStop = True
        '
        'NoDimsOrFeatsLink
        '
        resources.ApplyResources(Me.NoDimsOrFeatsLink, "NoDimsOrFeatsLink")
        Me.NoDimsOrFeatsLink.BackColor = System.Drawing.SystemColors.Info
        Me.NoDimsOrFeatsLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NoDimsOrFeatsLink.Name = "NoDimsOrFeatsLink"
        Me.NoDimsOrFeatsLink.TabStop = True
        '
        'Instant3DLink
        '
        resources.ApplyResources(Me.Instant3DLink, "Instant3DLink")
        Me.Instant3DLink.BackColor = System.Drawing.SystemColors.Info
        Me.Instant3DLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Instant3DLink.Name = "Instant3DLink"
        Me.Instant3DLink.TabStop = True
        '
        'ValidationProvider
        '
        Me.ValidationProvider.ContainerControl = Me
        resources.ApplyResources(Me.ValidationProvider, "ValidationProvider")
        '
        'RemoveFeatureToolStripMenuItem
        '
        Me.RemoveFeatureToolStripMenuItem.Name = "RemoveFeatureToolStripMenuItem"
        resources.ApplyResources(Me.RemoveFeatureToolStripMenuItem, "RemoveFeatureToolStripMenuItem")
        '
        'FeatureContextMenu
        '
        Me.FeatureContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveFeatureToolStripMenuItem})
        Me.FeatureContextMenu.Name = "FeatureContextMenu"
        resources.ApplyResources(Me.FeatureContextMenu, "FeatureContextMenu")
        '
        'RemoveDimensionToolStripMenuItem
        '
        Me.RemoveDimensionToolStripMenuItem.Name = "RemoveDimensionToolStripMenuItem"
        resources.ApplyResources(Me.RemoveDimensionToolStripMenuItem, "RemoveDimensionToolStripMenuItem")
        '
        'DimensionContextMenu
        '
        Me.DimensionContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveDimensionToolStripMenuItem})
        Me.DimensionContextMenu.Name = "DimensionContextMenu"
        resources.ApplyResources(Me.DimensionContextMenu, "DimensionContextMenu")
        '
        'RemoveButton
        '
        resources.ApplyResources(Me.RemoveButton, "RemoveButton")
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'CapturePageDimsAndFeats
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "CapturePageDimsAndFeats"
        Me.SplitPanel.Panel1.ResumeLayout(False)
        Me.SplitPanel.ResumeLayout(False)
        Me.TopLayoutPanel.ResumeLayout(False)
        Me.TopLayoutPanel.PerformLayout()
        CType(Me.TypeImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.ValidationProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FeatureContextMenu.ResumeLayout(False)
        Me.DimensionContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TypeImage As System.Windows.Forms.PictureBox
    Friend WithEvents TopLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents FeaturesAndDimensionsTree As System.Windows.Forms.TreeView
    Friend WithEvents AddUpdateButton As System.Windows.Forms.Button
    Friend WithEvents AddressText As System.Windows.Forms.TextBox
    Friend WithEvents NameText As System.Windows.Forms.TextBox
    Friend WithEvents ValidationProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents MissingDimsOrFeatsLink As LinkLabel
    Friend WithEvents NoDimsOrFeatsLink As LinkLabel
    Friend WithEvents SplitPanel As SplitContainer
    Friend WithEvents Instant3DLink As LinkLabel
    Friend WithEvents RemoveFeatureToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FeatureContextMenu As ContextMenuStrip
    Friend WithEvents RemoveDimensionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DimensionContextMenu As ContextMenuStrip
    Friend WithEvents RemoveButton As Button
End Class
