<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CapturePageCapturedModels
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CapturePageCapturedModels))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.GeneralContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ImportComponentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComponentContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExpandToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExpandAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CollapseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CollapseAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UncaptureSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.UncaptureMenuitem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FilterText = New MelbeVik.FilterTextBox()
        Me.ComponentTree = New MelbeVik.TheTreeViewThatWorks()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GeneralContextMenu.SuspendLayout()
        Me.ComponentContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.FilterText, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ComponentTree, 0, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'GeneralContextMenu
        '
        Me.GeneralContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportComponentsToolStripMenuItem})
        Me.GeneralContextMenu.Name = "GeneralContextMenu"
        resources.ApplyResources(Me.GeneralContextMenu, "GeneralContextMenu")
        '
        'ImportComponentsToolStripMenuItem
        '
        Me.ImportComponentsToolStripMenuItem.Name = "ImportComponentsToolStripMenuItem"
        resources.ApplyResources(Me.ImportComponentsToolStripMenuItem, "ImportComponentsToolStripMenuItem")
        '
        'ComponentContextMenu
        '
        Me.ComponentContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExpandToolStripMenuItem, Me.ExpandAllToolStripMenuItem, Me.CollapseToolStripMenuItem, Me.CollapseAllToolStripMenuItem, Me.UncaptureSeparator, Me.UncaptureMenuitem})
        Me.ComponentContextMenu.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.ComponentContextMenu, "ComponentContextMenu")
        '
        'ExpandToolStripMenuItem
        '
        Me.ExpandToolStripMenuItem.Name = "ExpandToolStripMenuItem"
        resources.ApplyResources(Me.ExpandToolStripMenuItem, "ExpandToolStripMenuItem")
        '
        'ExpandAllToolStripMenuItem
        '
        Me.ExpandAllToolStripMenuItem.Name = "ExpandAllToolStripMenuItem"
        resources.ApplyResources(Me.ExpandAllToolStripMenuItem, "ExpandAllToolStripMenuItem")
        '
        'CollapseToolStripMenuItem
        '
        Me.CollapseToolStripMenuItem.Name = "CollapseToolStripMenuItem"
        resources.ApplyResources(Me.CollapseToolStripMenuItem, "CollapseToolStripMenuItem")
        '
        'CollapseAllToolStripMenuItem
        '
        Me.CollapseAllToolStripMenuItem.Name = "CollapseAllToolStripMenuItem"
        resources.ApplyResources(Me.CollapseAllToolStripMenuItem, "CollapseAllToolStripMenuItem")
        '
        'UncaptureSeparator
        '
        Me.UncaptureSeparator.Name = "UncaptureSeparator"
        resources.ApplyResources(Me.UncaptureSeparator, "UncaptureSeparator")
        '
        'UncaptureMenuitem
        '
        Me.UncaptureMenuitem.Name = "UncaptureMenuitem"
        resources.ApplyResources(Me.UncaptureMenuitem, "UncaptureMenuitem")
        '
        'FilterText
        '
        Me.FilterText.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.FilterText, "FilterText")
        Me.FilterText.Name = "FilterText"
        '
        'ComponentTree
        '
        Me.ComponentTree.AutoExpand = False
        resources.ApplyResources(Me.ComponentTree, "ComponentTree")
        Me.ComponentTree.Name = "ComponentTree"
        '
        'CapturePageCapturedModels
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "CapturePageCapturedModels"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GeneralContextMenu.ResumeLayout(False)
        Me.ComponentContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FilterText As MelbeVik.FilterTextBox
    Friend WithEvents ComponentTree As TheTreeViewThatWorks
    Friend WithEvents GeneralContextMenu As ContextMenuStrip
    Friend WithEvents ImportComponentsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ComponentContextMenu As ContextMenuStrip
    Friend WithEvents ExpandToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExpandAllToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CollapseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CollapseAllToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UncaptureSeparator As ToolStripSeparator
    Friend WithEvents UncaptureMenuitem As ToolStripMenuItem
End Class
