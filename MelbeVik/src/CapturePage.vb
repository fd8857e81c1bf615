Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorksTools

''' <summary>
''' Wizard step control for capturing models
''' </summary>
''' <remarks></remarks>
Partial Friend Class CapturePage
    Implements IWizardStep(Of CapturePage)
    Implements IRequiresTaskPane


#Region "Instance Variables"


    ''' <summary>
    ''' Assigning through the SolidWorks property hooks the application events, and setting Nothing
    ''' unhooks them.
    ''' </summary>
    Private WithEvents mSolidWorks As SldWorks

    Private mSWModelType As swDocumentTypes_e
    Private mSWModel As ModelDoc2
    Private mSWModelExtension As ModelDocExtension
    Private mSWModelActiveConfig As Configuration
    Private mSWModelComponent As Component2
    Private mSWModelChildComponents() As Component2
    Private mSWAngleUnits As UserUnit
    Private mSWDistanceUnits As UserUnit

    ''' <summary>
    ''' Each assignment hooks that document's events. ReleaseModel sets them to Nothing, which
    ''' unhooks them.
    ''' </summary>
    Private WithEvents mSWPart As PartDoc
    Private WithEvents mSWAssembly As AssemblyDoc
    Private WithEvents mSWDrawing As DrawingDoc

    Private mSWSelectionManager As SelectionMgr

    ''' <summary>
    ''' True when the active document had a path at the last reload. The save handlers reload only
    ''' while it is False.
    ''' </summary>
    Private mIsModelSaved As Boolean
    Private mCurrentDrivePart As PartInformation.DrivePart
    Private mRootAssembly As SolidWorksAssembly
    Private mGroup As Group

    Private mIsSelectionSuppressed As Boolean = False

    Private WithEvents mIntegration As SWIntegration
    Private mIsDisabled As Boolean
    ''' <summary>
    ''' While True, the assembly tree's check handlers do nothing.
    ''' </summary>
    Private mDontReact As Boolean
    Private mCurrentlyCheckingNode As TreeNode
    ''' <summary>
    ''' The structure last shown in the assembly tree. mRootAssembly is the captured root and can
    ''' outlive switches between documents.
    ''' </summary>
    Private mSolidWorksAssemblyStructure As SolidWorksAssembly
    Private mCurrentProject As String = String.Empty
    Private mTaskPane As SWTaskPane
    Private mAssemblyBarGroup As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup

    ''' <summary>
    ''' Topic identifiers for the help topics for wizard step pages
    ''' </summary>
    ''' <remarks></remarks>
    Private mHelpTopics() As HelpTopicId = New HelpTopicId() _
    {HelpTopicId.IDD_QUADEFEN_GETTING_STARTED, _
    HelpTopicId.IDD_QUADEFEN_GETTING_STARTED, _
    HelpTopicId.IDD_QUADEFEN_CAPTURE_DIMS_AND_FEATS, _
    HelpTopicId.IDD_QUADEFEN_CUSTOM_PROPS, _
    HelpTopicId.IDD_QUADEFEN_ADD_DRAWING}

    ' A state variable used to determine that we want to ignore the next change in SolidWorks since
    ' it is the result of a file that we wanted to open.
    Private mNextChangeDocToIgnore As String = Nothing

    ''' <summary>
    ''' True only while this page has Instant3D turned off.
    ''' </summary>
    Private mRestoreInstant3dSetting As Boolean

#End Region

    ''' <summary>
    ''' The "CurrentModel" key and the CapturedOnlyCheck handler need designer-created controls, so
    ''' both follow InitializeComponent.
    ''' </summary>
    Public Sub New()

        ' Override UI Strings here because they are not covered by WTO-based resource files
        Infragistics.Win.UltraWinExplorerBar.Resources.Customizer.SetCustomizedString("NavigationQuickCustomizeMenu_ShowFewerButtons", Strings.ShowFewerButtons)
        ' Customizer is reached through the type, so these strings apply to every explorer bar in
        ' the process.
        Infragistics.Win.UltraWinExplorerBar.Resources.Customizer.SetCustomizedString("NavigationQuickCustomizeMenu_ShowMoreButtons", Strings.ShowMoreButtons)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        ' Cache a handle on the current model group bar
        mAssemblyBarGroup = SectionContainer.Groups("CurrentModel")

        ' Add handler here
        AddHandler CapturedAssyStructPane.CapturedOnlyCheck.CheckedChanged, AddressOf Me.CapturedAssyStructPane_CapturedOnlyCheck_CheckedChanged

    End Sub


