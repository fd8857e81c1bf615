<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CaptureSelectProjectPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CaptureSelectProjectPage))
        Me.tvwModelList = New MelbeVik.ModelTreeView()
        Me.ofdBrowseModel = New System.Windows.Forms.OpenFileDialog()
        Me.imgTree = New System.Windows.Forms.ImageList(Me.components)
        Me.OuterLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.btnOpen = New System.Windows.Forms.Button()
        Me.lblNew = New System.Windows.Forms.Label()
        Me.pbBrowse = New System.Windows.Forms.PictureBox()
        Me.lblBrowseDescription = New System.Windows.Forms.Label()
        Me.btnBrowseNewModel = New System.Windows.Forms.Button()
        Me.pbOpenModel = New System.Windows.Forms.PictureBox()
        Me.btnCurrentOpenModel = New System.Windows.Forms.Button()
        Me.lblUseCurrentDescription = New System.Windows.Forms.Label()
        Me.lblEdit = New System.Windows.Forms.Label()
        Me.OuterLayout.SuspendLayout()
        CType(Me.pbBrowse, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbOpenModel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tvwModelList
        '
        Me.tvwModelList.AllowDeselect = False
        Me.tvwModelList.BackColor = System.Drawing.Color.Transparent
        Me.tvwModelList.Checked = False
        Me.tvwModelList.CheckedParentChecksChildren = False
        Me.OuterLayout.SetColumnSpan(Me.tvwModelList, 3)
        resources.ApplyResources(Me.tvwModelList, "tvwModelList")
        Me.tvwModelList.IncludeAllDetail = False
        Me.tvwModelList.MissingRulesOnly = False
        Me.tvwModelList.Name = "tvwModelList"
        Me.tvwModelList.PathSeperator = Global.Microsoft.VisualBasic.ChrW(92)
        Me.tvwModelList.PopulateOnDemand = False
        Me.tvwModelList.RuleSelection = Global.MelbeVik.OutputRuleType.RuleType.All
        Me.tvwModelList.ShowExistingFiles = True
        Me.tvwModelList.ShowMissingFiles = True
        Me.tvwModelList.ShowPlusMinus = True
        Me.tvwModelList.ShowProjects = True
        Me.tvwModelList.ShowRootLines = True
        Me.tvwModelList.TopLevelOnly = False
        Me.tvwModelList.ViewStyle = MelbeVik.ModelTreeView.ViewStyles.Tree
        '
        'ofdBrowseModel
        '
        resources.ApplyResources(Me.ofdBrowseModel, "ofdBrowseModel")
        '
        'imgTree
        '
        Me.imgTree.ImageStream = CType(resources.GetObject("imgTree.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgTree.TransparentColor = System.Drawing.Color.Transparent
        Me.imgTree.Images.SetKeyName(0, "")
        Me.imgTree.Images.SetKeyName(1, "")
        Me.imgTree.Images.SetKeyName(2, "")
        Me.imgTree.Images.SetKeyName(3, "")
        Me.imgTree.Images.SetKeyName(4, "")
        Me.imgTree.Images.SetKeyName(5, "")
        Me.imgTree.Images.SetKeyName(6, "")
        Me.imgTree.Images.SetKeyName(7, "")
        '
        'OuterLayout
        '
        resources.ApplyResources(Me.OuterLayout, "OuterLayout")
        Me.OuterLayout.Controls.Add(Me.tvwModelList, 0, 9)
        Me.OuterLayout.Controls.Add(Me.btnOpen, 1, 10)
        Me.OuterLayout.Controls.Add(Me.lblNew, 0, 0)
        Me.OuterLayout.Controls.Add(Me.pbBrowse, 0, 1)
        Me.OuterLayout.Controls.Add(Me.lblBrowseDescription, 1, 2)
        Me.OuterLayout.Controls.Add(Me.btnBrowseNewModel, 1, 1)
        Me.OuterLayout.Controls.Add(Me.pbOpenModel, 0, 4)
        Me.OuterLayout.Controls.Add(Me.btnCurrentOpenModel, 1, 4)
        Me.OuterLayout.Controls.Add(Me.lblUseCurrentDescription, 1, 5)
        Me.OuterLayout.Controls.Add(Me.lblEdit, 0, 7)
        Me.OuterLayout.Name = "OuterLayout"
        '
        'btnOpen
        '
        resources.ApplyResources(Me.btnOpen, "btnOpen")
        Me.OuterLayout.SetColumnSpan(Me.btnOpen, 2)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'lblNew
        '
        resources.ApplyResources(Me.lblNew, "lblNew")
        Me.OuterLayout.SetColumnSpan(Me.lblNew, 2)
        Me.lblNew.Name = "lblNew"
        '
        'pbBrowse
        '
        resources.ApplyResources(Me.pbBrowse, "pbBrowse")
        Me.pbBrowse.Image = My.Resources.Resources.WelcomeStepOpenModelPlain32
        Me.pbBrowse.Name = "pbBrowse"
        Me.pbBrowse.TabStop = False
        '
        'lblBrowseDescription
        '
        resources.ApplyResources(Me.lblBrowseDescription, "lblBrowseDescription")
        Me.OuterLayout.SetColumnSpan(Me.lblBrowseDescription, 2)
        Me.lblBrowseDescription.Name = "lblBrowseDescription"
        '
        'btnBrowseNewModel
        '
        resources.ApplyResources(Me.btnBrowseNewModel, "btnBrowseNewModel")
        Me.btnBrowseNewModel.Image = My.Resources.Resources.arrow_right_blue
        Me.btnBrowseNewModel.Name = "btnBrowseNewModel"
        Me.btnBrowseNewModel.UseVisualStyleBackColor = True
        '
        'pbOpenModel
        '
        resources.ApplyResources(Me.pbOpenModel, "pbOpenModel")
        Me.pbOpenModel.Image = My.Resources.Resources.WelcomeStepAddEditModelsPlain32
        Me.pbOpenModel.Name = "pbOpenModel"
        Me.pbOpenModel.TabStop = False
        '
        'btnCurrentOpenModel
        '
        resources.ApplyResources(Me.btnCurrentOpenModel, "btnCurrentOpenModel")
        Me.btnCurrentOpenModel.Image = My.Resources.Resources.arrow_right_blue
        Me.btnCurrentOpenModel.Name = "btnCurrentOpenModel"
        Me.btnCurrentOpenModel.UseVisualStyleBackColor = True
        '
        'lblUseCurrentDescription
        '
        resources.ApplyResources(Me.lblUseCurrentDescription, "lblUseCurrentDescription")
        Me.OuterLayout.SetColumnSpan(Me.lblUseCurrentDescription, 2)
        Me.lblUseCurrentDescription.Name = "lblUseCurrentDescription"
        '
        'lblEdit
        '
        resources.ApplyResources(Me.lblEdit, "lblEdit")
        Me.lblEdit.Name = "lblEdit"
        '
        'CaptureSelectProjectPage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.OuterLayout)
        Me.Name = "CaptureSelectProjectPage"
        Me.OuterLayout.ResumeLayout(False)
        Me.OuterLayout.PerformLayout()
        CType(Me.pbBrowse, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbOpenModel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ofdBrowseModel As System.Windows.Forms.OpenFileDialog
    Friend WithEvents imgTree As System.Windows.Forms.ImageList
    Friend WithEvents tvwModelList As MelbeVik.ModelTreeView
    Friend WithEvents OuterLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents lblNew As System.Windows.Forms.Label
    Friend WithEvents pbBrowse As System.Windows.Forms.PictureBox
    Friend WithEvents lblBrowseDescription As System.Windows.Forms.Label
    Friend WithEvents btnBrowseNewModel As System.Windows.Forms.Button
    Friend WithEvents pbOpenModel As System.Windows.Forms.PictureBox
    Friend WithEvents btnCurrentOpenModel As System.Windows.Forms.Button
    Friend WithEvents lblUseCurrentDescription As System.Windows.Forms.Label
    Friend WithEvents lblEdit As System.Windows.Forms.Label

End Class
