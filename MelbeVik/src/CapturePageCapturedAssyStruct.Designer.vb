<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CapturePageCapturedAssyStruct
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CapturePageCapturedAssyStruct))
        Me.UncaptureChildrenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CaptureSep = New System.Windows.Forms.ToolStripSeparator()
        Me.ExpandToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExpandAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CollapseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CaptureChildrenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComponentContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CollapseAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.NoCompsLink = New System.Windows.Forms.LinkLabel()
        Me.MissingCompsLink = New System.Windows.Forms.LinkLabel()
        Me.CapturedOnlyCheck = New System.Windows.Forms.CheckBox()
        Me.FilterText = New MelbeVik.FilterTextBox()
        Me.ComponentTree = New MelbeVik.TheTreeViewThatWorks()
        Me.ComponentContextMenu.SuspendLayout()
        Me.LayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'UncaptureChildrenToolStripMenuItem
        '
        Me.UncaptureChildrenToolStripMenuItem.Name = "UncaptureChildrenToolStripMenuItem"
        resources.ApplyResources(Me.UncaptureChildrenToolStripMenuItem, "UncaptureChildrenToolStripMenuItem")
        '
        'CaptureSep
        '
        Me.CaptureSep.Name = "CaptureSep"
        resources.ApplyResources(Me.CaptureSep, "CaptureSep")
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
        'CaptureChildrenToolStripMenuItem
        '
        Me.CaptureChildrenToolStripMenuItem.Name = "CaptureChildrenToolStripMenuItem"
        resources.ApplyResources(Me.CaptureChildrenToolStripMenuItem, "CaptureChildrenToolStripMenuItem")
        '
        'ComponentContextMenu
        '
        Me.ComponentContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CaptureChildrenToolStripMenuItem, Me.UncaptureChildrenToolStripMenuItem, Me.CaptureSep, Me.ExpandToolStripMenuItem, Me.ExpandAllToolStripMenuItem, Me.CollapseToolStripMenuItem, Me.CollapseAllToolStripMenuItem})
        Me.ComponentContextMenu.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.ComponentContextMenu, "ComponentContextMenu")
        '
        'CollapseAllToolStripMenuItem
        '
        Me.CollapseAllToolStripMenuItem.Name = "CollapseAllToolStripMenuItem"
        resources.ApplyResources(Me.CollapseAllToolStripMenuItem, "CollapseAllToolStripMenuItem")
        '
        'LayoutPanel
        '
        resources.ApplyResources(Me.LayoutPanel, "LayoutPanel")
        Me.LayoutPanel.Controls.Add(Me.NoCompsLink, 0, 0)
        Me.LayoutPanel.Controls.Add(Me.MissingCompsLink, 0, 1)
        Me.LayoutPanel.Controls.Add(Me.CapturedOnlyCheck, 0, 4)
        Me.LayoutPanel.Controls.Add(Me.FilterText, 0, 2)
        Me.LayoutPanel.Controls.Add(Me.ComponentTree, 0, 3)
        Me.LayoutPanel.Name = "LayoutPanel"
        '
        'NoCompsLink
        '
        resources.ApplyResources(Me.NoCompsLink, "NoCompsLink")
        Me.NoCompsLink.BackColor = System.Drawing.SystemColors.Info
        Me.NoCompsLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NoCompsLink.Name = "NoCompsLink"
        Me.NoCompsLink.TabStop = True
        '
        'MissingCompsLink
        '
        resources.ApplyResources(Me.MissingCompsLink, "MissingCompsLink")
        Me.MissingCompsLink.BackColor = System.Drawing.SystemColors.Info
        Me.MissingCompsLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MissingCompsLink.Name = "MissingCompsLink"
        Me.MissingCompsLink.TabStop = True
        '
        'CapturedOnlyCheck
        '
        resources.ApplyResources(Me.CapturedOnlyCheck, "CapturedOnlyCheck")
        Me.CapturedOnlyCheck.Name = "CapturedOnlyCheck"
        Me.CapturedOnlyCheck.UseVisualStyleBackColor = True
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
        Me.ComponentTree.CheckBoxes = True
        resources.ApplyResources(Me.ComponentTree, "ComponentTree")
        Me.ComponentTree.Name = "ComponentTree"
        '
        'CapturePageCapturedAssyStruct
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LayoutPanel)
        Me.Name = "CapturePageCapturedAssyStruct"
        Me.ComponentContextMenu.ResumeLayout(False)
        Me.LayoutPanel.ResumeLayout(False)
        Me.LayoutPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UncaptureChildrenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CaptureSep As ToolStripSeparator
    Friend WithEvents ExpandToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExpandAllToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CollapseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CaptureChildrenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ComponentContextMenu As ContextMenuStrip
    Friend WithEvents CollapseAllToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents NoCompsLink As System.Windows.Forms.LinkLabel
    Friend WithEvents MissingCompsLink As System.Windows.Forms.LinkLabel
    Friend WithEvents CapturedOnlyCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FilterText As FilterTextBox
    Friend WithEvents ComponentTree As TheTreeViewThatWorks
End Class
