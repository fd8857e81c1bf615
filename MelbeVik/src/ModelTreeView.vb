' Shows an engine group's models either as a tree (tvwModels) or as a flat list of output rules
' (lvwOutputRules), and passes selection, check and double-click actions on as events.
' PopulateTreeview copies the part dictionaries from the engine's group, then
' PopulateTreeViewByAssembly creates one root per project or top-level assembly.
' CreateNodeByAssembly and PopulateNodeByAssembly recurse from there through drawings and child
' models. When IncludeAllDetail is set, AddPartDetailToTree adds a node for each rule of a part,
' and AddLineToArrayList collects the matching rows into one list that is added to the list view
' at the end. Each node carries a NodeTag whose NodeID is a dotted, zero-padded path that is also
' written into the list rows. Image indexes above 5 mark a missing file or a rule with no formula,
' and HasMissingRules depends on that.
Imports MelbeVik.PartInformation

Public Class ModelTreeView
    ''' <summary>
    ''' The tree events carry a new ModelNode wrapped around the TreeNode. The list events carry a
    ''' ListViewItem, which can be Nothing when nothing is selected.
    ''' </summary>
    Event SelectedItemChanged As EventHandler(Of ModelTreeViewEventArgs)
    Event SelectedListItemChanged As EventHandler(Of ModelListViewEventArgs)
    Event ItemCheckedChanged As EventHandler(Of ModelTreeViewEventArgs)
    Event ItemDoubleClicked As EventHandler(Of ModelTreeViewEventArgs)
    Event ListItemDoubleClicked As EventHandler(Of ModelListViewEventArgs)

    ''' <summary>
    ''' Chooses which of the two controls fills this control and sits on top; both are always filled
    ''' by PopulateTreeview.
    ''' </summary>
    Enum ViewStyles
        Tree
        List
    End Enum

    Enum ModelViewMode
        Assembly
        Filepath
    End Enum

    Enum CloneType
        Generated
        ToGenerate
        Both
    End Enum

    ''' <summary>
    ''' The population code in this class assigns only Model, Project, Drawing and ModelDetail.
    ''' </summary>
    Enum ItemType
        Model
        Project
        Drawing
        Spreadsheet
        Folder
        Document
        AlternativeModel
        AdditionalModelToBeCreated
        AdditionalModelExisting
        NewClone
        ExistingClone
        ModelDetail
    End Enum

    ''' <summary>
    ''' Fields are filled by kind. Model nodes set FileName, IsProject, NodeID and NodeType.
    ''' Drawings set FileName, NodeType, NodeID and AssemblyType. Detail nodes set FullPath,
    ''' FieldType, AssemblyType, NodeType, Formula, NodeID and FieldName. As a Structure,
    ''' CType(node.Tag, NodeTag) yields a copy, so edits to it reach the node only if stored back
    ''' into Tag.
    ''' </summary>
    Public Structure NodeTag
        Dim FileName As String
        Dim NodeType As ItemType
        Dim ChangeSuffix As String
        Dim AssemblyType As String
        Dim IsProject As Boolean
        Dim Spreadsheet As String
        Dim NodeID As String
        Dim FullPath As String
        Dim FieldType As XpressOutputTypes
        Dim FieldName As String
        Dim Formula As String

    End Structure

    ''' <summary>
    ''' Set by PopulateTreeview and Nothing until then; OnViewModeChanged checks for that.
    ''' </summary>
    Private mEngine As Engine
    ''' <summary>
    ''' When True, a node's children are not built up front. A placeholder child is added instead,
    ''' and the real children are built in tvwModels_BeforeExpand.
    ''' </summary>
    Private mPopulateOnDemand As Boolean = False
    Private mShowMissingFiles As Boolean = True
    Private mShowExistingFiles As Boolean = True
    Private mTrimToRelative As Boolean = False
    ''' <summary>
    ''' Names of the root nodes. Nothing or an empty array makes the builder use the top-level
    ''' assembly dictionary instead.
    ''' </summary>
    Private mProjects() As String
    Private mGenerated As CloneType = CloneType.Both
    ''' <summary>
    ''' When True, checking or unchecking a node sets all its descendants the same way, unless Ctrl
    ''' is held.
    ''' </summary>
    Private mCheckedParentChecksChildren As Boolean
    Private mShowProjects As Boolean = True
    Private mIncludeAllDetail As Boolean = False
    ''' <summary>
    ''' Filters only the rows collected for the list view; tree nodes for rules are always added.
    ''' </summary>
    Private mMissingRulesOnly As Boolean

    ''' <summary>
    ''' Node the user deselected by clicking it while selected. It is kept so a later click or
    ''' double-click on the same node can be recognised.
    ''' </summary>
    Private mPreviouslySelectedNode As TreeNode
    Private mPreviouslySelectedListItem As ListViewItem

    ''' <summary>
    ''' Set on a KeyDown with Ctrl and cleared on any KeyUp. While set, tvwModels_AfterCheck does
    ''' not cascade to children.
    ''' </summary>
    Private boolControlDown As Boolean

    Private mAllowDeselect As Boolean = False
    ''' <summary>
    ''' Replaced by the group's PartInfo dictionaries in PopulateTreeview. The empty starting
    ''' instances keep TryGetValue working if no group has been loaded.
    ''' </summary>
    Private mTopLevelAssyDictionary As Dictionary(Of String, PartInfo.AssemblyTypeDetails) = New Dictionary(Of String, PartInfo.AssemblyTypeDetails)
    Private mCompleteAssyDictionary As Dictionary(Of String, PartInfo.AssemblyTypeDetails) = New Dictionary(Of String, PartInfo.AssemblyTypeDetails)
    Private mParentChildDictionary As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Maps a model name (node text) to drawing file paths. It is used for drawing nodes and for
    ''' the on-demand placeholder test.
    ''' </summary>
    Private mDrawingDictionary As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))
    Private mDrivePartDictionary As Dictionary(Of String, PartInformation.DrivePart) = New Dictionary(Of String, PartInformation.DrivePart)
    ''' <summary>
    ''' Output lines keyed by dotted full path, such as "P.A.D1". It is Nothing after each
    ''' PopulateTreeview until an IncludeAllDetail pass loads it, and AddPartDetailToTree adds any
    ''' missing keys.
    ''' </summary>
    Private mOutputdata As Dictionary(Of String, PartInformation.DriveOutputData.OutputLine)

    Private mViewStyle As ViewStyles = ViewStyles.Tree
    ''' <summary>
    ''' Bit flags tested in AddLineToArrayList. A rule type reaches the list only when its own bit
    ''' is set.
    ''' </summary>
    Private mRuleSelection As OutputRuleType.RuleType = OutputRuleType.RuleType.All

    Public Property ViewStyle() As ViewStyles
        Get
            ViewStyle = mViewStyle
        End Get
        Set(ByVal value As ViewStyles)

            ' The new style takes effect immediately, without repopulating.
            mViewStyle = value
            SetViewStyle()
        End Set
    End Property

    Public Property AllowDeselect() As Boolean
        Get
            Return mAllowDeselect
        End Get
        Set(value As Boolean)
            mAllowDeselect = value
        End Set
    End Property

    ''' <summary>
    ''' When set, drawings are skipped and child model nodes are added at the tree's root instead of
    ''' under their parent, giving a flat list of models.
    ''' </summary>
    Public Property TopLevelOnly As Boolean

    Private Sub SetViewStyle()
        Select Case mViewStyle
            Case ViewStyles.Tree
                tvwModels.Dock = DockStyle.Fill
                tvwModels.BringToFront()
            Case ViewStyles.List
                lvwOutputRules.Dock = DockStyle.Fill
                lvwOutputRules.BringToFront()
        End Select
    End Sub

    ''' <summary>
    ''' Returns a new wrapper on each call over the live node collection.
    ''' </summary>
    Public ReadOnly Property Nodes() As ModelNodeCollection
        Get
            Nodes = New ModelNodeCollection(tvwModels.Nodes)
        End Get
    End Property

    ''' <summary>
    ''' Copies the current selection into a new list, so later selection changes do not alter it.
    ''' </summary>
    Public ReadOnly Property SelectedListItems() As List(Of ListViewItem)
        Get
            Dim selectedItems As List(Of ListViewItem) = New List(Of ListViewItem)

            For Each sel As ListViewItem In lvwOutputRules.SelectedItems
                selectedItems.Add(sel)
            Next

            Return selectedItems
        End Get
    End Property

    ''' <summary>
    ''' Always holds exactly one element, which is Nothing when no tagged node is selected.
    ''' </summary>
    Public ReadOnly Property SelectedTreeItem() As List(Of ModelNode)
        Get
            Return New List(Of ModelNode) From {SelectedNode}
        End Get
    End Property

    Public Property MissingRulesOnly() As Boolean
        Get
            Return mMissingRulesOnly
        End Get
        Set(ByVal value As Boolean)
            mMissingRulesOnly = value
        End Set
    End Property

    Public Property ShowPlusMinus() As Boolean
        Get
            Return tvwModels.ShowPlusMinus
        End Get
        Set(ByVal value As Boolean)
            tvwModels.ShowPlusMinus = value
        End Set
    End Property

    Public Property ShowRootLines() As Boolean
        Get
            Return tvwModels.ShowRootLines
        End Get
        Set(ByVal value As Boolean)
            tvwModels.ShowRootLines = value
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            Return tvwModels.CheckBoxes
        End Get
        Set(ByVal value As Boolean)
            tvwModels.CheckBoxes = value
        End Set
    End Property

    ''' <summary>
    ''' TreeNode.FullPath uses this separator, and on-demand expansion passes FullPath as the parent
    ''' path, so changing it changes those paths.
    ''' </summary>
    Public Property PathSeperator() As String
        Get
            Return tvwModels.PathSeparator
        End Get
        Set(ByVal value As String)
            tvwModels.PathSeparator = value
        End Set
    End Property

    Public Property CheckedParentChecksChildren() As Boolean
        Get
            Return mCheckedParentChecksChildren
        End Get
        Set(ByVal value As Boolean)
            mCheckedParentChecksChildren = value
        End Set
    End Property

    Public Property ShowMissingFiles() As Boolean
        Get
            Return mShowMissingFiles
        End Get
        Set(ByVal value As Boolean)
            mShowMissingFiles = value
        End Set
    End Property

    Public Property ShowExistingFiles() As Boolean
        Get
            Return mShowExistingFiles
        End Get
        Set(ByVal value As Boolean)
            mShowExistingFiles = value
        End Set
    End Property

    Public Property ShowProjects() As Boolean
        Get
            Return mShowProjects
        End Get
        Set(ByVal value As Boolean)
            mShowProjects = value
        End Set
    End Property

    Public Property IncludeAllDetail() As Boolean
        Get
            Return mIncludeAllDetail
        End Get
        Set(ByVal value As Boolean)
            mIncludeAllDetail = value
        End Set
    End Property

    Public Property PopulateOnDemand() As Boolean
        Get
            Return mPopulateOnDemand
        End Get
        Set(ByVal value As Boolean)
            mPopulateOnDemand = value
        End Set
    End Property

    Public ReadOnly Property Engine() As Engine
        Get
            Engine = mEngine
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for untagged nodes, such as placeholders and models missing from the
    ''' assembly dictionary. Each call wraps the node in a new ModelNode, so compare the .Node
    ''' values, not the wrappers.
    ''' </summary>
    Public ReadOnly Property SelectedNode() As ModelNode
        Get
            If tvwModels.SelectedNode Is Nothing Then
                Return Nothing
            End If
            If tvwModels.SelectedNode.Tag Is Nothing Then
                Return Nothing
            End If
            SelectedNode = New ModelNode(tvwModels.SelectedNode)
        End Get
    End Property

    ''' <summary>
    ''' Only the first selected item is returned when several are selected.
    ''' </summary>
    Public ReadOnly Property SelectedListItem() As ListViewItem
        Get
            If lvwOutputRules.SelectedItems.Count = 0 Then
                Return Nothing
            End If
            Return lvwOutputRules.SelectedItems(0)
        End Get
    End Property

    Public Property RuleSelection() As OutputRuleType.RuleType
        Get
            RuleSelection = mRuleSelection
        End Get
        Set(ByVal value As OutputRuleType.RuleType)
            mRuleSelection = value
        End Set
    End Property

    ''' <summary>
    ''' Scans the descendants of each root; a root's own image is not tested. A drawing whose file
    ''' is missing (image 7) counts as well as a rule without a formula.
    ''' </summary>
    Public ReadOnly Property HasMissingRules() As Boolean
        Get
            HasMissingRules = False
            For Each tn As TreeNode In tvwModels.Nodes
                If IsChildMissingRule(tn) Then
                    Return True
                End If
            Next
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds everything from the same engine and project list. It does nothing before the first
    ''' PopulateTreeview.
    ''' </summary>
    Private Sub OnViewModeChanged()
        If mEngine Is Nothing Then Return

        PopulateTreeview(mEngine, mProjects)
    End Sub

    ''' <summary>
    ''' Clears both views and resets mOutputdata. It then rebuilds from the engine's group and
    ''' returns whether PopulateTreeViewByAssembly reported success.
    ''' </summary>
    Public Function PopulateTreeview(ByVal engine As Engine, ByVal projects() As String, Optional ByVal SelectFirstNode As Boolean = False) As Boolean
        mEngine = engine
        mProjects = projects

        ' If the group is Nothing, the dictionaries from the previous call, or the empty starting
        ' ones, stay in use.
        Dim grp As Group = mEngine.Group
        If grp IsNot Nothing Then
            Dim pi As PartInformation.PartInfo = grp.PartInfo
            mTopLevelAssyDictionary = pi.TopLevelAssemblyDictionary
            mCompleteAssyDictionary = mEngine.Group.PartInfo.AssemblyDictionary
            mParentChildDictionary = mEngine.Group.PartInfo.ParentChildDictionary
            mDrivePartDictionary = mEngine.Group.PartInfo.DrivePartDictionary
        End If

        ' BeginUpdate and EndUpdate suppress repainting while the whole tree is rebuilt.
        tvwModels.BeginUpdate()

        tvwModels.Nodes.Clear()
        lvwOutputRules.Items.Clear()
        mOutputdata = Nothing
        ' List rows are gathered during the recursion and added in one AddRange call after it.
        Dim items As List(Of ListViewItem) = New List(Of ListViewItem)(1024)
        PopulateTreeview = PopulateTreeViewByAssembly(SelectFirstNode, items)
        lvwOutputRules.Items.AddRange(items.ToArray)

        tvwModels.EndUpdate()
    End Function

    Public Sub ExpandAll()
        tvwModels.ExpandAll()
    End Sub

    ''' <summary>
    ''' Walks the subtree depth first and stops at the first descendant whose image index is above
    ''' 5.
    ''' </summary>
    Private Function IsChildMissingRule(ByVal parentNode As TreeNode) As Boolean
        For Each child As TreeNode In parentNode.Nodes
            If child.ImageIndex > 5 Then
                Return True
            End If
            If IsChildMissingRule(child) = True Then
                Return True
            End If
        Next
        Return False
    End Function

