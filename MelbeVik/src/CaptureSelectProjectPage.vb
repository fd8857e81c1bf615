' Lets a wizard step pick the model to work on in one of three ways: from a flat tree of known
' projects, from the model already open in SolidWorks, or by browsing for a file. Each route
' records the chosen base name and full path, opens the project group, opens the model through the
' task pane and advances the wizard on success. The browse and current-model routes first reject a
' file whose base name matches a drive part stored at another path. When a listed model's file has
' moved, the user locates it and the stored assembly paths of that model and of other assembly
' types under the old folder are rewritten. IRequiresTaskPane_Initialize must run before
' PopulateModelList or any handler, because they all read mEngine and mTaskPane.
Option Strict On
Option Explicit On
Imports MelbeVik.PartInformation
Imports System.IO

Friend Class CaptureSelectProjectPage
    Implements IWizardStep(Of CaptureSelectProjectPage), IRequiresTaskPane


    ''' <summary>
    ''' Taken from the task pane in IRequiresTaskPane_Initialize; supplies the group used for drive
    ''' part lookups and project opening.
    ''' </summary>
    Private mEngine As Engine
    Private mCurrentProject As String
    Private mCurrentProjectFileName As String
    Friend mTaskPane As SWTaskPane
    ''' <summary>
    ''' Set only by PopulateModelList, from whether the caller passed a non-empty model name.
    ''' </summary>
    Private mHasModelOpen As Boolean
    ''' <summary>
    ''' Result of filling the tree; drives whether the Open button and the tree are enabled.
    ''' </summary>
    Private mHasModels As Boolean
    Private mCurrentOpenModelName As String = String.Empty
    ''' <summary>
    ''' Raised each time the tree selection changes, after the Open button state is updated.
    ''' </summary>
    Public Event SelectionChanged()

    Public Sub Initialize(ByVal controller As WizardStepController(Of CaptureSelectProjectPage)) Implements IWizardStep(Of CaptureSelectProjectPage).Initialize
        'Nothing to do
    End Sub

    Public Sub IRequiresTaskPane_Initialize(ByVal taskPane As SWTaskPane) Implements IRequiresTaskPane.Initialize
        mEngine = taskPane.Engine
        mTaskPane = taskPane
    End Sub

    ''' <summary>
    ''' Returns False only when the tree got no models and currentModelName is empty. For example,
    ''' no models with "" gives False, and no models with a model name gives True. The current-model
    ''' button follows the task pane's open-model state, not this parameter.
    ''' </summary>
    Public Function PopulateModelList(ByVal currentModelName As String) As Boolean
        tvwModelList.TopLevelOnly = True
        tvwModelList.PopulateOnDemand = False
        tvwModelList.ShowProjects = True
        tvwModelList.ShowPlusMinus = False
        tvwModelList.ShowRootLines = False
        mHasModels = tvwModelList.PopulateTreeview(mEngine, Nothing, False)

        tvwModelList.SelectFirstNode()

        ' Set after the first node is selected, so Open is enabled from whether any models were
        ' listed.
        btnOpen.Enabled = mHasModels
        tvwModelList.Enabled = mHasModels

        mHasModelOpen = Not String.IsNullOrEmpty(currentModelName)
        btnCurrentOpenModel.Enabled = mTaskPane.HasOpenSolidWorksModel

        If Not mHasModels AndAlso Not mHasModelOpen Then Return False Else Return True
    End Function

    ''' <summary>
    ''' Looks up the drive part by the file's base name and allows the file when no part exists or
    ''' the part's stored path equals this path, ignoring case. For example, "C:\A\Frame.sldasm" is
    ''' refused if Frame is stored at "C:\B\Frame.sldasm".
    ''' </summary>
    Public Function OKToAddFile(ByVal fileNameToCheck As String) As Boolean
        Dim DrivePartWasFound As Boolean
        Dim partName As String
        Dim Part As DrivePart

        partName = Path.GetFileNameWithoutExtension(fileNameToCheck)
        Part = mEngine.Group.GetDrivePart(partName, DrivePart.OpenStyle.TypeAndName, "")

        If Part Is Nothing Then
            DrivePartWasFound = False
        Else
            DrivePartWasFound = Not String.Equals(fileNameToCheck, Part.AssemblyFileName, StringComparison.OrdinalIgnoreCase)
        End If

        Return Not DrivePartWasFound

    End Function


    ''' <summary>
    ''' Expects a drive part to exist for the old file's base name, and rewrites its stored assembly
    ''' path to NewPath. It returns True once the write is made.
    ''' </summary>
    Public Function UpdateLocation(ByVal OldPath As String, ByVal NewPath As String) As Boolean

        Dim partName As String
        Dim Part As DrivePart

        partName = Path.GetFileNameWithoutExtension(OldPath)

        Part = mEngine.Group.GetDrivePart(partName, DrivePart.OpenStyle.TypeAndName, "")

        Part.AssemblyFileName = NewPath

        Return True

    End Function

    ''' <summary>
    ''' Walks every assembly type except the one named assemblyType, the moved model whose path the
    ''' caller has already updated. A type's stored path is rewritten only when relocation produces
    ''' a different path. Returns whether any type was changed.
    ''' </summary>
    Public Function UpdateLocationOfChildren(ByVal oldPath As String, ByVal newPath As String, ByVal assemblyType As String) As Boolean

        Dim typeName As String
        Dim typeDetails As PartInfo.AssemblyTypeDetails
        Dim assemblyTypeDetails As Dictionary(Of String, PartInfo.AssemblyTypeDetails)

        Dim newLocation As String

        assemblyTypeDetails = mEngine.Group.GetAllAssemblyTypes
        Dim changed As Boolean = False

        For Each pair As KeyValuePair(Of String, PartInfo.AssemblyTypeDetails) In assemblyTypeDetails
            typeName = pair.Key
            typeDetails = pair.Value
            If String.Compare(assemblyType, typeName, StringComparison.OrdinalIgnoreCase) <> 0 Then
                newLocation = RelocateEachAssemblyType(oldPath, newPath, typeDetails)
                If String.Compare(newLocation, typeDetails.AssemblyFileName, StringComparison.OrdinalIgnoreCase) <> 0 Then
                    UpdateLocation(typeDetails.AssemblyFileName, newLocation)
                    changed = True
                End If
            End If
        Next

        Return changed

    End Function

    ''' <summary>
    ''' Remaps only a file that is missing at its recorded path and lies under oldPath. For example,
    ''' oldPath "C:\Old", newPath "D:\New" and a missing "C:\Old\Sub\Gear.sldprt" give
    ''' "D:\New\Sub\Gear.sldprt" if that file exists. In every other case the recorded path is
    ''' returned unchanged.
    ''' </summary>
    Public Function RelocateEachAssemblyType(ByVal oldPath As String, ByVal newPath As String, ByVal assemblyDetails As PartInfo.AssemblyTypeDetails) As String

        If Not File.Exists(assemblyDetails.AssemblyFileName) Then ' Don't recursivly search the drive, just of the part in the originally repositioned path
            ' Adding a separator to both sides stops a folder such as "C:\Old2" from matching
            ' "C:\Old". This StartsWith is case-sensitive, unlike the other comparisons here.
            If (Path.GetDirectoryName(assemblyDetails.AssemblyFileName) & Path.DirectorySeparatorChar).StartsWith(oldPath & Path.DirectorySeparatorChar) Then
                Dim newLocation As String = Path.Combine(newPath, assemblyDetails.AssemblyFileName.Substring(oldPath.Length + 1))
                If File.Exists(newLocation) Then
                    Return newLocation
                End If
            End If
        End If

        Return assemblyDetails.AssemblyFileName

    End Function


    ''' <summary>
    ''' Empty when no node is selected; OpenSelectedModel treats empty as nothing to open.
    ''' </summary>
    Public ReadOnly Property SelectedModelToOpen() As String
        Get
            If tvwModelList.SelectedNode Is Nothing Then
                Return String.Empty
            Else
                Return tvwModelList.SelectedNode.Filename
            End If
        End Get
    End Property

    Public ReadOnly Property OpenModelDialog() As OpenFileDialog
        Get
            Return ofdBrowseModel
        End Get
    End Property

    Public ReadOnly Property IsValid() As Boolean Implements IWizardStep(Of CaptureSelectProjectPage).IsValid
        Get
            ' This step is always valid.
            Return True
        End Get
    End Property

    ''' <summary>
    ''' A double-click on a node opens it the same way as the Open button.
    ''' </summary>
    Private Sub tvwModelList_ItemDoubleClicked(ByVal sender As Object, ByVal e As ModelTreeViewEventArgs) Handles tvwModelList.ItemDoubleClicked
        If tvwModelList.SelectedNode Is Nothing Then
            Exit Sub
        Else

            OpenSelectedModel()
        End If
    End Sub

    ''' <summary>
    ''' Open stays enabled only while a node is selected.
    ''' </summary>
    Private Sub tvwModelList_SelectedItemChanged(ByVal sender As Object, ByVal e As ModelTreeViewEventArgs) Handles tvwModelList.SelectedItemChanged
        btnOpen.Enabled = Not tvwModelList.SelectedNode Is Nothing
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpen.Click

        OpenSelectedModel()

    End Sub

    ''' <summary>
    ''' Uses the file name the task pane holds for the open model. After a successful open it also
    ''' refreshes drive part data and repopulates the list before moving on.
    ''' </summary>
    Private Sub btnCurrentOpenModel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCurrentOpenModel.Click

        If Not IO.File.Exists(mTaskPane.mModelOpenFileName) Then
            GlobalizationHelper.Show(String.Format(Strings.Generic_FileMissing, mTaskPane.mModelOpenFileName), "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        mCurrentProject = Path.GetFileNameWithoutExtension(mTaskPane.mModelOpenFileName)
        mCurrentProjectFileName = mTaskPane.mModelOpenFileName
        mEngine.Group.OpenProject()  ' So that we can test if we can add the file to the part database
        ' A base-name clash with a part stored elsewhere shows a message and stops before anything
        ' is opened.
        If Not OKToAddFile(mCurrentProjectFileName) Then
            GlobalizationHelper.Show(String.Format(Strings.Generic_File_Title_Exists, mCurrentProject), "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        End If

        ' The project name, active model and part data are updated only after SolidWorks reports
        ' the open succeeded.
        If mTaskPane.OpenModelInSolidWorks(mCurrentProjectFileName) Then
            mTaskPane.ProjectModel = mCurrentProject
            mTaskPane.UpdateActiveModel(False)
            mEngine.Group.PartInfo.RefreshDrivePartData()
            Me.PopulateModelList(mCurrentProjectFileName)
            mTaskPane.Wizard.MoveNext()
        End If
    End Sub

    ''' <summary>
    ''' Same checks as the current-model button, but the model list is not repopulated before moving
    ''' on.
    ''' </summary>
    Private Sub btnBrowseNewModel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowseNewModel.Click


        If OpenModelDialog.ShowDialog() = DialogResult.OK Then
            If Not IO.File.Exists(OpenModelDialog.FileName) Then
                GlobalizationHelper.Show(String.Format(Strings.Generic_FileMissing, OpenModelDialog.FileName), "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            mCurrentProject = Path.GetFileNameWithoutExtension(OpenModelDialog.FileName)
            mCurrentProjectFileName = OpenModelDialog.FileName

            mEngine.Group.OpenProject()  ' So that we can test if we can add the file to the part database
            If Not OKToAddFile(mCurrentProjectFileName) Then
                GlobalizationHelper.Show(String.Format(Strings.Generic_File_Title_Exists, mCurrentProject), "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If mTaskPane.OpenModelInSolidWorks(OpenModelDialog.FileName) Then
                mTaskPane.ProjectModel = mCurrentProject
                mTaskPane.UpdateActiveModel(False)
                mEngine.Group.PartInfo.RefreshDrivePartData()
                mTaskPane.Wizard.MoveNext()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets ProjectModel before opening, whereas the other routes set it only after a successful
    ''' open. This route does not call OKToAddFile.
    ''' </summary>
    Private Sub OpenSelectedModel()
        If String.IsNullOrEmpty(SelectedModelToOpen) Then Exit Sub

        'Handle moved files
        If IO.File.Exists(SelectedModelToOpen) Then
            mCurrentProject = Path.GetFileNameWithoutExtension(SelectedModelToOpen)
            mCurrentProjectFileName = SelectedModelToOpen
            mTaskPane.ProjectModel = mCurrentProject '<- mCurrentProject returns project name without path.
            mEngine.Group.OpenProject()

            If mTaskPane.OpenModelInSolidWorks(SelectedModelToOpen) Then
                mTaskPane.Wizard.MoveNext()
            End If
        Else
            ' Only Yes starts relocation; No and Cancel both leave everything unchanged.
            If GlobalizationHelper.Show(String.Format(Strings.Generic_FileMissing_and_Browse, SelectedModelToOpen), "QuadeFenXpress", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information) = DialogResult.Yes Then
                Dim originalFilter As String = OpenModelDialog.Filter
                ' The filter is narrowed to the missing file's exact name, so the user can only
                ' pick a file with the same name. The extension picks the assembly or part label.
                OpenModelDialog.FileName = Path.GetFileName(SelectedModelToOpen)
                If String.Compare(Path.GetExtension(SelectedModelToOpen), Strings.SolidWorks_Assembly_Extension_LowerCase, StringComparison.OrdinalIgnoreCase) = 0 Then
                    OpenModelDialog.Filter = String.Format("SolidWorks Assembly ({0})|{0}", OpenModelDialog.FileName)
                Else
                    OpenModelDialog.Filter = String.Format("SolidWorks Part ({0})|{0}", OpenModelDialog.FileName)
                End If
                Dim relocateResult As DialogResult = OpenModelDialog.ShowDialog()
                ' The original filter is restored whatever the dialog returned, so the browse
                ' button keeps its normal filter.
                OpenModelDialog.Filter = originalFilter
                If relocateResult = DialogResult.OK Then
                    If File.Exists(OpenModelDialog.FileName) AndAlso Me.UpdateLocation(SelectedModelToOpen, OpenModelDialog.FileName) Then
                        ' Sibling assemblies are relocated by folder, from the old model's
                        ' directory to the newly chosen one. The moved model's own type name is
                        ' skipped because its path was just rewritten.
                        UpdateLocationOfChildren(Path.GetDirectoryName(SelectedModelToOpen), Path.GetDirectoryName(OpenModelDialog.FileName), Path.GetFileNameWithoutExtension(SelectedModelToOpen))
                        ' The project is opened again after the stored paths are rewritten and
                        ' before the relocated model is opened.
                        mEngine.Group.OpenProject()
                        mCurrentProject = Path.GetFileNameWithoutExtension(OpenModelDialog.FileName)
                        mCurrentProjectFileName = OpenModelDialog.FileName
                        If mTaskPane.OpenModelInSolidWorks(OpenModelDialog.FileName) Then
                            mTaskPane.ProjectModel = mCurrentProject
                            mTaskPane.Wizard.MoveNext()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

End Class
