<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ModelTreeView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ModelTreeView))
        Me.lvwOutputRules = New System.Windows.Forms.ListView()
        Me.chName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chFileName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chFormula = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chFieldName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chFullPath = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chItem = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chParent = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chNote = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.imgFiles = New System.Windows.Forms.ImageList(Me.components)
        Me.tvwModels = New System.Windows.Forms.TreeView()
        Me.SuspendLayout()
        '
        'lvwOutputRules
        '
        Me.lvwOutputRules.AllowColumnReorder = True
        Me.lvwOutputRules.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chName, Me.chFileName, Me.chType, Me.chValue, Me.chFormula, Me.chFieldName, Me.chFullPath, Me.chItem, Me.chParent, Me.chNote})
        Me.lvwOutputRules.FullRowSelect = True
        Me.lvwOutputRules.GridLines = True
        Me.lvwOutputRules.HideSelection = False
        Me.lvwOutputRules.LargeImageList = Me.imgFiles
        resources.ApplyResources(Me.lvwOutputRules, "lvwOutputRules")
        Me.lvwOutputRules.Name = "lvwOutputRules"
        Me.lvwOutputRules.SmallImageList = Me.imgFiles
        Me.lvwOutputRules.UseCompatibleStateImageBehavior = False
        Me.lvwOutputRules.View = System.Windows.Forms.View.Details
        '
        'chName
        '
        resources.ApplyResources(Me.chName, "chName")
        '
        'chFileName
        '
        resources.ApplyResources(Me.chFileName, "chFileName")
        '
        'chType
        '
        resources.ApplyResources(Me.chType, "chType")
        '
        'chValue
        '
        resources.ApplyResources(Me.chValue, "chValue")
        '
        'chFormula
        '
        resources.ApplyResources(Me.chFormula, "chFormula")
        '
        'chFieldName
        '
        resources.ApplyResources(Me.chFieldName, "chFieldName")
        '
        'chFullPath
        '
        resources.ApplyResources(Me.chFullPath, "chFullPath")
        '
        'chItem
        '
        resources.ApplyResources(Me.chItem, "chItem")
        '
        'chParent
        '
        resources.ApplyResources(Me.chParent, "chParent")
        '
        'chNote
        '
        resources.ApplyResources(Me.chNote, "chNote")
        '
        'imgFiles
        '
        Me.imgFiles.ImageStream = CType(resources.GetObject("imgFiles.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgFiles.TransparentColor = System.Drawing.Color.Transparent
        Me.imgFiles.Images.SetKeyName(0, "assy_16p.png")
        Me.imgFiles.Images.SetKeyName(1, "part_16p.png")
        Me.imgFiles.Images.SetKeyName(2, "config_16p.png")
        Me.imgFiles.Images.SetKeyName(3, "dim_16p.png")
        Me.imgFiles.Images.SetKeyName(4, "features_16p.png")
        Me.imgFiles.Images.SetKeyName(5, "cust_prop_16p.png")
        Me.imgFiles.Images.SetKeyName(6, "assyX_16p.png")
        Me.imgFiles.Images.SetKeyName(7, "partX_16p.png")
        Me.imgFiles.Images.SetKeyName(8, "configX_16p.png")
        Me.imgFiles.Images.SetKeyName(9, "dimX_16p.png")
        Me.imgFiles.Images.SetKeyName(10, "featuresX_16p.png")
        Me.imgFiles.Images.SetKeyName(11, "cust_propX_16p.png")
        '
        'tvwModels
        '
        Me.tvwModels.HideSelection = False
        resources.ApplyResources(Me.tvwModels, "tvwModels")
        Me.tvwModels.ImageList = Me.imgFiles
        Me.tvwModels.Name = "tvwModels"
        '
        'ModelTreeView
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.lvwOutputRules)
        Me.Controls.Add(Me.tvwModels)
        Me.Name = "ModelTreeView"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lvwOutputRules As System.Windows.Forms.ListView
    Friend WithEvents chName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chFileName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chType As System.Windows.Forms.ColumnHeader
    Friend WithEvents chValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents chFormula As System.Windows.Forms.ColumnHeader
    Friend WithEvents chFieldName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chFullPath As System.Windows.Forms.ColumnHeader
    Friend WithEvents chItem As System.Windows.Forms.ColumnHeader
    Friend WithEvents chParent As System.Windows.Forms.ColumnHeader
    Friend WithEvents chNote As System.Windows.Forms.ColumnHeader
    Friend WithEvents tvwModels As System.Windows.Forms.TreeView
    Friend WithEvents imgFiles As System.Windows.Forms.ImageList

End Class