#Region "Populate Treeview By Assembly"
    ''' <summary>
    ''' Creates the root nodes and fills the shared row list. Returns True once at least one root
    ''' was handled.
    ''' </summary>
    Private Function PopulateTreeViewByAssembly(ByVal selectFirstNode As Boolean, ByVal list As List(Of ListViewItem)) As Boolean

        Dim success As Boolean = False
        Dim firstNodeSelected As Boolean = False
        ' In this branch every root gets NodeID "0001". Success turns True for any dictionary
        ' entry, even when CreateNodeByAssembly drops the node, and selectFirstNode is not applied
        ' here.
        If (mProjects Is Nothing) OrElse (mProjects.Length = 0) Then
            'Go through "top level assemblies"
            For Each AssyKVP As KeyValuePair(Of String, PartInfo.AssemblyTypeDetails) In mTopLevelAssyDictionary
                ' Output data is refreshed for each root, and mOutputdata is pointed at the
                ' complete dictionary before that root's detail is built.
                If mIncludeAllDetail Then
                    mEngine.Group.PartInfo.RefreshOutputData(AssyKVP.Key)
                    mOutputdata = mEngine.Group.PartInfo.OutputDataCompleteDictionary
                End If
                Dim newNode As TreeNode = Me.CreateNodeByAssembly(AssyKVP.Key, "0001", AssyKVP.Key, list, "")
                If newNode IsNot Nothing Then
                    tvwModels.Nodes.Add(newNode)
                End If
                success = True
            Next
        Else
            ' The counter advances only for roots actually created, so root IDs stay contiguous
            ' even when entries are Nothing or dropped.
            Dim nodeCount As Integer = 1
            For Each Project As String In mProjects
                If Project IsNot Nothing Then
                    If mIncludeAllDetail Then
                        mEngine.Group.PartInfo.RefreshOutputData(Project)
                        mOutputdata = mEngine.Group.PartInfo.OutputDataCompleteDictionary
                    End If
                    ' For the first project, 1 + 10000 gives "10001" and Substring(1) gives
                    ' "0001". This keeps a four-digit counter for values 1 through 9999.
                    Dim newNode As TreeNode = Me.CreateNodeByAssembly(Project, (nodeCount + 10000).ToString.Substring(1), Project, list, "")
                    If newNode IsNot Nothing Then
                        tvwModels.Nodes.Add(newNode)
                        If selectFirstNode AndAlso (Not firstNodeSelected) Then
                            tvwModels.SelectedNode = newNode
                            firstNodeSelected = True
                        End If
                        nodeCount = nodeCount + 1
                        success = True
                    End If
                End If
            Next

        End If

        PopulateTreeViewByAssembly = success
    End Function

    ''' <summary>
    ''' Adds drawing nodes, then the detail rows, then child model nodes under node, building each
    ''' child recursively through CreateNodeByAssembly. Level is the parent's NodeID, and ParentPath
    ''' is the dotted model path above node.
    ''' </summary>
    Private Sub PopulateNodeByAssembly(ByVal node As TreeNode, ByVal Level As String, ByVal project As String, ByVal list As List(Of ListViewItem), ByVal ParentPath As String)
        Dim docs As List(Of String) = Nothing
        Dim children As List(Of String) = Nothing
        Dim doc As String
        Dim childMod As String
        Dim childNode As TreeNode
        Dim nodeTag As NodeTag
        ' One counter numbers both drawings and child models. With two drawings, they get
        ' ".dr0001" and ".dr0002" and the first child gets ".z0003".
        Dim nextItem As Integer = 1

        If Not TopLevelOnly Then
            If mDrawingDictionary.TryGetValue(node.Text, docs) Then
                For Each doc In docs
                    Dim docNode As TreeNode = New TreeNode
                    docNode.Text = IO.Path.GetFileNameWithoutExtension(doc)
                    ' Resets the reused structure so no field carries over from the previous
                    ' drawing.
                    nodeTag = Nothing
                    nodeTag.FileName = doc
                    nodeTag.NodeType = ItemType.Drawing
                    With docNode
                        nodeTag.NodeID = Level & ".dr" & (nextItem + 10000).ToString.Substring(1)
                        nodeTag.AssemblyType = node.Text
                        .Tag = nodeTag
                    End With

                    docNode.ToolTipText = doc

                    With docNode
                        ' Image 5 marks an existing drawing file and 7 a missing one. Only the
                        ' missing case counts in HasMissingRules.
                        If IO.File.Exists(doc) Then
                            .ImageIndex = 5
                            .SelectedImageIndex = 5
                        Else
                            .ImageIndex = 7
                            .SelectedImageIndex = 7
                        End If
                    End With

                    node.Nodes.Add(docNode)

                    nextItem = nextItem + 1

                Next
            End If
        End If

        'If Include All Detail is checked, go through all of the parts and create the appropriate nodes for each.
        If mIncludeAllDetail AndAlso project <> "" Then
            ' During on-demand expansion project is "", so detail is never built there. Otherwise
            ' the part is looked up by the node's model name.
            AddPartDetailToTree(project, Level, mEngine.Group.GetDrivePart(node.Text, PartInformation.DrivePart.OpenStyle.All, ""), node, list, ParentPath)
        End If

        If mParentChildDictionary.TryGetValue(node.Text, children) Then
            For Each childMod In children
                ' For a root "P" with an empty ParentPath, its children receive "P". A child "A"
                ' of P then passes "P.A" to its own children. This matches the FullPath built in
                ' AddPartDetailToTree.
                Dim usableParentPath As String = If(String.IsNullOrEmpty(ParentPath), node.Text, ParentPath + "." + node.Text)
                childNode = CreateNodeByAssembly(childMod, Level & ".z" & (nextItem + 10000).ToString.Substring(1), project, list, usableParentPath)
                If childNode IsNot Nothing Then
                    ' With TopLevelOnly, child models are added to the tree root rather than
                    ' nested, but their IDs still follow the parent's Level.
                    If TopLevelOnly Then
                        tvwModels.Nodes.Add(childNode)
                    Else
                        node.Nodes.Add(childNode)
                    End If
                End If
                nextItem = nextItem + 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns a node for modelName with its image and tag set, and with children either built now
    ''' or left for on-demand expansion. Returns Nothing when the entry is filtered out.
    ''' </summary>
    Private Function CreateNodeByAssembly(ByVal modelName As String, ByVal Level As String, ByVal project As String, ByVal list As List(Of ListViewItem), ByVal ParentPath As String) As TreeNode
        Dim newNode As TreeNode = New TreeNode(modelName)
        Dim DocDetails As PartInfo.AssemblyTypeDetails = Nothing
        ' An unknown model still gets a node, with no Tag, image or children. SelectedNode and the
        ' event handlers ignore such untagged nodes.
        If Not mCompleteAssyDictionary.TryGetValue(modelName, DocDetails) Then
            Return newNode
        End If

        ' When ShowProjects is True, entries not flagged as a project are dropped together with
        ' their whole subtree. The callers skip a Nothing result.
        If Not DocDetails.IsProject AndAlso ShowProjects Then
            Return Nothing
        End If

        Dim nodeTag As NodeTag = Nothing
        nodeTag.FileName = DocDetails.AssemblyFileName
        nodeTag.IsProject = DocDetails.IsProject
        nodeTag.NodeID = Level

        ' Extensions are compared without regard to case. Assemblies use images 0/6, parts 1/7 and
        ' anything else 4/7, the second value marking a missing file.
        If String.Compare(IO.Path.GetExtension(DocDetails.AssemblyFileName), Strings.SolidWorks_Assembly_Extension_LowerCase,
                          StringComparison.OrdinalIgnoreCase) = 0 Then
            'Their Assembly
            If IO.File.Exists(DocDetails.AssemblyFileName) Then
                newNode.ImageIndex = 0
                newNode.SelectedImageIndex = 0
            Else
                newNode.ImageIndex = 6
                newNode.SelectedImageIndex = 6
            End If
            nodeTag.NodeType = ItemType.Model
        ElseIf String.Compare(IO.Path.GetExtension(DocDetails.AssemblyFileName), Strings.SolidWorks_Part_Extension_LowerCase,
                              StringComparison.OrdinalIgnoreCase) = 0 Then
            'Their Part
            If IO.File.Exists(DocDetails.AssemblyFileName) Then
                newNode.ImageIndex = 1
                newNode.SelectedImageIndex = 1
            Else
                newNode.ImageIndex = 7
                newNode.SelectedImageIndex = 7
            End If
            nodeTag.NodeType = ItemType.Model
        Else
            'This is the nested Project
            If IO.File.Exists(DocDetails.AssemblyFileName) Then
                newNode.ImageIndex = 4
                newNode.SelectedImageIndex = 4
            Else
                newNode.ImageIndex = 7
                newNode.SelectedImageIndex = 7
            End If
            nodeTag.NodeType = ItemType.Project
        End If
        newNode.Tag = nodeTag

        newNode.ToolTipText = DocDetails.AssemblyFileName

        If mPopulateOnDemand Then
            'create a node within the node to force expansion

            'Adds a dummy node in the case that either a 1) child model exists or 2) a drawing exists that references the current model.
            If (mDrawingDictionary.ContainsKey(modelName)) OrElse (mParentChildDictionary.ContainsKey(modelName)) Then
                ' The placeholder has no Tag, which is how tvwModels_BeforeExpand recognises an
                ' unbuilt node. It is added only when drawings or child models exist, so leaves
                ' show no expand sign.
                newNode.Nodes.Add("You should never see this")
            End If
        Else
            ' Without on-demand loading, the whole subtree below this node is built immediately,
            ' recursively.
            PopulateNodeByAssembly(newNode, Level, project, list, ParentPath)
        End If
        CreateNodeByAssembly = newNode
    End Function

    ''' <summary>
    ''' Adds one detail node per rule of MyPart under MyNode: its file name, its configuration when
    ''' driven, then each dimension, feature and custom property. Matching rows are queued into
    ''' list. Missing output lines are created and cached in mOutputdata.
    ''' </summary>
    Private Function AddPartDetailToTree(ByVal Project As String, ByVal Level As String, ByVal MyPart As PartInformation.DrivePart, ByVal MyNode As TreeNode, ByVal list As List(Of ListViewItem), ByVal ParentFullPath As String) As Boolean
        Dim result As Boolean = True
        Dim MyLine As PartInformation.DriveOutputData.OutputLine = Nothing
        Dim FullPath As String
        Dim PartParentFullPath As String
        Dim MyDimension As PartInformation.DriveDimension
        Dim MyFeature As PartInformation.DriveFeature
        Dim myCustomProp As PartInformation.DriveCustomProp
        Dim intDimensionCounter As Integer = 1
        Dim intFeatureCounter As Integer = 1
        Dim intCustPropCounter As Integer = 1
        Dim strIndent As String = String.Empty
        Dim strIndex As String = Level
        Dim strNodeText As String = String.Empty

        ' Adds three spaces of indent per dot in Level. For "0001.z0002" the file-name row gets 3
        ' spaces and its other rows get 6.
        For i As Integer = 0 To Level.Length - 1
            Dim c As Char = Level(i)

            If c.ToString = "." Then
                strIndent = strIndent & "   "
            End If
        Next

        ' A root uses its own name as the path. A child "A" under "P" gets "P.A", and its rules
        ' are keyed as "P.A.<name>".
        If MyNode.Text = Project Then
            PartParentFullPath = ""
            FullPath = MyNode.Text
        Else
            PartParentFullPath = ParentFullPath
            FullPath = PartParentFullPath + "." + MyNode.Text
        End If


        ' mOutputdata must already hold the rule table here. It is loaded in PopulateTreeViewByAssembly
        ' for each project or top-level assembly when IncludeAllDetail is set, and every
        ' PopulateTreeview resets it to Nothing.
        If Not mOutputdata.TryGetValue(FullPath, MyLine) Then
            ' A rule not yet in the table is created with the invalid-formula placeholder and
            ' cached under the same key, so a repeated lookup reuses that line.
            MyLine = mEngine.Group.OutputData(MyPart).AddOutputDataToTable(Project, FullPath, MyNode.Text, PartParentFullPath, XpressOutputTypes.File_Name, MyNode.Text, Strings.InvalidFormula)
            mOutputdata(FullPath) = MyLine

        End If

        ' The assembly and part branches differ only in their image pair: 0/6 for an assembly and
        ' 1/7 for a part.
        If MyPart.IsAssembly Then
            If MyLine.Formula = String.Empty Then
                strNodeText = LocalizationHelper.GetOutputLocalizedFromEnum(MyLine.Type) & Strings.ModelTreeView_RuleWithNoFormula
            Else
                strNodeText = LocalizationHelper.GetOutputLocalizedFromEnum(MyLine.Type) & Strings.ModelTreeView_RuleWithFormula & MyLine.Formula
            End If
            If Not AddNodeToTree(MyNode, strNodeText, MyLine.Formula, 0, 6, XpressOutputTypes.File_Name, MyNode.Text, strIndex, FullPath, String.Empty) Then
                result = False
            End If
            ' Only the list row is filtered here; the tree node was already added above.
            If mMissingRulesOnly Then
                If MyLine.Formula = "" Then
                    AddLineToArrayList(MyLine, strIndex, strIndent, MyPart.IsAssembly, list, MyLine.Formula)
                End If
            Else
                AddLineToArrayList(MyLine, strIndex, strIndent, MyPart.IsAssembly, list, MyLine.Formula)
            End If
        Else
            If MyLine.Formula = String.Empty Then
                strNodeText = LocalizationHelper.GetOutputLocalizedFromEnum(MyLine.Type) & Strings.ModelTreeView_RuleWithNoFormula
            Else
                strNodeText = LocalizationHelper.GetOutputLocalizedFromEnum(MyLine.Type) & Strings.ModelTreeView_RuleWithFormula & MyLine.Formula
            End If
            If Not AddNodeToTree(MyNode, strNodeText, MyLine.Formula, 1, 7, XpressOutputTypes.File_Name, MyNode.Text, strIndex, FullPath, String.Empty) Then
                result = False
            End If
            If mMissingRulesOnly Then
                If MyLine.Formula = "" Then
                    AddLineToArrayList(MyLine, strIndex, strIndent, MyPart.IsAssembly, list, MyLine.Formula)
                End If
            Else
                AddLineToArrayList(MyLine, strIndex, strIndent, MyPart.IsAssembly, list, MyLine.Formula)
            End If
        End If

        ' The configuration row is keyed as FullPath + ".Configuration" with ID suffix ".b".
        ' AddNodeToTree's result is not used here, so a configuration without a formula leaves
        ' result unchanged.
        If MyPart.DriveConfiguration Then
            If Not mOutputdata.TryGetValue(FullPath + ".Configuration", MyLine) Then
                MyLine = mEngine.Group.OutputData(MyPart).AddOutputDataToTable(Project, FullPath & ".Configuration", MyNode.Text, FullPath, XpressOutputTypes.Configuration, XpressOutputTypes.Configuration.ToString, Strings.InvalidFormula)
                mOutputdata(FullPath & ".Configuration") = MyLine
            End If
            If MyLine.Formula = String.Empty Then
                strNodeText = LocalizationHelper.GetOutputLocalizedFromEnum(MyLine.Type) & Strings.ModelTreeView_RuleWithNoFormula
            Else
                strNodeText = LocalizationHelper.GetOutputLocalizedFromEnum(MyLine.Type) & Strings.ModelTreeView_RuleWithFormula & MyLine.Formula
            End If
            AddNodeToTree(MyNode, strNodeText, MyLine.Formula, 2, 8, XpressOutputTypes.Configuration, MyNode.Text, strIndex & ".b", FullPath, XpressOutputTypes.Configuration.ToString)
            If mMissingRulesOnly Then
                If MyLine.Formula = "" Then
                    AddLineToArrayList(MyLine, strIndex & ".b", strIndent & "   ", MyPart.IsAssembly, list, MyLine.Formula)
                End If
            Else
                AddLineToArrayList(MyLine, strIndex & ".b", strIndent & "   ", MyPart.IsAssembly, list, MyLine.Formula)
            End If
        End If

        'Go through all of the dimensions for a given drivepart and create an appropriate
        'node for each
        For Each MyDimension In MyPart.Dimensions

            If Not mOutputdata.TryGetValue(FullPath + "." + MyDimension.PrettyName, MyLine) Then
                MyLine = mEngine.Group.OutputData(MyPart).AddOutputDataToTable(Project, FullPath + "." + MyDimension.PrettyName, MyNode.Text, FullPath, XpressOutputTypes.Dimension, MyDimension.PrettyName, Strings.InvalidFormula)
                mOutputdata(FullPath + "." + MyDimension.PrettyName) = MyLine
            End If

            If MyLine.Formula = String.Empty Then
                strNodeText = LocalizationHelper.GetOutputLocalizedFromEnum(MyLine.Type) & "  (" & MyLine.FieldName & ")" & Strings.ModelTreeView_RuleWithNoFormula
            Else
                strNodeText = LocalizationHelper.GetOutputLocalizedFromEnum(MyLine.Type) & "  (" & MyLine.FieldName & ")" & Strings.ModelTreeView_RuleWithFormula & MyLine.Formula
            End If
            If Not AddNodeToTree(MyNode, strNodeText, MyLine.Formula, 3, 9, XpressOutputTypes.Dimension, MyNode.Text, strIndex & ".d" & (intDimensionCounter + 10000).ToString.Substring(1), FullPath, MyLine.FieldName) Then
                result = False
            End If
            If mMissingRulesOnly Then
                If MyLine.Formula = "" Then
                    AddLineToArrayList(MyLine, strIndex & ".d" & (intDimensionCounter + 10000).ToString.Substring(1), strIndent & "   ", MyPart.IsAssembly, list, MyLine.Formula)
                End If
            Else
                AddLineToArrayList(MyLine, strIndex & ".d" & (intDimensionCounter + 10000).ToString.Substring(1), strIndent & "   ", MyPart.IsAssembly, list, MyLine.Formula)
            End If


            intDimensionCounter = intDimensionCounter + 1
        Next

        ' Features follow the same pattern with suffix ".f" and images 4/10.
        For Each MyFeature In MyPart.Features

            If Not mOutputdata.TryGetValue(FullPath + "." + MyFeature.PrettyName, MyLine) Then
                MyLine = mEngine.Group.OutputData(MyPart).AddOutputDataToTable(Project, FullPath + "." + MyFeature.PrettyName, MyNode.Text, FullPath, XpressOutputTypes.Feature, MyFeature.PrettyName, Strings.InvalidFormula)
                mOutputdata(FullPath + "." + MyFeature.PrettyName) = MyLine
            End If

            If MyLine.Formula = String.Empty Then
                strNodeText = LocalizationHelper.GetOutputLocalizedFromEnum(MyLine.Type) & "  (" & MyLine.FieldName & ")" & Strings.ModelTreeView_RuleWithNoFormula
            Else
                strNodeText = LocalizationHelper.GetOutputLocalizedFromEnum(MyLine.Type) & "  (" & MyLine.FieldName & ")" & Strings.ModelTreeView_RuleWithFormula & MyLine.Formula
            End If
            If Not AddNodeToTree(MyNode, strNodeText, MyLine.Formula, 4, 10, XpressOutputTypes.Feature, MyNode.Text, strIndex & ".f" & (intFeatureCounter + 10000).ToString.Substring(1), FullPath, MyLine.FieldName) Then
                result = False
            End If
            If mMissingRulesOnly Then
                If MyLine.Formula = "" Then
                    AddLineToArrayList(MyLine, strIndex & ".f" & (intFeatureCounter + 10000).ToString.Substring(1), strIndent & "   ", MyPart.IsAssembly, list, MyLine.Formula)
                End If
            Else
                AddLineToArrayList(MyLine, strIndex & ".f" & (intFeatureCounter + 10000).ToString.Substring(1), strIndent & "   ", MyPart.IsAssembly, list, MyLine.Formula)
            End If

            intFeatureCounter = intFeatureCounter + 1
        Next

        ' Custom properties are keyed by Name, use suffix ".p" and images 5/11, and are shown in
        ' italics in the list.
        For Each myCustomProp In MyPart.CustomProps

            If Not mOutputdata.TryGetValue(FullPath + "." + myCustomProp.Name, MyLine) Then
                MyLine = mEngine.Group.OutputData(MyPart).AddOutputDataToTable(Project, FullPath + "." + myCustomProp.Name, MyNode.Text, FullPath, XpressOutputTypes.Custom_Property, myCustomProp.Name, Strings.InvalidFormula)
                mOutputdata(FullPath + "." + myCustomProp.Name) = MyLine
            End If


            If MyLine.Formula = String.Empty Then
                strNodeText = LocalizationHelper.GetOutputLocalizedFromEnum(MyLine.Type) & "  (" & MyLine.FieldName & ")" & Strings.ModelTreeView_RuleWithNoFormula
            Else
                strNodeText = LocalizationHelper.GetOutputLocalizedFromEnum(MyLine.Type) & "  (" & MyLine.FieldName & ")" & Strings.ModelTreeView_RuleWithFormula & MyLine.Formula
            End If
            If Not AddNodeToTree(MyNode, strNodeText, MyLine.Formula, 5, 11, XpressOutputTypes.Custom_Property, MyNode.Text, strIndex & ".p" & (intCustPropCounter + 10000).ToString.Substring(1), FullPath, MyLine.FieldName) Then
                result = False
            End If
            If mMissingRulesOnly Then
                If MyLine.Formula = "" Then
                    AddLineToArrayList(MyLine, strIndex & ".p" & (intCustPropCounter + 10000).ToString.Substring(1), strIndent & "   ", MyPart.IsAssembly, list, MyLine.Formula)
                End If
            Else
                AddLineToArrayList(MyLine, strIndex & ".p" & (intCustPropCounter + 10000).ToString.Substring(1), strIndent & "   ", MyPart.IsAssembly, list, MyLine.Formula)
            End If

            intCustPropCounter = intCustPropCounter + 1
        Next

        ' False when any file-name, dimension, feature or custom-property rule lacks a formula
        ' that is non-blank after trimming.
        Return result
    End Function

    ''' <summary>
    ''' Builds one list row for an output line and appends it to list. The row is skipped when
    ''' RuleSelection excludes its type. Lines of other types pass unfiltered, with the default font
    ''' and no image set.
    ''' </summary>
    Public Sub AddLineToArrayList(ByVal LineToAdd As PartInformation.DriveOutputData.OutputLine, ByVal IndexText As String, ByVal IndentText As String, ByVal IsAssembly As Boolean, ByVal list As List(Of ListViewItem), ByVal Formula As String)
        Dim ThisItem As ListViewItem = New ListViewItem
        Dim intCounter As Integer = 0

        'Check if None filters for each type are set for items of that type.
        Select Case LineToAdd.Type
            Case XpressOutputTypes.File_Name
                ' Masks the selection with this type's flag. If the bit is clear, the method
                ' returns before the row is built or added.
                If (mRuleSelection And OutputRuleType.RuleType.FileNames) <> OutputRuleType.RuleType.FileNames Then Exit Sub
                ' File-name rows are bold and use the same image pairs as the tree: 0/6 for an
                ' assembly and 1/7 for a part.
                ThisItem.Font = New Font(lvwOutputRules.Font, FontStyle.Bold)
                If IsAssembly Then
                    If Formula <> String.Empty Then
                        ThisItem.ImageIndex = 0
                    Else
                        ThisItem.ImageIndex = 6
                    End If
                Else

                    If Formula <> String.Empty Then
                        ThisItem.ImageIndex = 1
                    Else
                        ThisItem.ImageIndex = 7
                    End If
                End If
            Case XpressOutputTypes.Configuration
                If (mRuleSelection And OutputRuleType.RuleType.Configurations) <> OutputRuleType.RuleType.Configurations Then Exit Sub
                ThisItem.Font = New Font(lvwOutputRules.Font, FontStyle.Regular)
                If Formula <> String.Empty Then
                    ThisItem.ImageIndex = 2
                Else
                    ThisItem.ImageIndex = 8
                End If
            Case XpressOutputTypes.Dimension
                If (mRuleSelection And OutputRuleType.RuleType.Dimensions) <> OutputRuleType.RuleType.Dimensions Then Exit Sub
                ThisItem.Font = New Font(lvwOutputRules.Font, FontStyle.Regular)
                If Formula <> String.Empty Then
                    ThisItem.ImageIndex = 3
                Else
                    ThisItem.ImageIndex = 9
                End If
            Case XpressOutputTypes.Feature
                If (mRuleSelection And OutputRuleType.RuleType.Features) <> OutputRuleType.RuleType.Features Then Exit Sub
                ThisItem.Font = New Font(lvwOutputRules.Font, FontStyle.Regular)
                If Formula <> String.Empty Then
                    ThisItem.ImageIndex = 4
                Else
                    ThisItem.ImageIndex = 10
                End If
            Case XpressOutputTypes.Custom_Property
                If (mRuleSelection And OutputRuleType.RuleType.CustomProperties) <> OutputRuleType.RuleType.CustomProperties Then Exit Sub
                ThisItem.Font = New Font(lvwOutputRules.Font, FontStyle.Italic)
                If Formula <> String.Empty Then
                    ThisItem.ImageIndex = 5
                Else
                    ThisItem.ImageIndex = 11
                End If
        End Select

        ' The indent comes from the node depth, so the flat list still shows the tree's nesting.
        ThisItem.Text = IndentText & LineToAdd.FieldName
        '
        ' View Style Detailed
        '
        For intCounter = 1 To 9
            ThisItem.SubItems.Add("")
        Next
        Try
            ThisItem.SubItems.Item(1).Text = LineToAdd.FileName
        Catch ex As Exception
            ThisItem.SubItems.Add(LineToAdd.FileName)
        End Try
        Try
            ThisItem.SubItems.Item(2).Text = LocalizationHelper.GetOutputLocalizedFromEnum(LineToAdd.Type)
        Catch ex As Exception
            ThisItem.SubItems.Add(LocalizationHelper.GetOutputLocalizedFromEnum(LineToAdd.Type))
        End Try
        Try
            If LineToAdd.Formula <> "" Then
                ThisItem.SubItems.Item(3).Text = LineToAdd.Result
            Else
                ThisItem.SubItems.Item(3).Text = LineToAdd.Result
            End If
        Catch ex As Exception
            Try
                If LineToAdd.Formula <> "" Then
                    ThisItem.SubItems.Add(LineToAdd.Result)
                Else
                    ThisItem.SubItems.Add(LineToAdd.Result)
                End If
            Catch ex1 As Exception
                Try
                    ThisItem.SubItems.Item(3).Text = LineToAdd.Result
                Catch ex2 As Exception
                    ThisItem.SubItems.Add(LineToAdd.Result)
                End Try
            End Try
        End Try
        Try
            ThisItem.SubItems.Item(4).Text = LineToAdd.Formula
        Catch ex As Exception
            ThisItem.SubItems.Add(LineToAdd.Formula)
        End Try
        Try
            ThisItem.SubItems.Item(5).Text = LineToAdd.FieldName
        Catch ex As Exception
            ThisItem.SubItems.Add(LineToAdd.FieldName)
        End Try
        Try
            ThisItem.SubItems.Item(6).Text = LineToAdd.FullPath
        Catch ex As Exception
            ThisItem.SubItems.Add(LineToAdd.FullPath)
        End Try

        Try
            ' Index text is the node's NodeID. Because the suffixes b, d, f, p and z sort in the
            ' order the rows are built, ordinal order on this text keeps a model's rows ahead of
            ' its child models.
            ThisItem.SubItems.Item(7).Text = IndexText
        Catch ex As Exception
            ThisItem.SubItems.Add(IndexText)
        End Try
        Try
            ThisItem.SubItems.Item(8).Text = LineToAdd.Parent
        Catch ex As Exception
            ThisItem.SubItems.Add(LineToAdd.Parent)
        End Try
        Try
            ThisItem.SubItems.Item(9).Text = LineToAdd.Comment
        Catch ex As Exception
            ThisItem.SubItems.Add(LineToAdd.Comment)
        End Try


        'Always Add this item
        list.Add(ThisItem)

    End Sub

    ''' <summary>
    ''' Adds a ModelDetail node under ParentNode, with its image chosen by whether a formula exists.
    ''' Returns True only when the formula is non-blank after trimming.
    ''' </summary>
    Private Function AddNodeToTree(ByVal ParentNode As TreeNode, ByVal NodeText As String, ByVal FormulaText As String, ByVal CompletedRuleImageIndex As Integer, ByVal MissingRuleImageIndex As Integer, ByVal FieldType As XpressOutputTypes, ByVal ModelName As String, ByVal NodeID As String, ByVal FullPath As String, ByVal FieldName As String) As Boolean
        'Add the node to the tree based on inputs
        'Should return true if the part is created with a rule; false otherwise
        Dim newNode As TreeNode
        Dim NodeDetailTag As NodeTag = Nothing

        NodeDetailTag.FullPath = FullPath
        NodeDetailTag.FieldType = FieldType
        NodeDetailTag.AssemblyType = ModelName
        NodeDetailTag.NodeType = ItemType.ModelDetail
        NodeDetailTag.Formula = FormulaText
        NodeDetailTag.NodeID = NodeID
        NodeDetailTag.FieldName = FieldName

        newNode = New TreeNode(NodeText)
        newNode.ToolTipText = FullPath
        newNode.Tag = NodeDetailTag

        ' In Visual Basic, <> treats Nothing as an empty string, so a Nothing formula gets the
        ' missing image. A whitespace-only formula gets the completed image but returns False.
        If FormulaText <> String.Empty Then
            newNode.ImageIndex = CompletedRuleImageIndex
            newNode.SelectedImageIndex = CompletedRuleImageIndex
        Else
            newNode.ImageIndex = MissingRuleImageIndex
            newNode.SelectedImageIndex = MissingRuleImageIndex
        End If

        ParentNode.Nodes.Add(newNode)

        If FormulaText Is Nothing Then FormulaText = ""
        If FormulaText.Trim <> "" Then
            AddNodeToTree = True
        Else
            AddNodeToTree = False
        End If

    End Function

#End Region

    ''' <summary>
    ''' Setting Checked raises AfterCheck for each node. With CheckedParentChecksChildren on, that
    ''' handler cascades again, so subtrees are set more than once, to the same value, and each node
    ''' raises ItemCheckedChanged.
    ''' </summary>
    Public Sub CheckAll()

        Dim nodeContinue As TreeNode

        For Each nodeContinue In tvwModels.Nodes
            nodeContinue.Checked = True
            CheckAllChildren(nodeContinue)
        Next
    End Sub

    Public Sub UnCheckAll()

        Dim nodeContinue As TreeNode

        For Each nodeContinue In tvwModels.Nodes
            nodeContinue.Checked = False
            UncheckAllChildren(nodeContinue)
        Next
    End Sub

    Public Sub CheckAllChildren(ByVal NodeIn As TreeNode)

        Dim nodeContinue As TreeNode

        For Each nodeContinue In NodeIn.Nodes
            nodeContinue.Checked = True
            CheckAllChildren(nodeContinue)
        Next
    End Sub

    Public Sub UncheckAllChildren(ByVal NodeIn As TreeNode)

        Dim nodeContinue As TreeNode

        For Each nodeContinue In NodeIn.Nodes
            nodeContinue.Checked = False
            UncheckAllChildren(nodeContinue)
        Next
    End Sub

    ''' <summary>
    ''' Sets descendants depth first, with children before their parent. Each assignment raises
    ''' AfterCheck for that node.
    ''' </summary>
    Public Sub SetChildrenState(ByVal Node As TreeNode, ByVal CheckState As Boolean)
        Dim treenode As TreeNode
        For Each treenode In Node.Nodes
            SetChildrenState(treenode, CheckState)
            treenode.Checked = CheckState
        Next
    End Sub

    ''' <summary>
    ''' Selecting the first root raises AfterSelect, which reports SelectedItemChanged only if that
    ''' root is tagged.
    ''' </summary>
    Public Sub SelectFirstNode()
        If tvwModels.Nodes.Count > 0 Then
            tvwModels.SelectedNode = tvwModels.Nodes.Item(0)
        End If
    End Sub

    ''' <summary>
    ''' Reports a check change on a tagged node and then, unless Ctrl is held, copies the new state
    ''' to all of its descendants.
    ''' </summary>
    Private Sub tvwModels_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwModels.AfterCheck
        Dim tag As NodeTag

        If (e.Node IsNot Nothing) AndAlso (e.Node.Tag IsNot Nothing) Then
            tag = CType(e.Node.Tag, NodeTag)

            'Tell the rest of the world if the user checked/unchecked this project
            RaiseEvent ItemCheckedChanged(Me, New ModelTreeViewEventArgs(New ModelNode(e.Node)))

            ' Holding Ctrl while checking changes only this node.
            If Not boolControlDown AndAlso mCheckedParentChecksChildren Then
                SetChildrenState(e.Node, e.Node.Checked)
            End If
        End If

    End Sub

    Private Sub tvwModels_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwModels.AfterSelect
        If (e.Node IsNot Nothing) AndAlso (e.Node.Tag IsNot Nothing) Then
            ' Reselecting the node the user just deselected clears the selection again.
            ' SelectedItemChanged is still raised for it.
            If mAllowDeselect AndAlso (mPreviouslySelectedNode Is e.Node) Then
                tvwModels.SelectedNode = Nothing
            End If

            Dim tag As NodeTag = CType(e.Node.Tag, NodeTag)
            RaiseEvent SelectedItemChanged(Me, New ModelTreeViewEventArgs(New ModelNode(e.Node)))
        End If

    End Sub

    ''' <summary>
    ''' Replaces the placeholder with real children the first time the node expands. Later expands
    ''' see a tagged first child and do nothing.
    ''' </summary>
    Private Sub tvwModels_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwModels.BeforeExpand
        'populate child nodes on demand
        If mPopulateOnDemand Then
            If e.Node.Nodes(0).Tag Is Nothing Then
                tvwModels.BeginUpdate()
                e.Node.Nodes.Clear()
                ' An empty Level makes child IDs start with ".z0001". An empty project skips the
                ' detail, so the Nothing list is never used. The parent path comes from FullPath
                ' and so uses PathSeparator.
                PopulateNodeByAssembly(e.Node, "", "", Nothing, e.Node.FullPath)
                tvwModels.EndUpdate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' With AllowDeselect, clicking the selected node clears the selection and remembers the node.
    ''' Clicking it again forgets it.
    ''' </summary>
    Private Sub tvwModels_Click(sender As Object, e As MouseEventArgs) Handles tvwModels.MouseClick
        If Not mAllowDeselect Then Return

        Dim controlPoint As Point = Me.PointToScreen(New Point(e.X, e.Y))
        controlPoint = tvwModels.PointToClient(controlPoint)
        Dim node As TreeNode = tvwModels.GetNodeAt(controlPoint)

        ' Only single clicks are handled here; double clicks go to tvwModels_DoubleClick.
        Select Case e.Clicks
            Case 1
                ' The second click on the node just deselected only forgets it, and returns
                ' without touching the selection here.
                If (mPreviouslySelectedNode IsNot Nothing) AndAlso (mPreviouslySelectedNode Is node) Then
                    mPreviouslySelectedNode = Nothing
                    Return
                End If

                If (SelectedNode IsNot Nothing) Then
                    If (node Is SelectedNode.Node) Then
                        mPreviouslySelectedNode = SelectedNode.Node
                        tvwModels.SelectedNode = Nothing
                        Me.Invalidate(True)
                    Else
                        mPreviouslySelectedNode = Nothing
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Without AllowDeselect the current selection is reported even when it is Nothing. With it, a
    ''' double-click on the node the first click deselected reselects that node before reporting.
    ''' </summary>
    Private Sub tvwModels_DoubleClick(sender As Object, e As MouseEventArgs) Handles tvwModels.MouseDoubleClick
        If Not mAllowDeselect Then
            RaiseEvent ItemDoubleClicked(Me, New ModelTreeViewEventArgs(SelectedNode))
            Return
        End If

        Dim controlPoint As Point = Me.PointToScreen(New Point(e.X, e.Y))
        controlPoint = tvwModels.PointToClient(controlPoint)
        Dim node As TreeNode = tvwModels.GetNodeAt(controlPoint)

        ' The first click of the double-click has already cleared the selection, so the remembered
        ' node is restored first to give SelectedNode a value.
        If mPreviouslySelectedNode IsNot Nothing AndAlso node Is mPreviouslySelectedNode Then
            Dim selectedModel As TreeNode = mPreviouslySelectedNode
            mPreviouslySelectedNode = Nothing
            tvwModels.SelectedNode = selectedModel
            RaiseEvent ItemDoubleClicked(Me, New ModelTreeViewEventArgs(SelectedNode))
        ElseIf SelectedNode IsNot Nothing Then
            RaiseEvent ItemDoubleClicked(Me, New ModelTreeViewEventArgs(SelectedNode))
        End If

    End Sub

    Private Sub ModelTreeView_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.Control Then boolControlDown = True
    End Sub

    Private Sub ModelTreeView_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        boolControlDown = False
    End Sub

    ''' <summary>
    ''' Maps the click to a list item. The selection toggling for ordinary clicks is handled in
    ''' lvwOutputRules_SelectedIndexChanged.
    ''' </summary>
    Private Sub lvwOutputRules_Click(sender As Object, e As MouseEventArgs) Handles lvwOutputRules.MouseClick
        Dim controlPoint As Point = Me.PointToScreen(New Point(e.X, e.Y))
        controlPoint = lvwOutputRules.PointToClient(controlPoint)
        Dim item As ListViewItem = lvwOutputRules.GetItemAt(controlPoint.X, controlPoint.Y)

        Select Case e.Clicks
            Case 7
                If (mPreviouslySelectedListItem Is Nothing) Then
                    mPreviouslySelectedListItem = item
                    Return
                Else
                    mPreviouslySelectedListItem = Nothing
                    If (lvwOutputRules.SelectedItems.Count > 0) Then lvwOutputRules.SelectedItems(0).Selected = False
                End If
        End Select

    End Sub

    ''' <summary>
    ''' A double-click on the item just remembered reselects it, then reports SelectedListItem.
    ''' Otherwise the current selection is reported only if there is one.
    ''' </summary>
    Private Sub lvwOutputRules_DoubleClick(sender As Object, e As MouseEventArgs) Handles lvwOutputRules.MouseDoubleClick
        Dim controlPoint As Point = Me.PointToScreen(New Point(e.X, e.Y))
        controlPoint = lvwOutputRules.PointToClient(controlPoint)
        Dim item As ListViewItem = lvwOutputRules.GetItemAt(controlPoint.X, controlPoint.Y)

        If (mPreviouslySelectedListItem IsNot Nothing) AndAlso (item Is mPreviouslySelectedListItem) Then
            Dim selected As ListViewItem = mPreviouslySelectedListItem
            mPreviouslySelectedListItem = Nothing
            item.Selected = True
            RaiseEvent ListItemDoubleClicked(Me, New ModelListViewEventArgs(SelectedListItem))
        Else
            If Not (SelectedListItem Is Nothing) Then
                RaiseEvent ListItemDoubleClicked(Me, New ModelListViewEventArgs(SelectedListItem))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Without Ctrl, the first change remembers the selected item. The next change deselects that
    ''' item if it is again the only one selected, then forgets it. Ctrl clears the memory.
    ''' </summary>
    Private Sub lvwOutputRules_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvwOutputRules.SelectedIndexChanged
        If SelectedListItem IsNot Nothing Then
            If (Control.ModifierKeys And Keys.Control) <> Keys.Control Then
                If (mPreviouslySelectedListItem Is Nothing) Then
                    mPreviouslySelectedListItem = SelectedListItem
                Else
                    If mPreviouslySelectedListItem Is SelectedListItem Then
                        ' Deselecting here raises SelectedIndexChanged again, re-entering this
                        ' handler with no selection.
                        If (lvwOutputRules.SelectedItems.Count = 1) Then lvwOutputRules.SelectedItems(0).Selected = False
                    End If
                    mPreviouslySelectedListItem = Nothing
                End If
            Else
                mPreviouslySelectedListItem = Nothing
            End If
        End If
        ' Raised on every change, including when the selection becomes empty, in which case the
        ' item is Nothing.
        RaiseEvent SelectedListItemChanged(Me, New ModelListViewEventArgs(SelectedListItem))
    End Sub

End Class
