<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CapturePage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CapturePage))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance("SolidWorks", 23684509)
        Dim UltraExplorerBarGroup1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraExplorerBarGroup2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraExplorerBarGroup3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraExplorerBarGroup4 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraExplorerBarGroup5 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.UltraExplorerBarContainerControl1 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl()
        Me.CapturedModelsPane = New MelbeVik.CapturePageCapturedModels()
        Me.UltraExplorerBarContainerControl8 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl()
        Me.CapturedAssyStructPane = New MelbeVik.CapturePageCapturedAssyStruct()
        Me.DimsAndFeatsUltraExplorerBarContainerControl = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl()
        Me.DimsAndFeatsPane = New MelbeVik.CapturePageDimsAndFeats()
        Me.UltraExplorerBarContainerControl3 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl()
        Me.CustomPropsPane = New MelbeVik.CapturePageCustomProps()
        Me.UltraExplorerBarContainerControl4 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl()
        Me.DrawAndConfigPane = New MelbeVik.CapturePageDrawAndConfig()
        Me.SectionContainer = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar()
        Me.CommonImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenGroupLink = New System.Windows.Forms.LinkLabel()
        Me.CaptureModelLink = New System.Windows.Forms.LinkLabel()
        Me.OpenModelLink = New System.Windows.Forms.LinkLabel()
        Me.SaveModelLink = New System.Windows.Forms.LinkLabel()
        Me.LayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.UltraExplorerBarContainerControl1.SuspendLayout()
        Me.UltraExplorerBarContainerControl8.SuspendLayout()
        Me.DimsAndFeatsUltraExplorerBarContainerControl.SuspendLayout()
        Me.UltraExplorerBarContainerControl3.SuspendLayout()
        Me.UltraExplorerBarContainerControl4.SuspendLayout()
        CType(Me.SectionContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SectionContainer.SuspendLayout()
        Me.LayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraExplorerBarContainerControl1
        '
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.CapturedModelsPane)
        resources.ApplyResources(Me.UltraExplorerBarContainerControl1, "UltraExplorerBarContainerControl1")
        Me.UltraExplorerBarContainerControl1.Name = "UltraExplorerBarContainerControl1"
        '
        'CapturedModelsPane
        '
        resources.ApplyResources(Me.CapturedModelsPane, "CapturedModelsPane")
        Me.CapturedModelsPane.Name = "CapturedModelsPane"
        '
        'UltraExplorerBarContainerControl8
        '
        Me.UltraExplorerBarContainerControl8.Controls.Add(Me.CapturedAssyStructPane)
        resources.ApplyResources(Me.UltraExplorerBarContainerControl8, "UltraExplorerBarContainerControl8")
        Me.UltraExplorerBarContainerControl8.Name = "UltraExplorerBarContainerControl8"
        '
        'CapturedAssyStructPane
        '
        resources.ApplyResources(Me.CapturedAssyStructPane, "CapturedAssyStructPane")
        Me.CapturedAssyStructPane.Name = "CapturedAssyStructPane"
        '
        'DimsAndFeatsUltraExplorerBarContainerControl
        '
        Me.DimsAndFeatsUltraExplorerBarContainerControl.Controls.Add(Me.DimsAndFeatsPane)
        resources.ApplyResources(Me.DimsAndFeatsUltraExplorerBarContainerControl, "DimsAndFeatsUltraExplorerBarContainerControl")
        Me.DimsAndFeatsUltraExplorerBarContainerControl.Name = "DimsAndFeatsUltraExplorerBarContainerControl"
        '
        'DimsAndFeatsPane
        '
        resources.ApplyResources(Me.DimsAndFeatsPane, "DimsAndFeatsPane")
        Me.DimsAndFeatsPane.Name = "DimsAndFeatsPane"
        '
        'UltraExplorerBarContainerControl3
        '
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.CustomPropsPane)
        resources.ApplyResources(Me.UltraExplorerBarContainerControl3, "UltraExplorerBarContainerControl3")
        Me.UltraExplorerBarContainerControl3.Name = "UltraExplorerBarContainerControl3"
        '
        'CustomPropsPane
        '
        resources.ApplyResources(Me.CustomPropsPane, "CustomPropsPane")
        Me.CustomPropsPane.Name = "CustomPropsPane"
        '
        'UltraExplorerBarContainerControl4
        '
        Me.UltraExplorerBarContainerControl4.Controls.Add(Me.DrawAndConfigPane)
        resources.ApplyResources(Me.UltraExplorerBarContainerControl4, "UltraExplorerBarContainerControl4")
        Me.UltraExplorerBarContainerControl4.Name = "UltraExplorerBarContainerControl4"
        '
        'DrawAndConfigPane
        '
        resources.ApplyResources(Me.DrawAndConfigPane, "DrawAndConfigPane")
        Me.DrawAndConfigPane.DrawingFileName = Nothing
        Me.DrawAndConfigPane.Name = "DrawAndConfigPane"
        '
        'SectionContainer
        '
        Me.SectionContainer.Appearance = New Infragistics.Win.LinkedAppearance(23684509)
        Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(222, Byte), Integer))
        Appearance1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(185, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(203, Byte), Integer))
        Appearance1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(156, Byte), Integer), CType(CType(162, Byte), Integer), CType(CType(185, Byte), Integer))
        Appearance1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(65, Byte), Integer), CType(CType(69, Byte), Integer), CType(CType(96, Byte), Integer))
        Me.SectionContainer.Appearances.Add(Appearance1)
        Me.SectionContainer.Controls.Add(Me.UltraExplorerBarContainerControl1)
        Me.SectionContainer.Controls.Add(Me.DimsAndFeatsUltraExplorerBarContainerControl)
        Me.SectionContainer.Controls.Add(Me.UltraExplorerBarContainerControl3)
        Me.SectionContainer.Controls.Add(Me.UltraExplorerBarContainerControl4)
        Me.SectionContainer.Controls.Add(Me.UltraExplorerBarContainerControl8)
        resources.ApplyResources(Me.SectionContainer, "SectionContainer")
        UltraExplorerBarGroup1.Container = Me.UltraExplorerBarContainerControl1
        UltraExplorerBarGroup1.Expanded = False
        UltraExplorerBarGroup1.Key = "CapturedModels"
        Appearance2.Image = "cubes_blue.png"
        UltraExplorerBarGroup1.Settings.AppearancesSmall.HeaderAppearance = Appearance2
        resources.ApplyResources(UltraExplorerBarGroup1, "UltraExplorerBarGroup1")
        UltraExplorerBarGroup2.Container = Me.UltraExplorerBarContainerControl8
        UltraExplorerBarGroup2.Key = "CurrentModel"
        Appearance3.Image = "cube_blue_edit.png"
        UltraExplorerBarGroup2.Settings.AppearancesSmall.HeaderAppearance = Appearance3
        resources.ApplyResources(UltraExplorerBarGroup2, "UltraExplorerBarGroup2")
        UltraExplorerBarGroup3.Container = Me.DimsAndFeatsUltraExplorerBarContainerControl
        UltraExplorerBarGroup3.Key = "DimensionsAndFeatures"
        Appearance4.Image = "Dimension"
        UltraExplorerBarGroup3.Settings.AppearancesSmall.HeaderAppearance = Appearance4
        resources.ApplyResources(UltraExplorerBarGroup3, "UltraExplorerBarGroup3")
        UltraExplorerBarGroup4.Container = Me.UltraExplorerBarContainerControl3
        UltraExplorerBarGroup4.Key = "CustomProperties"
        Appearance5.Image = "CustomProperties"
        UltraExplorerBarGroup4.Settings.AppearancesSmall.HeaderAppearance = Appearance5
        resources.ApplyResources(UltraExplorerBarGroup4, "UltraExplorerBarGroup4")
        UltraExplorerBarGroup5.Container = Me.UltraExplorerBarContainerControl4
        UltraExplorerBarGroup5.Key = "DrawingAndConfiguration"
        Appearance6.Image = "Drawings"
        UltraExplorerBarGroup5.Settings.AppearancesSmall.HeaderAppearance = Appearance6
        resources.ApplyResources(UltraExplorerBarGroup5, "UltraExplorerBarGroup5")
        Me.SectionContainer.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup1, UltraExplorerBarGroup2, UltraExplorerBarGroup3, UltraExplorerBarGroup4, UltraExplorerBarGroup5})
        Me.SectionContainer.GroupSettings.NavigationAllowHide = Infragistics.Win.DefaultableBoolean.[False]
        Me.SectionContainer.GroupSettings.Style = CType(6, Infragistics.Win.UltraWinExplorerBar.GroupStyle)
        Me.SectionContainer.ImageListSmall = Me.CommonImageList
        Me.SectionContainer.Name = "SectionContainer"
        Me.SectionContainer.NavigationAllowGroupReorder = False
        Me.SectionContainer.NavigationOverflowButtonAreaAppearance = New Infragistics.Win.LinkedAppearance(23684509)
        Me.SectionContainer.NavigationSplitterAppearance = New Infragistics.Win.LinkedAppearance(23684509)
        Me.SectionContainer.ShowDefaultContextMenu = False
        Me.SectionContainer.Style = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarStyle.OutlookNavigationPane
        Me.SectionContainer.UseLargeGroupHeaderImages = Infragistics.Win.DefaultableBoolean.[False]
        Me.SectionContainer.ViewStyle = CType(6, Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarViewStyle)
        '
        'CommonImageList
        '
        Me.CommonImageList.ImageStream = CType(resources.GetObject("CommonImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.CommonImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.CommonImageList.Images.SetKeyName(0, "Unknown")
        Me.CommonImageList.Images.SetKeyName(1, "Assembly")
        Me.CommonImageList.Images.SetKeyName(2, "Part")
        Me.CommonImageList.Images.SetKeyName(3, "Drawing")
        Me.CommonImageList.Images.SetKeyName(4, "AssemblyGrey")
        Me.CommonImageList.Images.SetKeyName(5, "PartGrey")
        Me.CommonImageList.Images.SetKeyName(6, "DrawingGrey")
        Me.CommonImageList.Images.SetKeyName(7, "AssemblyObs")
        Me.CommonImageList.Images.SetKeyName(8, "PartObs")
        Me.CommonImageList.Images.SetKeyName(9, "DrawingObs")
        Me.CommonImageList.Images.SetKeyName(10, "SolidWorks")
        Me.CommonImageList.Images.SetKeyName(11, "Dimension")
        Me.CommonImageList.Images.SetKeyName(12, "cube_blue.png")
        Me.CommonImageList.Images.SetKeyName(13, "cube_blue_add.png")
        Me.CommonImageList.Images.SetKeyName(14, "cube_blue_delete.png")
        Me.CommonImageList.Images.SetKeyName(15, "cube_blue_edit.png")
        Me.CommonImageList.Images.SetKeyName(16, "cube_blue_new.png")
        Me.CommonImageList.Images.SetKeyName(17, "cube_green.png")
        Me.CommonImageList.Images.SetKeyName(18, "cube_green_add.png")
        Me.CommonImageList.Images.SetKeyName(19, "cube_green_delete.png")
        Me.CommonImageList.Images.SetKeyName(20, "cube_green_edit.png")
        Me.CommonImageList.Images.SetKeyName(21, "cube_green_new.png")
        Me.CommonImageList.Images.SetKeyName(22, "cube_yellow.png")
        Me.CommonImageList.Images.SetKeyName(23, "cube_yellow_add.png")
        Me.CommonImageList.Images.SetKeyName(24, "cube_yellow_delete.png")
        Me.CommonImageList.Images.SetKeyName(25, "cube_yellow_edit.png")
        Me.CommonImageList.Images.SetKeyName(26, "cube_yellow_new.png")
        Me.CommonImageList.Images.SetKeyName(27, "Alternatives")
        Me.CommonImageList.Images.SetKeyName(28, "cubes_blue.png")
        Me.CommonImageList.Images.SetKeyName(29, "cubes_blue_add.png")
        Me.CommonImageList.Images.SetKeyName(30, "cubes_blue_delete.png")
        Me.CommonImageList.Images.SetKeyName(31, "cubes_blue_edit.png")
        Me.CommonImageList.Images.SetKeyName(32, "Instances")
        Me.CommonImageList.Images.SetKeyName(33, "cubes_yellow.png")
        Me.CommonImageList.Images.SetKeyName(34, "Drawings")
        Me.CommonImageList.Images.SetKeyName(35, "CustomProperties")
        Me.CommonImageList.Images.SetKeyName(36, "FileFormats")
        Me.CommonImageList.Images.SetKeyName(37, "Folder")
        Me.CommonImageList.Images.SetKeyName(38, "FolderBlue")
        Me.CommonImageList.Images.SetKeyName(39, "FolderGreen")
        Me.CommonImageList.Images.SetKeyName(40, "Layers")
        Me.CommonImageList.Images.SetKeyName(41, "LayersGrey")
        '
        'OpenGroupLink
        '
        resources.ApplyResources(Me.OpenGroupLink, "OpenGroupLink")
        Me.OpenGroupLink.BackColor = System.Drawing.SystemColors.Info
        Me.OpenGroupLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.OpenGroupLink.Name = "OpenGroupLink"
        Me.OpenGroupLink.TabStop = True
        '
        'CaptureModelLink
        '
        resources.ApplyResources(Me.CaptureModelLink, "CaptureModelLink")
        Me.CaptureModelLink.BackColor = System.Drawing.SystemColors.Info
        Me.CaptureModelLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CaptureModelLink.Name = "CaptureModelLink"
        Me.CaptureModelLink.TabStop = True
        '
        'OpenModelLink
        '
        resources.ApplyResources(Me.OpenModelLink, "OpenModelLink")
        Me.OpenModelLink.BackColor = System.Drawing.SystemColors.Info
        Me.OpenModelLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.OpenModelLink.Name = "OpenModelLink"
        Me.OpenModelLink.TabStop = True
        '
        'SaveModelLink
        '
        resources.ApplyResources(Me.SaveModelLink, "SaveModelLink")
        Me.SaveModelLink.BackColor = System.Drawing.SystemColors.Info
        Me.SaveModelLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SaveModelLink.Name = "SaveModelLink"
        Me.SaveModelLink.TabStop = True
        '
        'LayoutPanel
        '
        resources.ApplyResources(Me.LayoutPanel, "LayoutPanel")
        Me.LayoutPanel.Controls.Add(Me.SaveModelLink, 0, 0)
        Me.LayoutPanel.Controls.Add(Me.OpenGroupLink, 0, 3)
        Me.LayoutPanel.Controls.Add(Me.CaptureModelLink, 0, 2)
        Me.LayoutPanel.Controls.Add(Me.OpenModelLink, 0, 1)
        Me.LayoutPanel.Name = "LayoutPanel"
        '
        'CapturePage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SectionContainer)
        Me.Controls.Add(Me.LayoutPanel)
        Me.Name = "CapturePage"
        Me.UltraExplorerBarContainerControl1.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl8.ResumeLayout(False)
        Me.DimsAndFeatsUltraExplorerBarContainerControl.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl3.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl4.ResumeLayout(False)
        CType(Me.SectionContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SectionContainer.ResumeLayout(False)
        Me.LayoutPanel.ResumeLayout(False)
        Me.LayoutPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SectionContainer As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents UltraExplorerBarContainerControl1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents DimsAndFeatsUltraExplorerBarContainerControl As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents UltraExplorerBarContainerControl3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents UltraExplorerBarContainerControl4 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents UltraExplorerBarContainerControl8 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents CommonImageList As System.Windows.Forms.ImageList
    Friend WithEvents OpenGroupLink As System.Windows.Forms.LinkLabel
    Friend WithEvents CaptureModelLink As System.Windows.Forms.LinkLabel
    Friend WithEvents SaveModelLink As System.Windows.Forms.LinkLabel
    Friend WithEvents OpenModelLink As System.Windows.Forms.LinkLabel
    Friend WithEvents LayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CapturedModelsPane As CapturePageCapturedModels
    Friend WithEvents CapturedAssyStructPane As CapturePageCapturedAssyStruct
    Friend WithEvents DimsAndFeatsPane As CapturePageDimsAndFeats
    Friend WithEvents CustomPropsPane As CapturePageCustomProps
    Friend WithEvents DrawAndConfigPane As CapturePageDrawAndConfig

End Class