#Region "Public Properties"

    ''' <summary>
    ''' Gets or sets the currently selected Group for this Wizard
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Group() As Group
        Get
            Return mGroup
        End Get
        Set(ByVal value As Group)
            ' ReloadSolidWorksState does nothing until a group is set.
            mGroup = value
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets the reference to the Integration package
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Integration() As SWIntegration
        Get
            Return mIntegration
        End Get

        Set(ByVal value As SWIntegration)
            ' Handlers report through OnException, so this must be set before SolidWorks events
            ' arrive.
            mIntegration = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the reference to the SolidWorks application
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SolidWorks() As SldWorks
        Get
            Return mSolidWorks
        End Get
        Set(ByVal value As SldWorks)
            mSolidWorks = value
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets a flag, that controls whether we are enabled or disabled
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsDisabled() As Boolean
        Get
            Return mIsDisabled
        End Get
        Set(ByVal value As Boolean)
            mIsDisabled = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the help topic identifier associated with current group
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HelpTopic() As HelpTopicId
        Get
            Dim GroupIndex As Integer = SectionContainer.Groups.IndexOf(If(SectionContainer.ActiveGroup, SectionContainer.Groups(0)))
            ' Return mHelpTopics[GroupIndex] if current group is in range, else return general help topic
            If (GroupIndex >= 0 And GroupIndex < mHelpTopics.Length) Then
                ' The five entries follow the order of the five groups; a group past the array end
                ' gets the overview topic. A missing ActiveGroup falls back to group 0.
                Return mHelpTopics(GroupIndex)
            Else
                Return HelpTopicId.IDD_QUADEFEN_OVERVIEW ' General
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gets whether the task pane has been supplied
    ''' </summary>
    Private ReadOnly Property IsInitiated() As Boolean
        Get
            Return mTaskPane IsNot Nothing
        End Get
    End Property


#End Region


#Region "Methods"

    ''' <summary>
    ''' Handles the ActiveModelDocChangeNotify event raised by SolidWorks.
    ''' </summary>
    ''' <remarks></remarks>
    Private Function mSolidWorks_ActiveModelDocChangeNotify() As Integer _
   Handles mSolidWorks.ActiveModelDocChangeNotify
        ' While disabled, nothing is recorded or reloaded. Events for the current document's own
        ' destroy, save and selection still run.
        If (mIsDisabled) Then
            Return 0
        End If

        ' Attempt to determine if this change is relevant to us...
        If (mNextChangeDocToIgnore IsNot Nothing) Then
            ' Check if current document is the one we should ignore this event for...
            Dim ActiveDocument As ModelDoc2 = mSolidWorks.IActiveDoc2
            Try
                ' Paths are compared ignoring case, as Windows file names are. While the file
                ' recorded by FileOpenPreNotify is becoming active, the reload is left to
                ' FileOpenPostNotify, so the page loads once after the open completes instead of
                ' part-way through it.
                If (ActiveDocument IsNot Nothing AndAlso _
                    String.Equals(mNextChangeDocToIgnore, ActiveDocument.GetPathName(), StringComparison.OrdinalIgnoreCase)) Then
                    Return 0
                End If
            Finally
                If (ActiveDocument IsNot Nothing) Then
                    ' The active-document wrapper is released on both paths, including the early
                    ' return. ReloadSolidWorksState fetches its own reference.
                    Marshal.ReleaseComObject(ActiveDocument)
                End If
            End Try
        End If

        ' Handle a change in the currently active document...
        ReloadSolidWorksState(True)

        Return 0
    End Function

    ''' <summary>
    ''' Handles the FileOpenPreNotify event raised by SolidWorks.
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <returns>Success flag</returns>
    ''' <remarks></remarks>
    Private Function mSolidWorks_FileOpenPreNotify(ByVal FileName As String) As Integer _
  Handles mSolidWorks.FileOpenPreNotify
        ' Only the first file in a nested open sequence is recorded. Later pre-notifies leave the
        ' marker alone until the post-notify for that same file clears it.
        If (mIsDisabled) Then
            Return 0
        End If

        ' Only store the first event if it occurs...
        If (mNextChangeDocToIgnore Is Nothing) Then
            ' Store the name of the document being opened...
            mNextChangeDocToIgnore = FileName
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Handles the FileOpenPostNotify event raised by SolidWorks.
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <returns>Success flag</returns>
    ''' <remarks></remarks>
    Private Function mSolidWorks_FileOpenPostNotify(ByVal FileName As String) As Integer _
     Handles mSolidWorks.FileOpenPostNotify
        ' Only the post-notify for the recorded file clears the marker and reloads. Post-notifies
        ' for other files do nothing here. If both names are Nothing, String.Equals is True and a
        ' reload still runs.
        If (mIsDisabled) Then
            Return 0
        End If

        ' Check if we should ignore this notification...
        If (String.Equals(FileName, mNextChangeDocToIgnore, StringComparison.OrdinalIgnoreCase)) Then

            ' Forget about stored document reference...
            mNextChangeDocToIgnore = Nothing

            ' Reload page...
            ReloadSolidWorksState(True)
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Reads the SolidWorks state and updates this wizard-page to match it.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ReloadSolidWorksState(ByVal switchDefaultTab As Boolean)
        ' Ignore any exceptions because we do not really care if something goes wrong!
        ' This method is called in response to some SolidWorks event and *SHOULD NEVER* crash the application!
        If (mIsDisabled) Then
            Exit Sub
        End If

        Try
            ' With no group, the method exits before ReleaseModel, so wrappers from the previous
            ' document are kept.
            If (mGroup Is Nothing) Then
                Exit Sub
            End If

            ' NOTE: these arrays are not "sorted" but are reverse order wrt tree control!
            Dim SortedFeatureNames() As String = Nothing

            ' Release existing state...
            ReleaseModel()

            ' Obtain state from current document...
            Dim ActiveDocument As ModelDoc2 = mSolidWorks.IActiveDoc2

            ' Check if this model has been saved...
            Dim CurrentFileName As String = If(ActiveDocument Is Nothing, Nothing, ActiveDocument.GetPathName())
            ' An unsaved model has no path, so no drive part can be looked up. Its first save
            ' triggers a reload through the FileSavePostNotify handlers.
            If String.IsNullOrEmpty(CurrentFileName) Then
                ' Unsaved model...
                mIsModelSaved = False
                mCurrentDrivePart = Nothing
            Else
                ' Saved model...
                mIsModelSaved = True

                ' The drive part is keyed by the file name without folder or extension. For
                ' example, "C:\Models\Frame.SLDASM" looks up "Frame".
                mCurrentDrivePart = mGroup.GetDrivePart(IO.Path.GetFileNameWithoutExtension(CurrentFileName), _
                      PartInformation.DrivePart.OpenStyle.All, "")
            End If

            ' Begin to extract document state from the given document...
            If (ActiveDocument Is Nothing) Then
                ' With no active document, the type is swDocNONE. No Select case matches, so
                ' mSWModel stays Nothing after ReleaseModel and PopulateCurrentModelData clears
                ' the drive part.
                mSWModelType = swDocumentTypes_e.swDocNONE
                mSWModelExtension = Nothing
            Else
                ' GetType here is the SolidWorks document-type method returning an integer, not
                ' System.Object.GetType.
                mSWModelType = CType(ActiveDocument.GetType(), swDocumentTypes_e)
                mSWModelExtension = ActiveDocument.Extension
            End If


            Select Case mSWModelType

                Case swDocumentTypes_e.swDocASSEMBLY

                    ' Assembly model...
                    mSWAssembly = CType(ActiveDocument, AssemblyDoc)
                    ' Assigning the WithEvents field above hooks this document's events. After
                    ' each reload at most one of mSWAssembly, mSWPart and mSWDrawing is set.
                    mSWModel = ActiveDocument
                    mSWModelActiveConfig = ActiveDocument.IGetActiveConfiguration()
                    ' Only assemblies fetch a root component. For parts and drawings
                    ' mSWModelComponent stays Nothing.
                    mSWModelComponent = mSWModelActiveConfig.IGetRootComponent2()
                    SortedFeatureNames = SolidWorksHelper.GetFeatureNames(mSWModel, StringComparer.OrdinalIgnoreCase)

                Case swDocumentTypes_e.swDocPART

                    ' Part model...
                    mSWPart = CType(ActiveDocument, PartDoc)
                    mSWModel = ActiveDocument
                    mSWModelActiveConfig = ActiveDocument.IGetActiveConfiguration()
                    SortedFeatureNames = SolidWorksHelper.GetFeatureNames(mSWModel, StringComparer.OrdinalIgnoreCase)

                Case swDocumentTypes_e.swDocDRAWING

                    ' Drawing model...
                    mSWDrawing = CType(ActiveDocument, DrawingDoc)
                    mSWModel = ActiveDocument
                    mSWModelActiveConfig = ActiveDocument.IGetActiveConfiguration()
                    SortedFeatureNames = SolidWorksHelper.GetFeatureNames(mSWModel, StringComparer.OrdinalIgnoreCase)

            End Select

            ' Units and the selection manager are refreshed per document and cleared when there is
            ' none, so ReleaseModel never releases a stale wrapper.
            If (mSWModel IsNot Nothing) Then
                mSWAngleUnits = mSWModel.IGetUserUnit(swUserUnitsType_e.swAngleUnit)
                mSWDistanceUnits = mSWModel.IGetUserUnit(swUserUnitsType_e.swLengthUnit)

                mSWSelectionManager = mSWModel.ISelectionManager
            Else
                mSWAngleUnits = Nothing
                mSWDistanceUnits = Nothing
                mSWSelectionManager = Nothing
            End If

            ' Populate the display...
            PopulateCurrentModelData(SortedFeatureNames)

        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)
            ' Report any exceptions!
            mIntegration.OnException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the ActiveConfigChangePostNotify event raised by SolidWorks.
    ''' </summary>
    ''' <remarks></remarks>
    Private Function mSWAssembly_ActiveConfigChangePostNotify() As Integer _
  Handles mSWAssembly.ActiveConfigChangePostNotify
        Try
            ReloadSolidWorksState(False)
        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)
            mIntegration.OnException(ex)
        End Try

        ' Return Nothing in an Integer function returns 0.
        Return Nothing
    End Function

    ''' <summary>
    ''' Handles the AssemblyDestroyNotify event raised by SolidWorks.
    ''' </summary>
    ''' <returns>Success flag</returns>
    ''' <remarks></remarks>
    Private Function mSWAssembly_DestroyNotify() As Integer _
  Handles mSWAssembly.DestroyNotify
        ' Dropping the held wrappers also unhooks the destroyed document's events. Until the next
        ' reload the page holds no model.
        Try
            ' Release hold of existing model...
            ReleaseModel()
        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)
            mIntegration.OnException(ex)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Handles the DrawingDestroyNotify event raised by SolidWorks.
    ''' </summary>
    ''' <returns>Success flag</returns>
    ''' <remarks></remarks>
    Private Function mSWDrawing_DestroyNotify() As Integer _
   Handles mSWDrawing.DestroyNotify

        Try
            ' Release hold of existing model...
            ReleaseModel()
        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)
            mIntegration.OnException(ex)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Handles the PartDestroyNotify event raised by SolidWorks.
    ''' </summary>
    ''' <returns>Success flag</returns>
    ''' <remarks></remarks>
    Private Function mSWPart_DestroyNotify() As Integer _
 Handles mSWPart.DestroyNotify

        Try
            ' Release hold of existing model...
            ReleaseModel()
        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)
            mIntegration.OnException(ex)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Release the instance variables that transitively reference SolidWorks objects on the unmanaged side of the house.
    ''' Critically adjusting state to ensure that the 
    ''' Assembly/Part/Drawing/Model destroy notify events act as expected.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReleaseModel()

        ' Setting these WithEvents fields to Nothing unhooks the previous document's
        ' notifications. They are casts of the same object as mSWModel, so they are not released
        ' separately; the shared wrapper is released once below.
        mSWAssembly = Nothing
        mSWPart = Nothing
        mSWDrawing = Nothing

        If (mSWModelChildComponents IsNot Nothing) Then

            For Each Component As Component2 In mSWModelChildComponents
                If (Component IsNot Nothing) Then
                    ' Explicitly release every component...
                    Marshal.ReleaseComObject(Component)
                End If
            Next

            ' Remove references to technically wrapped, unmanaged COM objects...
            mSWModelChildComponents = Nothing
            mSWModelChildComponents = Nothing
        End If

        If (mSWModelExtension IsNot Nothing) Then
            Marshal.ReleaseComObject(mSWModelExtension)
            mSWModelExtension = Nothing
        End If
        If (mSWAngleUnits IsNot Nothing) Then
            Marshal.ReleaseComObject(mSWAngleUnits)
            mSWAngleUnits = Nothing
        End If
        If (mSWDistanceUnits IsNot Nothing) Then
            Marshal.ReleaseComObject(mSWDistanceUnits)
            mSWDistanceUnits = Nothing
        End If

        If (mSWModelComponent IsNot Nothing) Then
            Marshal.ReleaseComObject(mSWModelComponent)
            mSWModelComponent = Nothing
        End If
        If (mSWModelActiveConfig IsNot Nothing) Then
            Marshal.ReleaseComObject(mSWModelActiveConfig)
            mSWModelActiveConfig = Nothing
        End If

        If (mSWSelectionManager IsNot Nothing) Then
            Marshal.ReleaseComObject(mSWSelectionManager)
            mSWSelectionManager = Nothing
        End If

        ' Objects obtained from the model are released first and the model wrapper last. Every
        ' field is set to Nothing so a second call finds nothing to release.
        If (mSWModel IsNot Nothing) Then
            Marshal.ReleaseComObject(mSWModel)
            mSWModel = Nothing
        End If

        ' Clear helper structures...
        mCurrentDrivePart = Nothing
    End Sub

    ''' <summary>
    ''' Handles the FileSavePostNotify notification raised by SolidWorks for an assembly
    ''' </summary>
    ''' <param name="filename">Name of the saved file</param>
    ''' <param name="SaveType">Type of save operation</param>
    ''' <returns>Success flag</returns>
    ''' <remarks></remarks>
    Private Function mSWAssembly_FileSavePostNotify(ByVal SaveType As Integer, ByVal FileName As String) As Integer _
   Handles mSWAssembly.FileSavePostNotify
        ' Is the model saved?
        If Not mIsModelSaved Then

            ' No, reload...
            ReloadSolidWorksState(False)
        End If
        ' A reload runs only on the first save of a document that had no path at the last reload,
        ' so its drive part can now be found by file name.
        Return Nothing
    End Function

    ''' <summary>
    ''' Handles the DynamicHighlightNotify notification raised by SolidWorks
    ''' </summary>
    ''' <param name="bHighlightState">Highlight state</param>
    ''' <returns>Success flag</returns>
    ''' <remarks></remarks>
    Private Function mSWPart_DynamicHighlightNotify(ByVal bHighlightState As Boolean) As Integer _
   Handles mSWPart.DynamicHighlightNotify

        Return Nothing
    End Function

    ''' <summary>
    ''' Handles the FileSavePostNotify notification raised by SolidWorks
    ''' </summary>
    ''' <param name="filename">Name of the saved file</param>
    ''' <param name="SaveType">Type of save operation</param>
    ''' <returns>Success flag</returns>
    ''' <remarks></remarks>
    Private Function mSWPart_FileSavePostNotify(ByVal SaveType As Integer, ByVal FileName As String) As Integer _
  Handles mSWPart.FileSavePostNotify
        ' Is the model saved?
        If Not mIsModelSaved Then
            ' No, reload...
            ReloadSolidWorksState(False)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Handles the FileSavePostNotify notification raised by SolidWorks
    ''' </summary>
    ''' <param name="filename">Name of the saved file</param>
    ''' <param name="SaveType">Type of save operation</param>
    ''' <returns>Success flag</returns>
    ''' <remarks></remarks>
    Private Function mSWDrawing_FileSavePostNotify(ByVal SaveType As Integer, ByVal FileName As String) As Integer _
     Handles mSWDrawing.FileSavePostNotify
        ' Is the model saved?
        If Not mIsModelSaved Then
            ' No, reload...
            ReloadSolidWorksState(False)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Handles the NewSelectionNotify notification raised by SolidWorks
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function mSWAssembly_NewSelectionNotify() As Integer _
      Handles mSWAssembly.NewSelectionNotify
        Try
            UpdateFeaturesAndDimensions()
        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)
            ' Report any exceptions!
            mIntegration.OnException(ex)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Handles the ModifyNotify notification raised by SolidWorks
    ''' </summary>
    ''' <returns>Success flag</returns>
    ''' <remarks></remarks>
    Private Function mSWPart_ModifyNotify() As Integer _
 Handles mSWPart.ModifyNotify

        Return Nothing
    End Function

    ''' <summary>
    ''' Handles the NewSelectionNotify notification raised by SolidWorks
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function mSWPart_NewSelectionNotify() As Integer _
     Handles mSWPart.NewSelectionNotify
        Try
            UpdateFeaturesAndDimensions()
        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)
            ' Report any exceptions!
            mIntegration.OnException(ex)
        End Try
        Return 0
    End Function


    ''' <summary>
    ''' Populates controls with existing information from the model and drivework part
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub PopulateCurrentModelData(ByVal sortedFeatureNames() As String)
        Try
            If (mSWModel Is Nothing) Then
                mCurrentDrivePart = Nothing
                Exit Sub
            End If

            Dim CurrentAssemblyName As String
            CurrentAssemblyName = IO.Path.GetFileNameWithoutExtension(mSWModel.GetTitle())

            ' When the configuration has no root component, the structure holds only the root
            ' entry with no children.
            Dim RootComponent As Component = DirectCast(DirectCast(mSWModel.GetActiveConfiguration(), Configuration).GetRootComponent(), Component)

            Dim RootAssembly As New SolidWorksAssembly(CurrentAssemblyName)
            RootAssembly.AssemblyFileName = mSWModel.GetPathName()
            RootAssembly.IsSelected = True
            If RootComponent IsNot Nothing Then
                'Traverse this current model for a new assembly structure

                TraverseAssy(RootComponent, RootAssembly, RootAssembly.AssemblyName, CurrentAssemblyName, mCurrentDrivePart)
            End If

            'Populate Captured Models
            CapturedModelsPane.Initialize(CommonImageList)
            ' The captured root is replaced on first load, while no task pane is set, or when the
            ' active model is the task pane's project model and differs from the held root.
            ' Ordinal comparison is case-sensitive. For example, with project "Frame" held and
            ' "Bracket" activated, the Captured Models tree keeps showing "Frame".
            If (mRootAssembly Is Nothing) Then
                mRootAssembly = RootAssembly
            ElseIf (mTaskPane Is Nothing) Then
                mRootAssembly = RootAssembly
            ElseIf (String.Equals(CurrentAssemblyName, mTaskPane.ProjectModel, StringComparison.Ordinal) AndAlso Not String.Equals(CurrentAssemblyName, mRootAssembly.AssemblyName, StringComparison.Ordinal)) Then
                mRootAssembly = RootAssembly
            End If
            PopulateCapturedModelList(mRootAssembly)

            ' Without a drive part, the captured-model list is still refreshed, but the remaining
            ' panes keep whatever they showed before.
            If (mCurrentDrivePart Is Nothing) Then
                Exit Sub

            ElseIf mCurrentDrivePart.IsAssembly Then
                ' Assembly or sub-assembly part...

                mAssemblyBarGroup.Visible = True
                'Populate Captured Assembly Struct
                CapturedAssyStructPane.Initialize(CommonImageList)
                ' PopulateAssemblyStructure replaces mCurrentDrivePart with the drive part looked
                ' up by this assembly's name.
                PopulateAssemblyStructure(RootAssembly)
            Else
                ' Single part...
                SectionContainer.SelectedGroup = SectionContainer.Groups(0)
                ' Group 0 is selected first, so the group hidden here is never left as the
                ' selected one.
                mAssemblyBarGroup.Visible = False
            End If

            'Populate Features and Dimensions
            DimsAndFeatsPane.Initialize(CommonImageList)
            PopulateFeaturesAndDimensionsPane(sortedFeatureNames)

            'Populate Custom Properties
            PopulateCustomPropertiesPane()

            'Populate Configuration
            PopulateConfiguration()

            'Populate Drawing
            PopulateDrawingList()
        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)
            mIntegration.OnException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the capture model
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function StartCaptureModel() As Boolean

    End Function

    ''' <summary>
    ''' Recursively grabs the complete part structure of an assembly
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub TraverseAssy(ByVal ComponentIn As Component, ByVal AssemblyIn As SolidWorksAssembly, ByVal ParentName As String, ByVal ParentPath As String, ByVal DWAssembly As PartInformation.DrivePart)
        'This routine is a recursive routine for grabbing the complete part structure
        'of an assembly.

        Dim Component As Component = ComponentIn
        Dim ComponentCount As Integer
        Dim enlistedIndex As Integer
        Dim Skip As Boolean

        If Component Is Nothing Then
            Exit Sub
        End If

        ComponentCount = 0

        ' An exception is reported in SolidWorks and stops only this level's remaining children.
        ' The partly built structure is kept.
        Try
            Dim children As Object() = DirectCast(Component.GetChildren, Object())
            If children Is Nothing Then children = EmptyArray(Of Object).Instance
            'Parent Traversal
            Dim ChildNumber As Integer
            Dim ChildIndex As Integer
            Dim MySWChild As Component
            Dim ChildName As String

            ' UBound of an empty array is -1. Leaves therefore return here: HasChildren stays
            ' unset and stored sub-assemblies are not reconciled for them.
            If UBound(children) = -1 Then Exit Sub

            ChildNumber = UBound(children) + 1

            If ChildNumber > 0 Then
                'Grab the children and enlist them

                'Set Flag that parent has children
                AssemblyIn.HasChildren = True

                For ChildIndex = 0 To ChildNumber - 1
                    MySWChild = DirectCast(children(ChildIndex), Component)

                    ChildName = IO.Path.GetFileNameWithoutExtension(MySWChild.GetPathName())

                    'Test if this assembly already enlisted in the assembly list
                    Skip = False
                    ' Several instances of one file are listed once. Children whose file name
                    ' (without extension) matches an entry already added are skipped. For example,
                    ' Bolt-1 and Bolt-2 of Bolt.SLDPRT give one "Bolt" entry.
                    If ComponentCount = 0 Then
                        Skip = False
                    Else
                        For enlistedIndex = 0 To AssemblyIn.ChildrenCount - 1
                            If AssemblyIn.AssemblyChildren(enlistedIndex).AssemblyName = ChildName Then
                                Skip = True
                                Exit For
                            End If
                        Next enlistedIndex
                    End If

                    If Skip = False Then
                        'If this child has not been enlisted yet, then enlist it

                        Dim newChild As New SolidWorksAssembly(ChildName)
                        newChild.AssemblyFileName = MySWChild.GetPathName
                        ' The capture path joins names with "|". For example, root "Frame", child
                        ' "Arm", grandchild "Pin" gives "Frame|Arm|Pin". The tree's FullPath uses
                        ' "\" instead.
                        If IsThisAQuadeFenPart(newChild.AssemblyFileName, ParentPath & "|" & ChildName) = True Then
                            newChild.IsSelected = True
                        Else
                            newChild.IsSelected = False
                        End If
                        newChild.NotInSolidWorks = False
                        AssemblyIn.AddChild(newChild)

                        ' Each child gets its own drive part, opened for sub-assemblies, so its
                        ' stored sub-assemblies can be reconciled at the next level down.
                        Dim sldDW As PartInformation.DrivePart = mGroup.GetDrivePart(ChildName, PartInformation.DrivePart.OpenStyle.SubAssemblies, "")

                        TraverseAssy(MySWChild, newChild, newChild.AssemblyName, ParentPath & "|" & ChildName, sldDW)
                        ComponentCount = ComponentCount + 1

                    End If
                Next ChildIndex

                ' Populate unselected sub-assembly nodes if needed...
                If (DWAssembly IsNot Nothing) AndAlso (DWAssembly.SubAssemblies IsNot Nothing) Then
                    ' Sub-assemblies stored in the drive data but absent among the SolidWorks
                    ' children are appended as NotInSolidWorks and selected. Matching is by
                    ' AssemblyType against AssemblyName.
                    For Each DWChild As PartInformation.DriveSubAssembly In DWAssembly.SubAssemblies
                        Dim SkipChild As Boolean = False

                        For Each SWChild As SolidWorksAssembly In AssemblyIn.AssemblyChildren
                            If (SWChild Is Nothing) Then
                                SkipChild = True
                                Exit For
                            ElseIf DWChild.AssemblyType = SWChild.AssemblyName Then
                                SkipChild = True
                                Exit For
                            End If
                        Next

                        If Not SkipChild Then
                            ' Add missing/deleted sub-assembly component...
                            Dim MissingChild As SolidWorksAssembly = New SolidWorksAssembly(DWChild.AssemblyType)
                            MissingChild.NotInSolidWorks = True
                            MissingChild.IsSelected = True
                            AssemblyIn.AddChild(MissingChild)
                        End If
                    Next
                End If

            End If
        Catch ex As Exception
            ' Report the problem to the user
            mSolidWorks.SendMsgToUser2(String.Format(Strings.SolidWorks_Unable_To_Traverse_Assembly, ex.ToString), 0, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Determines whether or not the given file is a QuadeFen part/assembly
    ''' </summary>
    ''' <param name="FileNameIn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsThisAQuadeFenPart(ByVal FileNameIn As String, ByVal ParentPath As String) As Boolean
        ' Always False while no drive part is current. During traversal this is the drive part of
        ' the model being loaded, not of each child.
        Return ((mCurrentDrivePart IsNot Nothing) AndAlso mCurrentDrivePart.IsQuadeFenPath(FileNameIn, ParentPath))
    End Function

    ''' <summary>
    ''' Populates the Captured Model Pane
    ''' </summary>
    ''' <param name="assemblyInfo">SolidWorks assembly structure</param>
    ''' <remarks></remarks>
    Friend Sub PopulateCapturedModelList(ByVal assemblyInfo As SolidWorksAssembly)

        Dim i As Integer

        CapturedModelsPane.ComponentTree.Nodes.Clear()

        Dim RootNode As New TreeNode(assemblyInfo.AssemblyName)

        If assemblyInfo.HasChildren = True Then
            ' Image indices follow CommonImageList keys: 1 Assembly, 2 Part, 7 AssemblyObs.
            RootNode.ImageIndex = 1
            RootNode.SelectedImageIndex = 1
        Else
            RootNode.ImageIndex = 2
            RootNode.SelectedImageIndex = 2
        End If
        RootNode.Checked = True
        RootNode.Tag = assemblyInfo.AssemblyFileName
        RootNode.Expand()

        CapturedModelsPane.ComponentTree.Nodes.Add(RootNode)

        For i = 0 To (assemblyInfo.ChildrenCount - 1)
            Dim ShowChild As Boolean = True

            Dim currentNode As New TreeNode(assemblyInfo.AssemblyChildren(i).AssemblyName)
            If assemblyInfo.AssemblyChildren(i).HasChildren = True Then
                If assemblyInfo.AssemblyChildren(i).NotInSolidWorks = True Then
                    currentNode.ImageIndex = 7
                    currentNode.SelectedImageIndex = 7
                    ShowChild = False
                Else
                    currentNode.ImageIndex = 1
                    currentNode.SelectedImageIndex = 1
                End If
            Else
                If assemblyInfo.AssemblyChildren(i).NotInSolidWorks = True Then
                    currentNode.ImageIndex = 7
                    currentNode.SelectedImageIndex = 7
                    ShowChild = False
                Else
                    currentNode.ImageIndex = 2
                    currentNode.SelectedImageIndex = 2
                End If
            End If

            ' Top-level children that are unselected or not in SolidWorks are left out, and so are
            ' their descendants.
            If assemblyInfo.AssemblyChildren(i).IsSelected = False Then
                ShowChild = False
            End If

            currentNode.Tag = assemblyInfo.AssemblyChildren(i).AssemblyFileName
            currentNode.Expand()

            If ShowChild = True Then
                RootNode.Nodes.Add(currentNode)

                ' capturedOnly True applies the same hiding at every deeper level.
                AddChildrenToTreeView(assemblyInfo.AssemblyChildren(i), currentNode, True)
            End If

        Next i

        CapturedModelsPane.ComponentTree.ExpandAll()

    End Sub

    ''' <summary>
    ''' Populates the Root SolidWorks Assembly structure with the newly selected 
    ''' Assemblies and Parts
    ''' </summary>
    ''' <param name="assemblyInfo">SolidWorks assembly structure</param>
    ''' <remarks></remarks>
    Friend Sub PopulateAssemblyStructure(ByVal assemblyInfo As SolidWorksAssembly)

        ' Cached for the captured-only rebuild and for resolving tree paths in NodeSelected,
        ' GetAssemblyFromNode and GetAssemblyParentFromNode.
        mSolidWorksAssemblyStructure = assemblyInfo

        If (mRootAssembly Is Nothing) Then
            mRootAssembly = mSolidWorksAssemblyStructure
        ElseIf (mTaskPane Is Nothing) Then
            mRootAssembly = mSolidWorksAssemblyStructure
        ElseIf (String.Equals(mSolidWorksAssemblyStructure.AssemblyName, mTaskPane.ProjectModel, StringComparison.Ordinal) AndAlso Not String.Equals(mSolidWorksAssemblyStructure.AssemblyName, mRootAssembly.AssemblyName, StringComparison.Ordinal)) Then
            mRootAssembly = mSolidWorksAssemblyStructure
        End If

        ' The page-wide drive part becomes this assembly's. Later dimension, feature, property and
        ' drawing actions use it.
        mCurrentDrivePart = mGroup.GetDrivePart(assemblyInfo.AssemblyName, PartInformation.DrivePart.OpenStyle.All, "")

        ' Suppresses BeforeCheck and AfterCheck while nodes are checked during the build, so
        ' loading never captures, deletes or prompts.
        mDontReact = True

        CapturedAssyStructPane.ComponentTree.SuspendLayout()
        CapturedAssyStructPane.ComponentTree.Nodes.Clear()

        'Starts with the root component


        Dim RootNode As New TreeNode(assemblyInfo.AssemblyName)

        If assemblyInfo.HasChildren = True Then
            RootNode.ImageIndex = 1
            RootNode.SelectedImageIndex = 1
        Else
            RootNode.ImageIndex = 2
            RootNode.SelectedImageIndex = 2
        End If
        RootNode.Tag = assemblyInfo.AssemblyFileName
        RootNode.Checked = True
        RootNode.Expand()
        CapturedAssyStructPane.ComponentTree.Nodes.Add(RootNode)

        Dim NewNode As TreeNode

        For i As Integer = 0 To assemblyInfo.ChildrenCount - 1
            NewNode = New TreeNode(assemblyInfo.AssemblyChildren(i).AssemblyName)
            If assemblyInfo.AssemblyChildren(i).HasChildren = True Then
                If assemblyInfo.AssemblyChildren(i).NotInSolidWorks = True Then
                    NewNode.ImageIndex = 7
                    NewNode.SelectedImageIndex = 7
                Else
                    NewNode.ImageIndex = 1
                    NewNode.SelectedImageIndex = 1
                End If
            Else
                If assemblyInfo.AssemblyChildren(i).NotInSolidWorks = True Then
                    NewNode.ImageIndex = 7
                    NewNode.SelectedImageIndex = 7
                Else
                    NewNode.ImageIndex = 2
                    NewNode.SelectedImageIndex = 2
                End If
            End If
            If assemblyInfo.AssemblyChildren(i).IsSelected = True Then
                NewNode.Checked = True
            Else
                NewNode.Checked = False
            End If

            NewNode.Tag = assemblyInfo.AssemblyChildren(i).AssemblyFileName
            NewNode.Expand()
            RootNode.Nodes.Add(NewNode)

            'Fill the children underneath
            AddChildrenToTreeView(assemblyInfo.AssemblyChildren(i), NewNode, False)

        Next

        ' Checking for and removing children that are not selected
        If CapturedAssyStructPane.CapturedOnlyCheck.Checked Then
            ' Pruning keeps an unchecked node that has a checked descendant, so the path to a
            ' captured part stays visible. The root is checked, so it is never removed.
            RemoveUncheckedChildren(RootNode)
        End If
        CapturedAssyStructPane.ComponentTree.ExpandAll()
        CapturedAssyStructPane.ComponentTree.ResumeLayout()
        mDontReact = False

        ' Rebuild filter once loading is done!
        CapturedAssyStructPane.RebuildFilter()

    End Sub

    ''' <summary>
    ''' Steps down the tree and removes unchecked children when 'Capture Only' option is on
    ''' </summary>
    ''' <param name="parentNode">Node to check for unchecked children to remove</param>
    ''' <returns>True if node was removed, otherwise False</returns>
    ''' <remarks></remarks>
    Private Function RemoveUncheckedChildren(ByVal parentNode As TreeNode) As Boolean
        If Not IsCheckedNode(parentNode) Then
            ' Remove unchecked parent nodes...
            parentNode.Remove()
            Return True
        Else
            ' Remove unchecked child nodes...
            For i As Integer = parentNode.Nodes.Count - 1 To 0 Step -1
                ' Children are walked from last to first so removing one does not shift the
                ' indices still to be visited. The return value is not used here.
                Dim childNode As TreeNode = parentNode.Nodes(i)
                RemoveUncheckedChildren(childNode)
            Next
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns whether the node or any node below it is checked
    ''' </summary>
    ''' <param name="parentNode">Node to search</param>
    ''' <returns>True if the node or a descendant is checked, otherwise False</returns>
    ''' <remarks></remarks>
    Private Function IsCheckedNode(ByVal parentNode As TreeNode) As Boolean
        ' Only want checked children
        If parentNode.Checked Then
            ' A node counts as checked if it or any descendant is checked. The search stops at the
            ' first hit.
            Return True
        Else
            ' Check for child node that is checked
            For Each childNode As TreeNode In parentNode.Nodes
                If IsCheckedNode(childNode) Then
                    Return True
                End If
            Next
            Return False
        End If
    End Function

    ''' <summary>
    ''' Perform a recursively call and populate the tree control
    ''' </summary>
    ''' <param name="MySWChild">SolidWorks assembly structure</param>
    ''' <param name="ChildNode">Used to add child nodes to children</param>
    ''' <remarks></remarks>
    Public Sub AddChildrenToTreeView(ByVal MySWChild As SolidWorksAssembly, ByVal ChildNode As TreeNode, ByVal capturedOnly As Boolean)
        'Add its children to the current node
        Dim i As Integer
        Dim NextChild As TreeNode

        For i = 0 To MySWChild.ChildrenCount - 1
            Dim ShowChild As Boolean = True

            NextChild = New TreeNode(MySWChild.AssemblyChildren(i).AssemblyName)
            If MySWChild.AssemblyChildren(i).HasChildren = True Then
                If MySWChild.AssemblyChildren(i).NotInSolidWorks = True Then
                    NextChild.ImageIndex = 7
                    NextChild.SelectedImageIndex = 7
                    ShowChild = False
                Else
                    NextChild.ImageIndex = 1
                    NextChild.SelectedImageIndex = 1
                End If
            Else
                If MySWChild.AssemblyChildren(i).NotInSolidWorks = True Then
                    NextChild.ImageIndex = 7
                    NextChild.SelectedImageIndex = 7
                    ShowChild = False
                Else
                    NextChild.ImageIndex = 2
                    NextChild.SelectedImageIndex = 2
                End If
            End If

            If MySWChild.AssemblyChildren(i).IsSelected = True Then
                NextChild.Checked = True
            Else
                NextChild.Checked = False
                ShowChild = False
            End If

            ' With capturedOnly False, every child is shown, including unselected ones and those
            ' not in SolidWorks.
            If capturedOnly = False Then
                'when capturedOnly is set to false that means that we want to show all children
                ShowChild = True
            End If

            ' The Tag is set and recursion happens only for shown nodes, so a hidden node hides
            ' its whole subtree.
            If ShowChild = True Then
                NextChild.Tag = MySWChild.AssemblyChildren(i).AssemblyFileName
                ChildNode.Nodes.Add(NextChild)
                NextChild.Expand()

                AddChildrenToTreeView(MySWChild.AssemblyChildren(i), NextChild, capturedOnly)
            End If

        Next i

    End Sub

    ''' <summary>
    ''' Expand only the top nodes in the Captured Assembly Structure
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ExpandTopNode()
        For Each TNode As TreeNode In CapturedAssyStructPane.ComponentTree.Nodes
            TNode.Expand()
        Next
    End Sub

    ''' <summary>
    ''' Update the Captured Assembly Structure based on the value of the "captured only" check box
    ''' </summary>
    ''' <param name="sender">A reference to the control generating the event</param>
    ''' <param name="e">Arguments that may be of interest to the method</param>
    ''' <remarks></remarks>
    Private Sub CapturedAssyStructPane_CapturedOnlyCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The tree is rebuilt from the cached structure without reading SolidWorks again.
        PopulateAssemblyStructure(mSolidWorksAssemblyStructure)
    End Sub

    Private Sub CapturedAssyStructPane_BeforeCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles CapturedAssyStructPane.BeforeCheck
        If (mDontReact) Then
            Exit Sub
        End If

        ' Checked True means the node is being unchecked, which deletes its capture. Unchecking is
        ' refused while any direct child is checked, and anything but Yes cancels it. When
        ' checking, image 7 (not in SolidWorks) is refused. CheckParents checks the ancestors
        ' first, raising their BeforeCheck and AfterCheck before this node's AfterCheck.
        If (e.Node.Checked) Then
            ' Attempts to delete nodes that has children cause QuadeFen crash
            If CheckIfChildrenAreChecked(e.Node) Then
                e.Cancel = True
                Exit Sub
            End If

            Dim ConfirmationResult As DialogResult = GlobalizationHelper.Show(Strings.XpressWizard_captureLogic_Model_Deletion_Description, "QuadeFenXpress", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Asterisk)
            ' Unchecking it and deleting it
            If ConfirmationResult <> System.Windows.Forms.DialogResult.Yes Then
                ' User is not sure, cancel the check operation...
                e.Cancel = True
                Exit Sub
            End If

        Else
            ' Parent assemblies can't be captured
            If (e.Node.ImageIndex = 7) Then
                'Cancel the check operation
                e.Cancel = True
                Exit Sub
            End If

            ' Check all parents!
            CheckParents(e.Node)
        End If
    End Sub

    ''' <summary>
    ''' Only direct children are examined. With none checked, the function returns the default
    ''' False.
    ''' </summary>
    Private Function CheckIfChildrenAreChecked(ByVal ParentNode As TreeNode) As Boolean
        ' Scan and identify the nodes that has children
        For Each ChildNode As TreeNode In ParentNode.Nodes
            If ChildNode.Checked Then
                'This node has checked children and should not be deleted
                Return True
            End If
        Next
    End Function

    Private Sub CheckParents(ByVal Node As TreeNode)
        ' When you check one child node, all the parents must be checked (in case they are hidden)


        On Error GoTo ExitChecks

        ' At the root, Node.Parent is Nothing. The resulting error jumps to ExitChecks, which ends
        ' the recursion.
        If Node.Parent.Checked = False Then
            ' Trigger BeforeCheck and AfterCheck for this parent...
            Node.Parent.Checked = True

            ' Recursive call in case the parent has parents!                
            CheckParents(Node.Parent)
        End If

ExitChecks:


    End Sub

    ''' <summary>
    ''' The node is remembered so UncheckCurrentNode can revert it when validation in NodeSelected
    ''' fails. FullPath uses "\", e.g. "Frame\Arm\Pin". mTaskPane must be set before the user checks
    ''' anything.
    ''' </summary>
    Private Sub CapturedAssyStructPane_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles CapturedAssyStructPane.AfterCheck
        If (mDontReact) Then
            Exit Sub
        End If

        ' Keep track on current node being checked...
        mCurrentlyCheckingNode = e.Node

        '   Update checked node's tag with full path (from the text)
        NodeSelected(e.Node.Text, e.Node.FullPath, e.Node.Checked)

        ' Updating variables in the Part's PartInfo 
        mGroup.PartInfo.RefreshDrivePartData()

        ' Also update the welcome page
        mTaskPane.PopulateWelcome()

        ' Changing the root node's check closes the project state and returns to the welcome page.
        If (mCurrentlyCheckingNode.Parent Is Nothing) Then
            ' Go back to welcome page...
            mTaskPane.CloseProjectState(False)

            'Make sure that the command buttons are correctly enabled/disabled
            mTaskPane.UpdateCommandStates()
        End If
    End Sub

    Private Sub NodeSelected(ByVal WhichNodeText As String, ByVal FullPath As String, ByVal IsSelected As Boolean)
        ' Name space the QuadeFen add part/assembly class
        Dim WhichAssembly As SolidWorksAssembly

        Dim WhichAssemblyParent As SolidWorksAssembly

        Dim MyDrivePart As PartInformation.DrivePart

        ' ErrLocation records the last step reached and is shown in the failure message.
        Dim ErrLocation As Integer

        Try


            ' Find the assembly to add!
            ErrLocation = 1
            WhichAssembly = GetAssemblyFromNode(FullPath)

            ' Find the parent assembly!
            ErrLocation = 2

            WhichAssemblyParent = GetAssemblyParentFromNode(FullPath)
            ErrLocation = 3
            ' The parent's drive part becomes the page-wide current one, which later pane actions
            ' use.
            mCurrentDrivePart = mGroup.GetDrivePart(WhichAssemblyParent.AssemblyName, PartInformation.DrivePart.OpenStyle.All, "")
            MyDrivePart = mCurrentDrivePart
            ' Deletion passes FullPath with "\" turned into ".". For example, "Frame\Arm\Pin"
            ' becomes "Frame.Arm.Pin".
            If IsSelected = True Then
                ErrLocation = 4
                ' A capture is refused if the file name conflicts with an existing assembly type,
                ' the parameter already exists, or the name has illegal characters. Each refusal
                ' shows a message and unchecks the node.
                If mCurrentDrivePart.DoesFileNameDifferExistingAssemblyType(WhichAssembly.AssemblyFileName) = False Then

                    If mCurrentDrivePart.IsExistingParameter(WhichAssemblyParent.AssemblyName, WhichAssembly.AssemblyName) = False Then

                        Dim returnMessage As String
                        returnMessage = mCurrentDrivePart.CheckIllegalChars(WhichAssembly.AssemblyName)

                        If returnMessage = "" Then
                            'Add Part to .DRWX
                            mGroup.AddDrivePart(WhichAssembly.AssemblyFileName, WhichAssembly.AssemblyName)

                            ErrLocation = 41
                            'Setup Parent Relationship
                            Dim myparent As New PartInformation.DriveParent
                            myparent.AssemblyType = WhichAssemblyParent.AssemblyName

                            ' Add the current subassembly as a child of the parent part

                            mGroup.AddParentChildRelationShip(MyDrivePart, WhichAssemblyParent.AssemblyName, WhichAssembly.AssemblyName)

                            ' Update the rules tree
                            mTaskPane.mRulesListStep.GetStep(True).PopulateTree(mTaskPane.Engine, mTaskPane.ProjectModel, OutputRuleType.RuleType.All)
                        Else
                            GlobalizationHelper.Show(Strings.XpressWizard_CaptureLogic_InvalidFileCharacters & returnMessage, "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                            UncheckCurrentNode()
                        End If
                    Else
                        'Error add this part to the scripting engine
                        GlobalizationHelper.Show(Strings.XpressWizard_captureLogic_Part_Failed_To_Add_Duplicate_Parameter_Description, "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        UncheckCurrentNode()

                    End If
                Else
                    ' Error couldn't add this part into drivework
                    GlobalizationHelper.Show(Strings.XpressWizard_captureLogic_Part_Failed_To_Add_Duplicate_Name_Description, "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    UncheckCurrentNode()
                End If
            Else
                'Once it is deleted then make sure the object is deleted from the treeview
                ErrLocation = 5

                'Delete Data from the .drwx
                mGroup.DeleteDrivePart(WhichAssembly.AssemblyName, WhichAssemblyParent.AssemblyName, IO.Path.GetFileNameWithoutExtension(mCurrentProject), FullPath.Replace("\", "."))

                ' Remove the relationship between the sub-assembly and parent
                mGroup.RemoveParentChildRelationship(MyDrivePart, WhichAssemblyParent.AssemblyName, WhichAssembly.AssemblyName)

                ErrLocation = 51
            End If

            'Capture the user's check if they select the model
            ErrLocation = 6
            ' Both structures get the same path. For mRootAssembly the path is still prefixed with
            ' the shown structure's root name, not its own.
            Call SetChildCapturedState(mSolidWorksAssemblyStructure, FullPath, IsSelected, mSolidWorksAssemblyStructure.AssemblyName)
            Call SetChildCapturedState(mRootAssembly, FullPath, IsSelected, mSolidWorksAssemblyStructure.AssemblyName)

            ' Update the captured node
            PopulateCapturedModelList(mSolidWorksAssemblyStructure)

            ErrLocation = 7
        Catch ex As Exception
            GlobalizationHelper.Show(String.Format(Strings.XpressWizard_captureLogic_Part_Failed_To_Add_Description, ErrLocation) & vbCrLf & ex.Message, "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
    End Sub

    Public Function SetChildCapturedState(ByRef MyCadChild As SolidWorksAssembly, ByVal MyFullPath As String, ByVal IsItSelected As Boolean, ByVal BuildUpPath As String) As Boolean
        Dim MyLoop As Integer
        Dim ArrayPath As String


        'CAD ASSEMBLY CHILD UPDATE
        'Going to go down each branch to find which assembly to update
        For MyLoop = 0 To MyCadChild.ChildrenCount - 1
            ArrayPath = BuildUpPath & "\" & MyCadChild.AssemblyChildren(MyLoop).AssemblyName

            ' The search is depth-first and the first match wins. Paths are built like "Frame" +
            ' "\Arm" + "\Pin". Returns False when no child matches.
            If ArrayPath = MyFullPath Then
                'found the board
                MyCadChild.AssemblyChildren(MyLoop).IsSelected = IsItSelected
                Return True
            End If

            If SetChildCapturedState(MyCadChild.AssemblyChildren(MyLoop), MyFullPath, IsItSelected, ArrayPath) = True Then
                Return True
            End If
        Next MyLoop

        Return False

    End Function

    ''' <summary>
    ''' From the tree node, return the subassembly
    ''' </summary>
    ''' <param name="NodeInPath">Path of the node you are evaluating</param>
    ''' <returns>SolidWorks assembly part/assembly</returns>
    ''' <remarks></remarks>
    Public Function GetAssemblyFromNode(ByVal NodeInPath As String) As SolidWorksAssembly
        Dim i As Integer
        Dim j As Integer
        Dim TrackTree As SolidWorksAssembly
        Dim ArraySplit() As String
        'make a copy of the solidworks structure
        TrackTree = mSolidWorksAssemblyStructure

        'Grab the trail information
        ArraySplit = Split(NodeInPath, "\")


        ' Segment 0 is the root's own name and is skipped. If a segment is not found, the walk
        ' stays at the deepest match so far and tries the next segment from there.
        For i = 1 To UBound(ArraySplit)

            For j = 0 To TrackTree.ChildrenCount - 1
                If ArraySplit(i) = TrackTree.AssemblyChildren(j).AssemblyName Then
                    TrackTree = TrackTree.AssemblyChildren(j)
                    Exit For
                End If
            Next j
        Next i

        Return TrackTree

    End Function

    ''' <summary>
    ''' From the tree node, return the parent
    ''' </summary>
    ''' <param name="NodeInPath">Path of the node you are evaluating</param>
    ''' <returns>The parent assembly or model</returns>
    ''' <remarks></remarks>
    Public Function GetAssemblyParentFromNode(ByVal NodeInPath As String) As SolidWorksAssembly
        Dim i As Integer
        Dim j As Integer
        Dim TrackTree As SolidWorksAssembly
        Dim ArraySplit() As String
        'make a copy of the solidworks structure
        TrackTree = mSolidWorksAssemblyStructure

        'Grab the trail information
        ArraySplit = Split(NodeInPath, "\")


        ' Stops one segment short. "Frame\Arm\Pin" yields Arm, while "Frame\Arm" and "Frame" both
        ' yield the root.
        For i = 1 To UBound(ArraySplit) - 1 ' - 1, since we are looking for the parent

            For j = 0 To TrackTree.ChildrenCount - 1
                If ArraySplit(i) = TrackTree.AssemblyChildren(j).AssemblyName Then
                    TrackTree = TrackTree.AssemblyChildren(j)
                    Exit For
                End If
            Next j
        Next i

        Return TrackTree

    End Function

    Public Sub UncheckCurrentNode()
        If mCurrentlyCheckingNode Is Nothing Then
            Exit Sub
        End If

        ' The flag keeps the revert from running the deletion prompt and datastore removal in the
        ' check handlers.
        mDontReact = True
        mCurrentlyCheckingNode.Checked = False

        mDontReact = False
    End Sub

    ' Populate the Features and Dimensions Pane
    Friend Sub PopulateFeaturesAndDimensionsPane(ByVal sortedFeatureNames As String())

        ' Features that cannot be found in the model are marked as busy
        Dim MissingFeats As Integer = 0
        DimsAndFeatsPane.FeaturesAndDimensionsTree.BeginUpdate()
        DimsAndFeatsPane.Clear()

        If mCurrentDrivePart IsNot Nothing Then
            For Each DWFeature As PartInformation.DriveFeature In mCurrentDrivePart.Features
                ' BinarySearch is only correct if sortedFeatureNames is ordered by the same
                ' OrdinalIgnoreCase comparer given to GetFeatureNames. The array must not be
                ' Nothing while the drive part has features. A negative result marks the feature
                ' as busy.
                Dim IsBusy As Boolean = Array.BinarySearch(sortedFeatureNames, DWFeature.ParameterName, StringComparer.OrdinalIgnoreCase) < 0
                If IsBusy Then
                    MissingFeats += 1
                End If

                DimsAndFeatsPane.AddFeatureNode(DWFeature, IsBusy)
            Next
        End If

        If mCurrentDrivePart IsNot Nothing Then
            For Each DWDimension As PartInformation.DriveDimension In mCurrentDrivePart.Dimensions
                ' IParameter gives Nothing for an unknown name. A found dimension is only tested
                ' for existence and released at once.
                Dim SWDimension As Dimension = mSWModel.IParameter(DWDimension.ParameterName)
                Dim IsMissing As Boolean = False
                If SWDimension Is Nothing Then
                    IsMissing = True
                    MissingFeats += 1
                Else
                    Marshal.ReleaseComObject(SWDimension)
                End If

                DimsAndFeatsPane.AddDimensionNode(DWDimension, IsMissing)
            Next
        End If

        ' The link shows only when a drive part exists and it has neither features nor dimensions.
        DimsAndFeatsPane.NoDimsOrFeatsLink.Visible = (mCurrentDrivePart IsNot Nothing) AndAlso mCurrentDrivePart.Features.Count = 0 AndAlso (mCurrentDrivePart IsNot Nothing) AndAlso mCurrentDrivePart.Dimensions.Count = 0
        ' The count covers both features absent from the model and dimensions IParameter cannot
        ' find.
        DimsAndFeatsPane.MissingDimsOrFeatsLink.Visible = MissingFeats > 0

        DimsAndFeatsPane.FeaturesAndDimensionsTree.EndUpdate()
    End Sub

#End Region


#Region "Group Selection Handlers"


    Private Sub SectionContainer_SelectedGroupChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.GroupEventArgs) Handles SectionContainer.SelectedGroupChanged
        ' DisableInstant3d checks the selected group itself. EnsureInstant3dReset only restores
        ' what this page turned off.
        If (e.Group.Container Is DimsAndFeatsUltraExplorerBarContainerControl) Then
            ' Disable instant 3D while being in the given tab
            DisableInstant3d()
        Else
            ' Reset instant 3d state correctly...
            EnsureInstant3dReset()
        End If
    End Sub


#End Region

#Region "Dimensions and Features Pane"
    ''' <summary>
    ''' Shows the last item selected in the model in the pane: a feature, the feature of a face, or
    ''' a dimension under its address in this model. Any other selection, or none, clears the
    ''' pane's current item. Selections made by this page itself are ignored.
    ''' </summary>
    Private Sub UpdateFeaturesAndDimensions()
        If mIsSelectionSuppressed Then
            Exit Sub
        End If

        Dim SelectedItems() As SelectedSolidWorksObject = SolidWorksHelper.GetSelectedItems(mSWSelectionManager, AddressOf GetFeatureByName)
        Dim SelectedObject As Object = Nothing
        If SelectedItems.Length > 0 Then
            SelectedObject = SelectedItems(SelectedItems.Length - 1).Object
        End If

        If TypeOf SelectedObject Is Feature Then
            DimsAndFeatsPane.SetCurrent(DirectCast(SelectedObject, Feature))
        ElseIf TypeOf SelectedObject Is Face Then
            Dim FaceFeature As Feature = DirectCast(SelectedObject, Face).IGetFeature()
            DimsAndFeatsPane.SetCurrent(FaceFeature)
            Marshal.ReleaseComObject(FaceFeature)
        ElseIf TypeOf SelectedObject Is DisplayDimension Then
            Dim SWDimension As Dimension = DirectCast(SelectedObject, DisplayDimension).GetDimension2(0)
            DimsAndFeatsPane.SetCurrent(SWDimension, SolidWorksHelper.RemoveComponentFromDimensionAddress(SWDimension.FullName, mSWModel.GetPathName()))
            Marshal.ReleaseComObject(SWDimension)
        Else
            DimsAndFeatsPane.ClearCurrent(False)
        End If
    End Sub

    ''' <summary>
    ''' Looks a feature up in the active document without selecting it; Nothing if not found.
    ''' </summary>
    Private Function GetFeatureByName(ByVal featureName As String) As Feature
        Dim SWFeature As Feature = Nothing
        DimsAndFeatsPane_RequestSolidWorksFeature(featureName, False, SWFeature)
        Return SWFeature
    End Function

    Private Sub DimsAndFeatsPane_RequestSolidWorksDimension(ByVal dimensionAddress As String, ByVal setSelection As Boolean, ByRef dimension As Dimension) Handles DimsAndFeatsPane.RequestSolidWorksDimension
        Try
            dimension = mSWModel.IParameter(dimensionAddress)
            If (dimension IsNot Nothing) Then
                ' Select the given dimension too?
                If (setSelection) Then
                    mIsSelectionSuppressed = True
                    ' The suppression flag is True only while this page's own selection call runs.
                    ' Append False replaces the current selection.
                    mSWModelExtension.SelectByID2(dimensionAddress, "DIMENSION", 0, 0, 0, False, 0, Nothing, 0)
                    mIsSelectionSuppressed = False
                End If
            End If
        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)
            dimension = Nothing
        End Try

    End Sub

    Private Sub DimsAndFeatsPane_RequestSolidWorksFeature(ByVal featureAddress As String, ByVal setSelection As Boolean, ByRef feature As Feature) Handles DimsAndFeatsPane.RequestSolidWorksFeature
        Try
            ' IFeatureByName is called on the document interface for each type. For an unknown
            ' type the ByRef feature keeps the caller's value.
            If mSWModelType = swDocumentTypes_e.swDocASSEMBLY Then
                feature = CType(mSWAssembly, IAssemblyDoc).IFeatureByName(featureAddress)
            Else
                If mSWModelType = swDocumentTypes_e.swDocPART Then
                    feature = CType(mSWPart, IPartDoc).IFeatureByName(featureAddress)
                Else
                    If mSWModelType = swDocumentTypes_e.swDocDRAWING Then
                        feature = mSWDrawing.IFeatureByName(featureAddress)
                    Else
                        ' Undefined...
                        Exit Sub
                    End If
                End If
            End If
            If (feature IsNot Nothing) Then
                ' Select the given feature too?
                If (setSelection) Then
                    mIsSelectionSuppressed = True
                    ' Select2 with False replaces the current selection rather than adding to it.
                    feature.Select2(False, 0)
                    mIsSelectionSuppressed = False
                End If
            End If
        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)
            feature = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The user has clicked the add button.
    ''' </summary>
    Private Sub DimsAndFeatsPane_AddButtonClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DimsAndFeatsPane.AddButtonClicked

        Try
            ' Get the user-specified details of the dimension/feature to add to the datastore...
            Dim NodeName As String = DimsAndFeatsPane.NameText.Text
            Dim NodeAddress As String = DimsAndFeatsPane.AddressText.Text
            Dim NodeType As String = DimsAndFeatsPane.SelectionType

            ' The datastore call runs before the node is added. If it throws, no node appears and
            ' the pane stays as it was.
            If CapturePageDimsAndFeats.IsDimensionType(NodeType) Then
                ' Dimension...
                Dim WhichDimension As New PartInformation.DriveDimension

                WhichDimension.PrettyName = NodeName
                WhichDimension.ParameterName = NodeAddress

                'Add Selected Dimension to DWX
                mGroup.AddDimension(mCurrentDrivePart, NodeName, NodeAddress)

                DimsAndFeatsPane.AddDimensionNode(WhichDimension, False)
            Else
                ' Feature...
                Dim WhichFeature As New PartInformation.DriveFeature
                WhichFeature.PrettyName = NodeName
                WhichFeature.ParameterName = NodeAddress
                WhichFeature.Type = NodeType

                'Add Selected Feature to DWX
                mGroup.AddFeature(mCurrentDrivePart, NodeName, NodeAddress)

                DimsAndFeatsPane.AddFeatureNode(WhichFeature, False)
            End If

            DimsAndFeatsPane.NoDimsOrFeatsLink.Visible = False

            ' Blank the name/address controls...
            DimsAndFeatsPane.ClearCurrent(True)
        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)
            mIntegration.OnException(ex)
        End Try

    End Sub


    Private Sub DimsAndFeatsPane_UpdateButtonClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DimsAndFeatsPane.UpdateButtonClicked

        Try
            ' Get the user-specified details of the dimension/feature to update in the datastore...
            Dim NodeName As String = DimsAndFeatsPane.NameText.Text
            Dim NodeAddress As String = DimsAndFeatsPane.AddressText.Text
            Dim NodeType As String = DimsAndFeatsPane.SelectionType

            If CapturePageDimsAndFeats.IsDimensionType(NodeType) Then
                ' Dimension...
                Dim WhichDimension As PartInformation.DriveDimension = DimsAndFeatsPane.SelectedDimension


                WhichDimension.PrettyName = NodeName
                WhichDimension.ParameterName = NodeAddress

                'Update Selected Dimension in DWX
                If DimsAndFeatsPane.NameText.Enabled Then
                    ' Only one change is persisted: the name while NameText is enabled, otherwise
                    ' the address.
                    mCurrentDrivePart.UpdateDimensionName(WhichDimension)
                Else
                    mCurrentDrivePart.UpdateDimensionAddress(WhichDimension)
                End If
            Else
                ' Feature...
                Dim WhichFeature As PartInformation.DriveFeature = DimsAndFeatsPane.SelectedFeature

                WhichFeature.PrettyName = NodeName
                WhichFeature.ParameterName = NodeAddress
                WhichFeature.Type = NodeType

                'Update Selected Feature in DWX

                mCurrentDrivePart.UpdateFeature(WhichFeature)
            End If


            DimsAndFeatsPane.UpdateMissingDimensionsAndFeatures()

            ' Blank the name/address controls...
            DimsAndFeatsPane.ClearCurrent(True)
        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)
            mIntegration.OnException(ex)
        End Try
    End Sub

    Private Sub DimsAndFeatsPane_DimensionRemove(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DimsAndFeatsPane.DimensionRemove
        Try

            Dim DimensionToRemove As TreeNode = DimsAndFeatsPane.FeaturesAndDimensionsTree.SelectedNode

            Dim WhichDimension As PartInformation.DriveDimension = DirectCast(DimensionToRemove.Tag, DimensionNodeTag).Dimension


            Dim result As DialogResult = MessageBox.Show(String.Format(Strings.ctlCaptureModel_RemoveDimensionMessage, WhichDimension.PrettyName, WhichDimension.ParameterName), Strings.ctlCaptureModel_RemoveDimensionTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result <> System.Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If

            ' The in-memory list is updated first, then the datastore by PrettyName, then the
            ' tree. A throw at any step leaves the later steps undone.
            mCurrentDrivePart.Dimensions.Remove(WhichDimension)

            ' Delete Dimension From DWX
            mGroup.DeleteDimension(mCurrentDrivePart, WhichDimension.PrettyName)

            DimensionToRemove.Remove()

            DimsAndFeatsPane.UpdateMissingDimensionsAndFeatures()
        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)
            mIntegration.OnException(ex)
        End Try

    End Sub

    Private Sub DimsAndFeatsPane_FeatureRemove(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DimsAndFeatsPane.FeatureRemove

        Try
            Dim FeatureToRemove As TreeNode = DimsAndFeatsPane.FeaturesAndDimensionsTree.SelectedNode

            Dim WhichFeature As PartInformation.DriveFeature = DirectCast(FeatureToRemove.Tag, FeatureNodeTag).Feature


            Dim result As DialogResult = MessageBox.Show(String.Format(Strings.ctlCaptureModel_RemoveFeatureMessage, WhichFeature.PrettyName, WhichFeature.ParameterName), Strings.ctlCaptureModel_RemoveFeatureTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result <> System.Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If

            mCurrentDrivePart.Features.Remove(WhichFeature)

            ' Delete Feature From DWX
            mGroup.DeleteFeature(mCurrentDrivePart, WhichFeature.PrettyName)

            FeatureToRemove.Remove()

            DimsAndFeatsPane.UpdateMissingDimensionsAndFeatures()
        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)
            mIntegration.OnException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Disable instant 3D while being in the given tab
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub DisableInstant3d()
        ' Disable Move Dimension if in Dimension Tab

        If SectionContainer.SelectedGroup.Container Is DimsAndFeatsUltraExplorerBarContainerControl AndAlso mSWModel IsNot Nothing AndAlso mSWModel.FeatureManager.MoveSizeFeatures Then
            ' The flag is set only when Instant3D was on, so a setting the user had off is never
            ' switched on later.
            mRestoreInstant3dSetting = True
            mSWModel.FeatureManager.MoveSizeFeatures = False
        End If
    End Sub

    ''' <summary>
    ''' When user change tabs, reactivate instant 3D if necessary
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub EnsureInstant3dReset()
        ' If in the Dimension/Feature Tab and we have turned off the Instant 3D in SolidWorks,
        ' Then we should turn it back on.
        If mRestoreInstant3dSetting Then
            ' Reactivate Move Dimension in Dimension Tab
            Try
                ' The restore goes to whichever model is current at this point. Any failure,
                ' including no model, is ignored.
                mSWModel.FeatureManager.MoveSizeFeatures = True
            Catch
            End Try
            ' Cleared even after a failed restore, so each disable is undone at most once.
            mRestoreInstant3dSetting = False
        End If
    End Sub

#End Region

#Region "Custom Properties Pane"

    ''' <summary>
    ''' Populates the Custom Properties page.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub PopulateCustomPropertiesPane()

        CustomPropsPane.BeginUpdate()
        CustomPropsPane.ClearItems()

        ' Clear the control's add text...
        CustomPropsPane.AddText.Text = String.Empty

        ' Retrieve the list of custom properties stored within the CAD model..
        Dim capturedCustomPropNames As New List(Of String)
        Dim caCustomNames() As String = New String() {}

        ' Needs a drive part. PopulateCurrentModelData calls this only after checking that one
        ' exists.
        For Each customProp As PartInformation.DriveCustomProp In mCurrentDrivePart.CustomProps
            capturedCustomPropNames.Add(customProp.Name)
        Next

        ' Sorted with the same comparer that every BinarySearch below uses on this array. Mixing
        ' comparers would make lookups miss existing names.
        capturedCustomPropNames.Sort(StringComparer.OrdinalIgnoreCase)
        caCustomNames = capturedCustomPropNames.ToArray()

        Dim manager As CustomPropertyManager = DirectCast(mSWModelExtension.CustomPropertyManager(""), CustomPropertyManager)

        ' GetNames comes back as an Object array. If the runtime array is not a String array,
        ' TryCast gives Nothing, and that is treated below as a model with no properties.
        Dim solidWorksNames() As String = TryCast(DirectCast(manager.GetNames(), Object()), String()) ' Avoid InvalidCastException by dot-netifying this array!

        ' Sort array items alphabetically
        If (solidWorksNames Is Nothing) Then
            ' An empty array keeps the later BinarySearch and Length calls valid when the model
            ' has no custom properties.
            solidWorksNames = New String() {}
        Else
            ' Sorted so the lookup of captured names against model names below can use a binary
            ' search.
            Array.Sort(solidWorksNames, StringComparer.OrdinalIgnoreCase)
        End If


        If CustomPropsPane.CapturedOnlyCheck.Checked Then
            ' Populate using captured custom props only...
            For Each sldCustPropName As String In solidWorksNames
                ' Captured-only mode lists model properties that are also captured. Captured names
                ' absent from the model are still appended after this loop in both modes.
                If (Array.BinarySearch(caCustomNames, sldCustPropName, StringComparer.OrdinalIgnoreCase) >= 0) Then
                    PopulateCustomPropertiesPane_AddItem(sldCustPropName, True, False)
                End If
            Next
        Else
            ' Populate listing both captured and uncaptured custom props...
            For Each sldCustPropName As String In solidWorksNames
                PopulateCustomPropertiesPane_AddItem(sldCustPropName, (Array.BinarySearch(caCustomNames, sldCustPropName, StringComparer.OrdinalIgnoreCase) >= 0), False)
            Next
        End If

        Dim missingCount As Integer = 0

        ' Add any missing custom property names...
        For Each drivePartCustomProp As String In caCustomNames
            ' Captured names not present in the model are added checked, red and flagged missing.
            ' For example, captured {"Cost", "Mass"} with model {"Mass"} adds one red "Cost" and
            ' gives missingCount = 1.
            If (Array.BinarySearch(solidWorksNames, drivePartCustomProp, StringComparer.OrdinalIgnoreCase) < 0) Then
                PopulateCustomPropertiesPane_AddItem(drivePartCustomProp, True, True) ' Add a checked but unselectable item...
                missingCount += 1
            End If
        Next

        Marshal.ReleaseComObject(manager)

        ' Show a No Custom Properties link if we haven't found any custom properties in the part...
        CustomPropsPane.NoCustomPropertiesLink.Visible = (solidWorksNames.Length = 0)

        ' Show the Missing Custom Properties link if any is missing
        CustomPropsPane.MissingCustomPropsLink.Visible = missingCount > 0

        CustomPropsPane.EndUpdate()
    End Sub

    ''' <summary>
    ''' Helper function
    ''' </summary>
    ''' <param name="Name"></param>
    ''' <param name="isCaptured"></param>
    ''' <remarks></remarks>
    Private Sub PopulateCustomPropertiesPane_AddItem(ByVal name As String, ByVal isCaptured As Boolean, ByVal isMissing As Boolean)
        Dim item As New ListViewItem
        item.Text = name
        ' IndexOfKey returns -1 for an unknown key, which shows no image.
        item.ImageIndex = CustomPropsPane.CustomPropertyImages.Images.IndexOfKey(If(isCaptured, "Captured", "Uncaptured"))
        item.Checked = isCaptured
        item.Tag = New CustomPropertyPaneTag With {.IsMissing = isMissing}

        If (isMissing) Then
            item.ForeColor = Color.Red
        End If

        CustomPropsPane.AddItem(item)
    End Sub

    ''' <summary>
    ''' The user has added a custom property to the list
    ''' </summary>
    ''' <param name="sender">A reference to the control generating the event</param>
    ''' <param name="e">Arguments that may be of interest to the method</param>
    ''' <remarks></remarks>
    Private Sub CustomPropsPane_AddCustomPropertyClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CustomPropsPane.AddCustomPropertyClicked

        ' The user has added a custom property to the list...
        Try
            Dim NodeToAdd As String = CustomPropsPane.AddText.Text

            'Add it to the customproperty of SolidWorks part/assembly
            Dim CustomPropManager As CustomPropertyManager = DirectCast(mSWModelExtension.CustomPropertyManager(""), CustomPropertyManager)

            ' The property is created as text with its value equal to its name.
            CustomPropManager.Add2(NodeToAdd, swCustomInfoType_e.swCustomInfoText, NodeToAdd)
            Marshal.ReleaseComObject(CustomPropManager)

            ' The datastore entry is made after the SolidWorks property exists. The document is
            ' then marked dirty so the new property gets saved.
            mGroup.AddCustomProperty(mCurrentDrivePart, NodeToAdd, mCurrentDrivePart.AssemblyType)

            ' Mark document as dirty...
            mSWModel.SetSaveFlag()

            ' The new item is appended unsorted. The next repopulate puts it in order.
            PopulateCustomPropertiesPane_AddItem(NodeToAdd, True, False)

            ' Blank the add control's text...
            CustomPropsPane.AddText.Text = String.Empty

            ' Hide no custom props link...
            CustomPropsPane.NoCustomPropertiesLink.Visible = False
        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)
            mIntegration.OnException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the ItemChecked event raised by CustomPropsPane's ListView control
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CustomPropsPane_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles CustomPropsPane.ItemChecked
        Try
            Dim item As ListViewItem = e.Item
            Dim tag As CustomPropertyPaneTag = DirectCast(e.Item.Tag, CustomPropertyPaneTag)

            ' Check if item is selected or not...
            If (item.Checked) Then
                ' Is selected, make sure its added to datastore and marked as captured...
                mGroup.AddCustomProperty(mCurrentDrivePart, item.Text, mCurrentDrivePart.AssemblyType)

                item.ImageIndex = CustomPropsPane.CustomPropertyImages.Images.IndexOfKey("Captured")
            Else
                ' Not selected, make sure its not added to datastore and marked as uncaptured...
                mGroup.RemoveCustomProperty(mCurrentDrivePart, item.Text, mCurrentDrivePart.AssemblyType)

                item.ImageIndex = CustomPropsPane.CustomPropertyImages.Images.IndexOfKey("Uncaptured")

                ' Is this property missing, and should thus be removed from view?
                If (tag.IsMissing) Then
                    ' A missing property that is no longer captured has nothing left to show, so
                    ' its row is dropped and the missing link recomputed.
                    CustomPropsPane.RemoveItem(item)
                    CustomPropsPane.MissingCustomPropsLink.Visible = CustomPropsPane.AreSomeMissing()
                End If
            End If

        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)
            mIntegration.OnException(ex)
        End Try
    End Sub

#End Region

#Region "Drawing/Configuration Pane"

    ''' <summary>
    ''' Synch up the model configuration
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub PopulateConfiguration()
        ' Unsaved or uncaptured models leave the configuration display unchanged.
        If mCurrentDrivePart Is Nothing Then
            Exit Sub
        End If


        If mCurrentDrivePart.DriveConfiguration = True Then
            DrawAndConfigPane.ShowConfiguration(True)
        Else
            DrawAndConfigPane.ShowConfiguration(False)
        End If

    End Sub

    ' The user has changed the Driven Configuration check-box.
    Private Sub DrawAndConfigPane_UpdateConfiguration(ByVal isDriven As Boolean) Handles DrawAndConfigPane.UpdateConfiguration
        ' Update the current state on the underlying group...

        If (mCurrentDrivePart IsNot Nothing) Then
            ' The change is ignored while no drive part is current.
            mGroup.UpdateConfigDriven(mCurrentDrivePart, isDriven)
        End If
    End Sub
    ''' <summary>
    ''' Synch up the drawing file name
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub PopulateDrawingList()
        DrawAndConfigPane.Clear()

        For Each driveDrawing As PartInformation.DriveDrawing In mGroup.GetDrawings(mCurrentDrivePart)
            If driveDrawing.DrawingFileName <> "" Then
                ' When several drawings are stored, the last non-empty file name is the one shown.
                DrawAndConfigPane.DrawingFileName = driveDrawing.DrawingFileName
            End If
        Next

    End Sub

    ' The user has changed the selected drawing.
    Private Sub DrawAndConfigPane_SetDrawing(ByVal drawingFileName As String) Handles DrawAndConfigPane.SetDrawing

        ' An empty name clears every stored drawing. Any other name is added, and adding the same
        ' file as an existing drawing adds nothing. Either way the result is saved.
        If (mCurrentDrivePart Is Nothing) Then
            Exit Sub
        End If

        If String.IsNullOrEmpty(drawingFileName) Then
            ' Remove all drawing information if no drawing, but "Add No Drawing" is checked...
            ' NOTE: It is deliberate that we remove the drawings in reverse order here!
            For i As Integer = mCurrentDrivePart.Drawings.Count - 1 To 0 Step -1
                ' Removing by index from the end keeps the remaining indices valid.
                mCurrentDrivePart.Drawings.Remove(i)
            Next
        Else
            ' Add a new drawing (nothing will be added if the drawing is that same as an existing one).
            mGroup.AddDrawing(mCurrentDrivePart, drawingFileName)
        End If

        ' Update the group...
        mGroup.SaveDrawing(mCurrentDrivePart)
    End Sub

#End Region

#Region "IWizardStep (of CapturePage) Members"

    Public Sub Initialize(ByVal controller As WizardStepController(Of CapturePage)) Implements IWizardStep(Of CapturePage).Initialize
    End Sub

    Public Sub IRequiresTaskPane_Initialize(ByVal taskPane As SWTaskPane) Implements IRequiresTaskPane.Initialize
        ' Once set, the root-retention rule starts comparing against the task pane's project
        ' model.
        mTaskPane = taskPane
        CapturedModelsPane.IRequiresTaskPane_Initialize(taskPane)
        CapturedAssyStructPane.IRequiresTaskPane_Initialize(taskPane)
    End Sub

    Public ReadOnly Property IsValid() As Boolean Implements IWizardStep(Of CapturePage).IsValid
        Get
            Return True
        End Get
    End Property

#End Region

End Class
