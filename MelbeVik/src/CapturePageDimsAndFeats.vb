' A user control that lists captured part features and dimensions in a tree and edits the name and
' model address of one item at a time. An item is picked either by clicking a tree node or by the
' host passing a SolidWorks object to a SetCurrent overload. Every path ends in a SetCurrentCore
' overload, which fills the name, address and type fields and chooses the edit state. Text changes
' then run ValidateCommit, which gates the Add/Update button against the original name and
' address. COM lookups and the actual add, update and remove work go to the host through events.
' Initialize must run before any node is added, because node images come from the shared image
' list.
Imports System.Runtime.InteropServices

Public Class CapturePageDimsAndFeats

    ''' <summary>
    ''' Width in pixels of the error icon; it is used to widen the name box's right margin so the
    ''' icon has room.
    ''' </summary>
    Private Const VALIDATION_ICON_SIZE As Integer = 16
    ''' <summary>
    ''' Marker stored as the selection type for dimensions, so IsDimensionType can tell them apart
    ''' from feature type names returned by GetTypeName.
    ''' </summary>
    Private Const DIMENSION_TYPE_NAME As String = "@\DIM"
    ''' <summary>
    ''' The handler fills the ByRef feature with the model object for the address, or leaves it
    ''' Nothing when none is found; the SetCurrent overloads that raise this release what comes
    ''' back.
    ''' </summary>
    Public Delegate Sub RequestSolidWorksFeatureEventHandler(ByVal featureAddress As String, ByVal setSelection As Boolean, ByRef feature As SolidWorks.Interop.sldworks.Feature)
    Public Delegate Sub RequestSolidWorksDimensionEventHandler(ByVal dimensionAddress As String, ByVal setSelection As Boolean, ByRef dimension As SolidWorks.Interop.sldworks.Dimension)
    Public Event RequestSolidWorksFeature As RequestSolidWorksFeatureEventHandler
    Public Event RequestSolidWorksDimension As RequestSolidWorksDimensionEventHandler
    Public Event AddButtonClicked As EventHandler
    Public Event UpdateButtonClicked As EventHandler
    ''' <summary>
    ''' Removal events carry no item in their arguments; the current item is exposed through
    ''' SelectedFeature and SelectedDimension.
    ''' </summary>
    Public Event FeatureRemove As EventHandler
    Public Event DimensionRemove As EventHandler

    ''' <summary>
    ''' True until SetSelectionType collapses an open second panel; False records that this code hid
    ''' it, so a later feature selection can reopen it.
    ''' </summary>
    Private mWasCollapsed As Boolean = True
    Private mCommonImageList As ImageList
    Private mNameTextNormalMargin As Padding
    Private mNameTextErrorMargin As Padding

    ''' <summary>
    ''' Baseline values from the last selection; ValidateCommit compares the text boxes against them
    ''' to tell whether anything was changed.
    ''' </summary>
    Private mOriginalName As String
    Private mOriginalAddress As String
    ''' <summary>
    ''' One of None, Adding, EditingCaptured or FixingCaptured; it decides the button caption,
    ''' whether a click raises add or update, and how SolidWorks picks are handled.
    ''' </summary>
    Private mEditState As FeatsAndDimsEditState = FeatsAndDimsEditState.None
    Private mSelectionTypeName As String
    Private mSelectedDimension As PartInformation.DriveDimension
    Private mSelectedFeature As PartInformation.DriveFeature

    ''' <summary>
    ''' Root nodes rebuilt by Clear; the mouse handlers find them by their Name, while BeginRemove
    ''' compares by reference.
    ''' </summary>
    Private mDimensionsNode As TreeNode
    Private mFeaturesNode As TreeNode

    Public Sub New()
        InitializeComponent()
        mNameTextNormalMargin = NameText.Margin
        mNameTextErrorMargin = mNameTextNormalMargin
        ' The error margin is the normal margin with the right side widened by the icon size plus
        ' the provider's padding; for example, with padding 3 the right margin becomes 19.
        mNameTextErrorMargin.Right = VALIDATION_ICON_SIZE + ValidationProvider.GetIconPadding(NameText)
    End Sub

    Public Sub Initialize(imageList As ImageList)
        ' Clear builds the roots before ClearCurrent resets the editor, and the image list must be
        ' set first because node images are looked up in it.
        mCommonImageList = imageList
        FeaturesAndDimensionsTree.ImageList = imageList
        Clear()
        ClearCurrent(True)
    End Sub

    Private Sub RemoveDimensionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveDimensionToolStripMenuItem.Click
        Dim selectedNode As TreeNode = FeaturesAndDimensionsTree.SelectedNode
        BeginRemoveDimension(selectedNode)
    End Sub

    Private Sub RemoveFeatureToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveFeatureToolStripMenuItem.Click
        Dim selectedNode As TreeNode = FeaturesAndDimensionsTree.SelectedNode
        BeginRemoveFeature(selectedNode)
    End Sub

    Private Sub FeaturesAndDimensionsTree_KeyDown(sender As Object, e As KeyEventArgs) Handles FeaturesAndDimensionsTree.KeyDown
        If e.KeyCode = Keys.Delete Then
            Dim selectedNode As TreeNode = FeaturesAndDimensionsTree.SelectedNode
            BeginRemove(selectedNode)
        End If
    End Sub

    Private Sub FeaturesAndDimensionsTree_MouseUp(sender As Object, e As MouseEventArgs) Handles FeaturesAndDimensionsTree.MouseUp
        ' A right click also moves the selection to the node under the cursor, or to Nothing on
        ' empty space; only child nodes get a context menu, and the menu is chosen by the name of
        ' the parent.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim node As TreeNode = FeaturesAndDimensionsTree.GetNodeAt(e.Location)
            FeaturesAndDimensionsTree.SelectedNode = node
            If node IsNot Nothing AndAlso node.Parent IsNot Nothing Then
                If node.Parent.Name.Equals("Dimensions", StringComparison.OrdinalIgnoreCase) Then
                    DimensionContextMenu.Show(FeaturesAndDimensionsTree, e.Location)
                ElseIf node.Parent.Name.Equals("Features", StringComparison.OrdinalIgnoreCase) Then
                    FeatureContextMenu.Show(FeaturesAndDimensionsTree, e.Location)
                End If
            End If
        End If
    End Sub

    Private Sub FeaturesAndDimensionsTree_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles FeaturesAndDimensionsTree.NodeMouseClick
        FeaturesAndDimensionsTree.SelectedNode = e.Node
        ' Clicking a root node resets the editor; clicking a child records its ParameterName as
        ' the original address and loads it, which asks the host to select it in the model.
        If e.Node.Parent Is Nothing Then
            ClearCurrent(True)
        ElseIf e.Node.Parent.Name.Equals("Dimensions", StringComparison.OrdinalIgnoreCase) Then
            ' DirectCast assumes the tag type matches the parent, which holds because
            ' AddDimensionNode and AddFeatureNode create the tags.
            Dim tag As DimensionNodeTag = DirectCast(e.Node.Tag, DimensionNodeTag)
            Dim dwDimension As PartInformation.DriveDimension = tag.Dimension
            mOriginalAddress = dwDimension.ParameterName
            SetCurrent(dwDimension)
        ElseIf e.Node.Parent.Name.Equals("Features", StringComparison.OrdinalIgnoreCase) Then
            Dim tag As FeatureNodeTag = DirectCast(e.Node.Tag, FeatureNodeTag)
            Dim dwFeature As PartInformation.DriveFeature = tag.Feature
            mOriginalAddress = dwFeature.ParameterName
            SetCurrent(dwFeature)
        End If
    End Sub

    Private Sub NameOrAddress_TextChanged(sender As Object, e As EventArgs) Handles NameText.TextChanged, AddressText.TextChanged
        ValidateCommit()
    End Sub

    Private Sub AddUpdateButton_Click(sender As Object, e As EventArgs) Handles AddUpdateButton.Click
        ' The node and the type are read before the events are raised, so the node update below
        ' uses the selection as it stood when the button was pressed.
        Dim selectedNode As TreeNode = FeaturesAndDimensionsTree.SelectedNode
        Dim selectionTypeName As String = mSelectionTypeName
        If mEditState = FeatsAndDimsEditState.Adding Then
            RaiseEvent AddButtonClicked(Me, e)
        Else
            ' In any state other than Adding, the selected node must be non-null; its text is
            ' rebuilt from the object in its tag and marked not missing, then the missing-item
            ' link is recounted.
            RaiseEvent UpdateButtonClicked(Me, e)
            If IsDimensionType(selectionTypeName) Then
                UpdateDimensionNode(selectedNode, DirectCast(selectedNode.Tag, DimensionNodeTag).Dimension, False)
            Else
                UpdateFeatureNode(selectedNode, DirectCast(selectedNode.Tag, FeatureNodeTag).Feature, False)
            End If
            UpdateMissingDimensionsAndFeatures()
        End If
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ClearCurrent(True)
    End Sub

    Private Sub RemoveButton_Click(sender As Object, e As EventArgs) Handles RemoveButton.Click
        Dim selectedNode As TreeNode = FeaturesAndDimensionsTree.SelectedNode
        BeginRemove(selectedNode)
    End Sub

    Private Sub MissingDimsOrFeatsLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles MissingDimsOrFeatsLink.LinkClicked

    End Sub

    Private Sub NoDimsOrFeatsLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles NoDimsOrFeatsLink.LinkClicked

    End Sub

    Private Sub Instant3DLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles Instant3DLink.LinkClicked

    End Sub

#Region "Property Accessors"

    Public ReadOnly Property SelectionType As String
        Get
            Return mSelectionTypeName
        End Get
    End Property

    Public ReadOnly Property EditState As FeatsAndDimsEditState
        Get
            Return mEditState
        End Get
    End Property

    Public ReadOnly Property SelectedFeature As PartInformation.DriveFeature
        Get
            Return mSelectedFeature
        End Get
    End Property

    Public ReadOnly Property SelectedDimension As PartInformation.DriveDimension
        Get
            Return mSelectedDimension
        End Get
    End Property

#End Region

#Region "Node Accessors"

    Public ReadOnly Property FeaturesNode As TreeNode
        Get
            Return mFeaturesNode
        End Get
    End Property

    Public ReadOnly Property DimensionsNode As TreeNode
        Get
            Return mDimensionsNode
        End Get
    End Property

#End Region

    Public Sub Clear()
        FeaturesAndDimensionsTree.Nodes.Clear()
        ' Both roots are recreated on every call, so nodes from earlier loads are dropped and the
        ' mFeaturesNode and mDimensionsNode references change.
        mFeaturesNode = New TreeNode(Strings.ctlCaptureModel_FeaturesRootNodeText)
        mFeaturesNode.Name = "Features"
        mFeaturesNode.ImageKey = "Folder"
        mFeaturesNode.SelectedImageKey = "Folder"
        mFeaturesNode.Expand()
        FeaturesAndDimensionsTree.Nodes.Add(mFeaturesNode)
        mDimensionsNode = New TreeNode(Strings.ctlCaptureModel_DimensionsRootNodeText)
        mDimensionsNode.Name = "Dimensions"
        mDimensionsNode.ImageKey = "Folder"
        mDimensionsNode.SelectedImageKey = "Folder"
        mDimensionsNode.Expand()
        FeaturesAndDimensionsTree.Nodes.Add(mDimensionsNode)
    End Sub

    ''' <summary>
    ''' Needs Clear to have run so the features root exists; the tag is created first because
    ''' UpdateFeatureNode writes into it.
    ''' </summary>
    Public Sub AddFeatureNode(feature As PartInformation.DriveFeature, isMissing As Boolean)
        Dim node As TreeNode = New TreeNode
        node.Tag = New FeatureNodeTag
        UpdateFeatureNode(node, feature, isMissing)
        mFeaturesNode.Nodes.Add(node)
        mFeaturesNode.Expand()
    End Sub

    Public Sub AddDimensionNode(dimension As PartInformation.DriveDimension, isMissing As Boolean)
        Dim node As TreeNode = New TreeNode
        node.Tag = New DimensionNodeTag
        UpdateDimensionNode(node, dimension, isMissing)
        mDimensionsNode.Nodes.Add(node)
        mDimensionsNode.Expand()
    End Sub

    Public Sub ClearCurrent(force As Boolean)
        ' The address box is first put back to the original address; in FixingCaptured without
        ' force this is the only effect, which undoes an address picked for a missing item.
        AddressText.Text = mOriginalAddress
        If force OrElse mEditState <> FeatsAndDimsEditState.FixingCaptured Then
            FeaturesAndDimensionsTree.SelectedNode = Nothing
            AddUpdateButton.Text = Strings.ctlCaptureModel_FeatsDimsAddButton_Add
            AddUpdateButton.Enabled = False
            SetName("")
            SetAddress("")
            ' The original address is cleared after SetAddress, so the TextChanged validation that
            ' runs in between still sees the old baseline.
            mOriginalAddress = ""
            SetSelectionType(Nothing)
            mEditState = FeatsAndDimsEditState.None
        End If
    End Sub

    Public Sub SetCurrent(feature As PartInformation.DriveFeature)

        Dim swFeature As SolidWorks.Interop.sldworks.Feature = Nothing
        ' setSelection is passed as True; if the handler finds nothing, swFeature stays Nothing
        ' and SetCurrentCore takes the fixing path for a missing feature.
        RaiseEvent RequestSolidWorksFeature(feature.ParameterName, True, swFeature)
        Try
            SetCurrentCore(feature, swFeature)
        Finally
            If swFeature IsNot Nothing Then
                Marshal.ReleaseComObject(swFeature)
            End If
        End Try

    End Sub

    Public Sub SetCurrent(dimension As PartInformation.DriveDimension)
        Dim swDimension As SolidWorks.Interop.sldworks.Dimension = Nothing
        RaiseEvent RequestSolidWorksDimension(dimension.ParameterName, True, swDimension)
        Try
            SetCurrentCore(dimension, swDimension, dimension.ParameterName)
        Finally
            If swDimension IsNot Nothing Then
                Marshal.ReleaseComObject(swDimension)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Called with a feature picked in SolidWorks; swFeature is not released here, so the caller
    ''' keeps ownership of it.
    ''' </summary>
    Public Sub SetCurrent(feature As SolidWorks.Interop.sldworks.Feature)

        If mEditState = FeatsAndDimsEditState.FixingCaptured Then
            ' While fixing a missing feature, a picked feature only supplies the new address; a
            ' picked feature is ignored while fixing a dimension.
            If Not IsDimensionType(mSelectionTypeName) Then
                AddressText.Text = feature.Name
            End If
        Else
            Dim featureName As String = feature.Name
            Dim dwFeature As PartInformation.DriveFeature = Nothing
            If mFeaturesNode IsNot Nothing Then
                For Each node As TreeNode In mFeaturesNode.Nodes
                    Dim tag As FeatureNodeTag = DirectCast(node.Tag, FeatureNodeTag)
                    ' Tree lookup is by the SolidWorks feature name against ParameterName,
                    ' ignoring case; with no match dwFeature stays Nothing, which leads to the
                    ' Adding path.
                    If String.Equals(featureName, tag.Feature.ParameterName, StringComparison.OrdinalIgnoreCase) Then
                        FeaturesAndDimensionsTree.SelectedNode = node
                        dwFeature = tag.Feature
                        Exit For
                    End If
                Next
            End If
            SetCurrentCore(dwFeature, feature)
        End If
    End Sub

    Public Sub SetCurrent(dimension As SolidWorks.Interop.sldworks.Dimension, dimensionAddress As String)
        If mEditState = FeatsAndDimsEditState.FixingCaptured Then
            ' Mirror of the feature overload: while fixing a dimension, a picked dimension only
            ' replaces the address.
            If IsDimensionType(mSelectionTypeName) Then
                AddressText.Text = dimensionAddress
            End If
        Else
            Dim dwDimension As PartInformation.DriveDimension = Nothing
            For Each node As TreeNode In mDimensionsNode.Nodes
                Dim tag As DimensionNodeTag = DirectCast(node.Tag, DimensionNodeTag)
                ' This loop needs the dimensions root to exist, so Clear must have been called
                ' first.
                If String.Equals(dimensionAddress, tag.Dimension.ParameterName, StringComparison.OrdinalIgnoreCase) Then
                    FeaturesAndDimensionsTree.SelectedNode = node
                    dwDimension = tag.Dimension
                    Exit For
                End If
            Next
            SetCurrentCore(dwDimension, dimension, dimensionAddress)
        End If
    End Sub

#Region "Internal"

    Private Sub ValidateCommit()
        Dim validationResult As ValidationResult = IsNameValid(NameText.Text)
        Dim validationMessage As String = Nothing
        Select Case validationResult
            Case ValidationResult.Empty
                ' An empty name gives an error only when an address is present, so a blank editor
                ' shows no message; in that case the button's enabled state is left as it was.
                If AddressText.Text.Length > 0 Then
                    validationMessage = Strings.FeatureManager_BlankName
                End If
            Case ValidationResult.InvalidCharacters, ValidationResult.WhiteSpace
                validationMessage = Strings.FeatureManager_Name_Has_Invalid_Characters
            Case ValidationResult.TooLong
                validationMessage = Strings.FeatureManager_Name_Too_Long
            Case ValidationResult.Valid
                ' While fixing, only the address can change, so the button is enabled when the
                ' address differs from the original, whatever the name is.
                If mEditState = FeatsAndDimsEditState.FixingCaptured Then
                    AddUpdateButton.Enabled = Not String.Equals(AddressText.Text, mOriginalAddress, StringComparison.Ordinal)
                ElseIf String.Equals(NameText.Text, mOriginalName, StringComparison.Ordinal) AndAlso
                    String.Equals(AddressText.Text, mOriginalAddress, StringComparison.Ordinal) Then
                    AddUpdateButton.Enabled = False
                ElseIf NameExists(NameText.Text) AndAlso mEditState = FeatsAndDimsEditState.Adding Then
                    AddUpdateButton.Enabled = False
                    validationMessage = Strings.ctlCaptureModel_NameAlreadyUsed
                Else
                    AddUpdateButton.Enabled = True
                End If
        End Select
        ' Any message disables the button and swaps to the wider margin so the icon fits; no
        ' message restores the normal margin.
        If Not String.IsNullOrEmpty(validationMessage) Then
            AddUpdateButton.Enabled = False
            ValidationProvider.SetError(NameText, validationMessage)
            NameText.Margin = mNameTextErrorMargin
        Else
            NameText.Margin = mNameTextNormalMargin
            ValidationProvider.SetError(NameText, Nothing)
        End If
        ' An enabled button always clears the error, so a valid state never shows a stale icon.
        If AddUpdateButton.Enabled Then
            NameText.Margin = mNameTextNormalMargin
            ValidationProvider.SetError(NameText, Nothing)
        End If
    End Sub

    Private Sub UpdateFeatureNode(node As TreeNode, feature As PartInformation.DriveFeature, isMissing As Boolean)
        ' Text reads "PrettyName (ParameterName)", for example "Hole Depth (D1)".
        node.Text = String.Format("{0} ({1})", feature.PrettyName, feature.ParameterName)
        node.ImageKey = GetFeatureImageKeyWithEnsure(feature.Type)
        node.SelectedImageKey = node.ImageKey
        Dim tag As FeatureNodeTag = DirectCast(node.Tag, FeatureNodeTag)
        tag.Feature = feature
        tag.IsMissing = isMissing
        ' Missing items, those the host could not find in the model, are drawn in red and are
        ' counted by UpdateMissingDimensionsAndFeatures.
        If isMissing Then
            node.ForeColor = Color.Red
        Else
            node.ForeColor = Color.Black
        End If
    End Sub

    Private Sub UpdateDimensionNode(node As TreeNode, dimension As PartInformation.DriveDimension, isMissing As Boolean)
        node.Text = String.Format("{0} ({1})", dimension.PrettyName, dimension.ParameterName)
        node.ImageKey = "Dimension"
        node.SelectedImageKey = "Dimension"
        Dim tag As DimensionNodeTag = DirectCast(node.Tag, DimensionNodeTag)
        tag.Dimension = dimension
        tag.IsMissing = isMissing
        If isMissing Then
            node.ForeColor = Color.Red
        Else
            node.ForeColor = Color.Black
        End If
    End Sub

    Private Sub BeginRemove(node As TreeNode)
        If node IsNot Nothing AndAlso node.Parent IsNot Nothing Then
            ' Parents are compared by reference, so root nodes and an empty selection are ignored.
            If node.Parent Is mDimensionsNode Then
                BeginRemoveDimension(node)
            ElseIf node.Parent Is mFeaturesNode Then
                BeginRemoveFeature(node)
            End If
        End If
    End Sub

    Private Sub BeginRemoveFeature(node As TreeNode)
        ' The handler runs first and the editor is reset afterward; the tree node itself is not
        ' touched here.
        RaiseEvent FeatureRemove(Me, EventArgs.Empty)
        ClearCurrent(True)
    End Sub

    Private Sub BeginRemoveDimension(node As TreeNode)
        RaiseEvent DimensionRemove(Me, EventArgs.Empty)
        ClearCurrent(True)
    End Sub

    ''' <summary>
    ''' True for names of letters followed by trailing digits, such as "Fillet3": the last char '3'
    ''' is a digit, and scanning back reaches 't', a letter. "Cut_3" gives False because '_' is not
    ''' a letter, "Sketch" gives False because it does not end in a digit, and "12" gives False
    ''' because the loop finds no non-digit.
    ''' </summary>
    Private Function IsDefaultFeatureName(name As String) As Boolean
        If name Is Nothing OrElse name.Length < 2 Then
            Return False
        End If
        Dim finalChar As Char = name(name.Length - 1)
        If Char.IsDigit(finalChar) Then
            For i As Integer = name.Length - 1 To 0 Step -1
                Dim current As Char = name(i)
                If Not Char.IsDigit(current) Then
                    If Char.IsLetter(current) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Expects a non-null name; "D12" and "RD3" give True, while "D" alone gives False because an
    ''' empty remainder does not parse, and "Depth" gives False because "epth" does not parse.
    ''' </summary>
    Private Function IsDefaultDimensionName(name As String) As Boolean
        If name.StartsWith("D") AndAlso
            Integer.TryParse(name.Substring(1), Nothing) Then
            Return True
        ElseIf name.StartsWith("RD") AndAlso
            Integer.TryParse(name.Substring(2), Nothing) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' At least one argument must be non-null; swFeature Nothing means the captured feature was not
    ''' found in the model, so stored data fills the editor for fixing.
    ''' </summary>
    Private Sub SetCurrentCore(dwFeature As PartInformation.DriveFeature, swFeature As SolidWorks.Interop.sldworks.Feature)
        mSelectedFeature = dwFeature
        mSelectedDimension = Nothing
        If swFeature Is Nothing Then
            SetAddress(dwFeature.ParameterName)
            SetName(dwFeature.PrettyName)
            SetSelectionType(dwFeature.Type)
            AddUpdateButton.Text = Strings.ctlCaptureModel_FeatsDimsAddButton_Update
            mEditState = FeatsAndDimsEditState.FixingCaptured
        Else
            Dim address As String = swFeature.Name
            Dim typeName As String = swFeature.GetTypeName
            SetSelectionType(typeName)
            SetAddress(address)
            ' SetName("") resets the original name before any prefill, so a prefilled name counts
            ' as a change and can enable Add.
            SetName("")
            If dwFeature Is Nothing Then
                AddUpdateButton.Text = Strings.ctlCaptureModel_FeatsDimsAddButton_Add
                If Not IsDefaultFeatureName(address) Then
                    NameText.Text = address
                End If
                mEditState = FeatsAndDimsEditState.Adding
                RemoveButton.Enabled = False
                ' The name box is enabled explicitly because SetSelectionType disables it whenever
                ' a tree node is still selected, which can happen when no node matched.
                NameText.ReadOnly = False
                NameText.Enabled = True
            Else
                AddUpdateButton.Text = Strings.ctlCaptureModel_FeatsDimsAddButton_Update
                SetName(dwFeature.PrettyName)
                mEditState = FeatsAndDimsEditState.EditingCaptured
            End If
        End If
    End Sub

    Private Sub SetCurrentCore(dwDimension As PartInformation.DriveDimension, swDimension As SolidWorks.Interop.sldworks.Dimension, dimensionAddress As String)
        mSelectedFeature = Nothing
        mSelectedDimension = dwDimension
        If swDimension Is Nothing Then
            SetAddress(dimensionAddress)
            SetName(dwDimension.PrettyName)
            SetSelectionType(DIMENSION_TYPE_NAME)
            AddUpdateButton.Text = Strings.ctlCaptureModel_FeatsDimsAddButton_Update
            mEditState = FeatsAndDimsEditState.FixingCaptured
        Else
            SetSelectionType(DIMENSION_TYPE_NAME)
            SetAddress(dimensionAddress)
            Dim dimName As String = ""
            ' The name comes from the selected tree node's dimension, replacing
            ' mSelectedDimension; with no dimension node selected, the name is empty and the
            ' Adding path runs.
            If FeaturesAndDimensionsTree.SelectedNode IsNot Nothing AndAlso TypeOf FeaturesAndDimensionsTree.SelectedNode.Tag Is DimensionNodeTag Then
                mSelectedDimension = DirectCast(FeaturesAndDimensionsTree.SelectedNode.Tag, DimensionNodeTag).Dimension
                dimName = mSelectedDimension.PrettyName
            End If
            SetName(dimName)
            If String.IsNullOrEmpty(dimName) Then
                AddUpdateButton.Text = Strings.ctlCaptureModel_FeatsDimsAddButton_Add
                If Not IsDefaultDimensionName(swDimension.Name) Then
                    NameText.Text = swDimension.Name
                End If
                mEditState = FeatsAndDimsEditState.Adding
                RemoveButton.Enabled = False
                NameText.ReadOnly = False
                NameText.Enabled = True
            Else
                AddUpdateButton.Text = Strings.ctlCaptureModel_FeatsDimsAddButton_Update
                ' An existing dimension picked in the model goes to FixingCaptured, not
                ' EditingCaptured as a feature does, so only its address can change.
                mEditState = FeatsAndDimsEditState.FixingCaptured
            End If
        End If
        ' Validation is run explicitly because setting text to an unchanged value raises no
        ' TextChanged.
        ValidateCommit()
    End Sub

    Private Sub SetAddress(address As String)
        AddressText.Text = address
    End Sub

    Private Sub SetName(name As String)
        ' The original is set before the text, so the validation triggered by TextChanged sees the
        ' two as equal.
        mOriginalName = name
        NameText.Text = name
    End Sub

    Private Sub SetSelectionType(typeName As String)
        mSelectionTypeName = typeName
        ' The name can be typed only when no tree node is selected and a type is set, so names of
        ' items already in the tree are read-only.
        NameText.Enabled = FeaturesAndDimensionsTree.SelectedNode Is Nothing AndAlso typeName IsNot Nothing
        NameText.ReadOnly = Not NameText.Enabled
        If typeName Is Nothing Then
            CancelButton.Enabled = False
            RemoveButton.Enabled = False
            ' A Nothing type or a dimension hides the second panel; if it was open, mWasCollapsed
            ' is set to False. For example, open, then dimension, then feature: the panel is
            ' collapsed and then reopened, and the flag returns to True.
            If Not SplitPanel.Panel2Collapsed Then
                mWasCollapsed = False
                SplitPanel.Panel2Collapsed = True
            End If
            TypeImage.Image = Nothing
        Else
            If IsDimensionType(typeName) Then
                CancelButton.Enabled = True
                RemoveButton.Enabled = True
                If Not SplitPanel.Panel2Collapsed Then
                    mWasCollapsed = False
                    SplitPanel.Panel2Collapsed = True
                End If
                TypeImage.Image = mCommonImageList.Images.Item("Dimension")
            Else
                CancelButton.Enabled = True
                RemoveButton.Enabled = True
                ' The panel is reopened only when this code collapsed it, so a panel the user left
                ' collapsed stays collapsed.
                If Not mWasCollapsed Then
                    SplitPanel.Panel2Collapsed = False
                    mWasCollapsed = True
                End If
                TypeImage.Image = mCommonImageList.Images.Item(GetFeatureImageKeyWithEnsure(typeName))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks in order: empty, more than 30 chars, whitespace at the start or end, then characters.
    ''' Letters, digits, space, #, &amp;, ', -, @ and _ are allowed, so "Hole Depth" is Valid, "
    ''' Hole" is WhiteSpace and "Hole/2" is InvalidCharacters.
    ''' </summary>
    Private Function IsNameValid(name As String) As ValidationResult
        If name.Length = 0 Then
            Return ValidationResult.Empty
        ElseIf name.Length > 30 Then
            Return ValidationResult.TooLong
        ElseIf Char.IsWhiteSpace(name(0)) OrElse Char.IsWhiteSpace(name(name.Length - 1)) Then
            Return ValidationResult.WhiteSpace
        Else
            Dim testName As String = NameText.Text
            For i As Integer = 0 To testName.Length - 1
                Dim current As Char = testName(i)
                Select Case current
                    Case " "c, "#"c, "&"c, "'"c, "-"c, "@"c, "_"c
                        Continue For
                    Case Else
                        If Not Char.IsLetterOrDigit(current) Then
                            Return ValidationResult.InvalidCharacters
                        End If
                End Select
            Next
            Return ValidationResult.Valid
        End If
    End Function

    ''' <summary>
    ''' Returns the "features_16p" key, adding the resource bitmap to the shared list the first
    ''' time; if the resource is Nothing it returns "Unknown".
    ''' </summary>
    Private Function GetFeatureImageKeyWithEnsure(featureTypeName As String) As String
        Dim key As String = "features_16p"
        If mCommonImageList.Images.ContainsKey(key) = False Then
            Dim image As Bitmap = My.Resources.features_16p
            If image Is Nothing Then
                Return "Unknown"
            Else
                mCommonImageList.Images.Add(key, image)
            End If
        End If
        Return key
    End Function

    Friend Sub UpdateMissingDimensionsAndFeatures()
        Dim counter As Integer = 0
        ' Counts nodes marked missing in both roots; one or more makes the missing-items link
        ' visible.
        For Each node As TreeNode In mFeaturesNode.Nodes
            If DirectCast(node.Tag, FeatureNodeTag).IsMissing Then
                counter += 1
            End If
        Next
        For Each node As TreeNode In mDimensionsNode.Nodes
            If DirectCast(node.Tag, DimensionNodeTag).IsMissing Then
                counter += 1
            End If
        Next
        MissingDimsOrFeatsLink.Visible = (counter > 0)

    End Sub

    Friend Shared Function IsDimensionType(ByVal selectionTypeName As String) As Boolean
        ' Exact ordinal match against the marker; Nothing gives False.
        Return String.Equals(selectionTypeName, DIMENSION_TYPE_NAME, StringComparison.Ordinal)
    End Function

    Private Function NameExists(ByVal name As String) As Boolean
        If mDimensionsNode Is Nothing OrElse mFeaturesNode Is Nothing Then
            Return False
        End If
        ' Only the direct children of the two roots are searched; the features collection is
        ' pushed last, so it is popped and checked first, and the search returns on the first
        ' PrettyName that matches ignoring case.
        Dim nodeList As New Stack(Of TreeNodeCollection)
        nodeList.Push(mDimensionsNode.Nodes)
        nodeList.Push(mFeaturesNode.Nodes)
        Do
            Dim currentNodes As TreeNodeCollection = nodeList.Pop
            For Each node As TreeNode In currentNodes
                Dim tag As Object = node.Tag
                If TypeOf tag Is DimensionNodeTag Then
                    If String.Equals(DirectCast(tag, DimensionNodeTag).Dimension.PrettyName, name, StringComparison.OrdinalIgnoreCase) Then
                        Return True
                    End If
                ElseIf TypeOf tag Is FeatureNodeTag Then
                    If String.Equals(DirectCast(tag, FeatureNodeTag).Feature.PrettyName, name, StringComparison.OrdinalIgnoreCase) Then
                        Return True
                    End If
                End If
            Next
        Loop While nodeList.Count > 0
        Return False
    End Function

#End Region

End Class
