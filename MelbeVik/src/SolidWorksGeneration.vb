Imports System.IO
Imports MelbeVik.PartInformation
Imports MelbeVik.Reporting
Imports MelbeVik.Strings

''' <summary>
''' One instance wraps one CAD session. objGroup and mEngine are set on every GenerateModelNow call
''' and read by the helpers it calls, including the drawing re-referencing, so GenerateModelNow must
''' run before those helpers are used.
''' </summary>
Public Class SolidWorksGeneration
    ''' <summary>
    ''' The drawing extension is fixed per instance and appended to every generated drawing name.
    ''' </summary>
    Private MyDrawingFileExtension As String = SolidWorks_Drawing_Extension_LowerCase
    Private objGroup As Group
    Private mEngine As Engine
    Private ProjectFileLocation As String
    Private MyCadApp As SolidWorksApplication 'An instance of the SolidWorks Application

    ''' <summary>
    ''' This is raised after each major step so a form can redraw progress. The report it carries
    ''' may be Nothing.
    ''' </summary>
    Public Event RefreshForm(ByVal MyReport As XMLProcessReportWriter)

    Public Sub New(ByVal swApp As Object)
        MyCadApp = New SolidWorksApplication(swApp)
    End Sub

    ''' <summary>
    ''' Provides access to the SolidWorksApp
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Application() As SolidWorksApplication
        Get
            Return MyCadApp
        End Get
    End Property

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="AssemblyName"></param>
    ''' <param name="clonePart"></param>
    ''' <param name="engine"></param>
    ''' <param name="MyReport"></param>
    ''' <remarks></remarks>
    Public Function GenerateModelNow(ByVal AssemblyName As String, ByVal clonePart As DrivePart, ByVal engine As Engine, ByRef MyReport As XMLProcessReportWriter, ByVal ReportOnPresenceOfFile As Boolean, ByVal LeaveFileOpen As Boolean) As String

        Dim MyOldAssemblyName As String
        Dim strNewPartFileName As String
        objGroup = engine.Group
        mEngine = engine

        'If the file already exists and we are not overwriting it then we don't need to
        'regenerate it. So Warn the user and return the original.
        With clonePart
            ' The master path is captured here and passed on as the old parent name when child
            ' references are pointed back to this parent.
            MyOldAssemblyName = .AssemblyFileName
            'Report on the fact that we could not find the Assembly Name for the part in the Cloned Part Group
            If ReportOnPresenceOfFile Then
                ' Reporting is optional so a nested call can avoid opening a duplicate entry.
                If Not MyReport Is Nothing Then MyReport.WriteStartProcess(.NewFileName, Reporting_New_Model_Required)
                RaiseEvent RefreshForm(MyReport)
            End If

            strNewPartFileName = .NewFileName
            ' An existing target is returned as it stands: it is not opened, driven or saved
            ' again. This is what keeps repeated calls for the same child cheap.
            If File.Exists(strNewPartFileName) Then
                If ReportOnPresenceOfFile AndAlso Not MyReport Is Nothing Then MyReport.WriteEndProcess(True)
                GenerateModelNow = strNewPartFileName
            Else

                ' Only want to do this for an assembly
                If .IsAssembly Then
                    ' Sub-assemblies are generated before the parent is copied, so every renamed
                    ' child file already exists when the parent's references are re-pointed
                    ' further down. Each child goes through GenerateModelNow again, so this
                    ' recursion reaches every level of the tree.
                    EnsureSubAssembliesExist(AssemblyName, clonePart, strNewPartFileName, MyOldAssemblyName, MyReport)
                    RaiseEvent RefreshForm(MyReport)
                    Trace.WriteLine("************************************************************")
                End If

                Trace.WriteLine("About to create file " & .NewFileName)
                ' Overwrite is False. An empty result means the master was missing or the copy
                ' threw, and both cases are already reported.
                strNewPartFileName = CopyFileFromMaster(AssemblyName, clonePart, False, MyReport)

                If strNewPartFileName = String.Empty Then
                    Trace.WriteLine("Unable to create file " & .NewFileName)
                    If ReportOnPresenceOfFile AndAlso Not MyReport Is Nothing Then MyReport.WriteEndProcess(False)
                    GenerateModelNow = String.Empty
                ElseIf Not File.Exists(strNewPartFileName) Then
                    Trace.WriteLine("New file cannot be found -  " & .NewFileName)
                    If ReportOnPresenceOfFile AndAlso Not MyReport Is Nothing Then MyReport.WriteEndProcess(False)
                    GenerateModelNow = String.Empty
                Else
                    Trace.WriteLine("New file created successfully -  " & .NewFileName)


                    RaiseEvent RefreshForm(MyReport)


                    ' Re-pointing happens on the copied file before it is opened.
                    ' EnsureSubAssembliesExist has already generated the children, so the nested
                    ' GenerateModelNow call inside finds their files present and returns their
                    ' paths without rebuilding them.
                    If .IsAssembly Then RereferenceSubAssemblies(AssemblyName, clonePart, strNewPartFileName, MyOldAssemblyName, MyReport)
                    RaiseEvent RefreshForm(MyReport)

                    Trace.WriteLine("About to open file " & strNewPartFileName)

                    ' Only the four error values listed below end generation with an empty result.
                    ' Success and any other value fall through to the driving steps.
                    Select Case OpenFileInCad(strNewPartFileName)
                        Case SolidWorksApplication.FileOpenErrors.FileNotFound
                            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_Unable_to_locate_the_file_The_file_is_not_loaded_or_the_referenced_file_that_is_component_is_suppressed, strNewPartFileName), False)

                            GenerateModelNow = String.Empty
                            Exit Function
                        Case SolidWorksApplication.FileOpenErrors.FutureVersion
                            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_Document_being_opened_is_of_a_future_version, strNewPartFileName), False)

                            GenerateModelNow = String.Empty
                            Exit Function
                        Case SolidWorksApplication.FileOpenErrors.IncorrectFileType
                            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_The_file_being_opened_is_not_a_SolidWorks_File, strNewPartFileName), False)

                            GenerateModelNow = String.Empty
                            Exit Function
                        Case SolidWorksApplication.FileOpenErrors.UnknownError
                            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_An_Unknown_Error_Occurred_Whilst_Opening_This_File, strNewPartFileName), False)

                            GenerateModelNow = String.Empty
                            Exit Function
                        Case SolidWorksApplication.FileOpenErrors.Success
                            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_File_Opened_Successfully, strNewPartFileName), True)
                    End Select

                    ' The feature manager stays disabled through the configuration, property,
                    ' dimension, feature and sub-assembly steps. It is enabled again just before
                    ' the rebuild. All of the open-failure exits above happen before this line, so
                    ' none of them leaves it disabled.
                    MyCadApp.CurrentModel.DisableFeatureManager()

                    RaiseEvent RefreshForm(MyReport) 'This should give a new form if necessary and show the open form

                    Trace.WriteLine("About to Drive Configurations")
                    ' Configurations are switched first, so the later steps act on the model after
                    ' the switch. A True result re-attaches to the new file by name. With no
                    ' configuration, DriveConfigurations returns False and nothing is re-attached.
                    If DriveConfigurations(AssemblyName, clonePart, MyReport) Then MyCadApp.AttachToCurrentFile(strNewPartFileName)

                    Trace.WriteLine("About to Drive Custom Properties")
                    DriveCustomProperties(AssemblyName, clonePart, MyReport)

                    Trace.WriteLine("About to Drive Dimensions")
                    DriveDimensions(AssemblyName, clonePart, MyReport)

                    Trace.WriteLine("About to Drive Features")
                    DriveFeatures(AssemblyName, clonePart, MyReport)

                    If .IsAssembly Then
                        Trace.WriteLine("About to Delete or suppress sub assemblies")
                        DeleteOrSuppressSubAssemblies(AssemblyName, strNewPartFileName, clonePart, MyReport)
                    End If

                    RaiseEvent RefreshForm(MyReport) 'This should give a new form if necessary and show the open form


                    Trace.WriteLine("About to Enable Feature Manager in SolidWorks")
                    MyCadApp.CurrentModel.EnableFeatureManager()

                    Trace.WriteLine("About to rebuild model in SolidWorks")
                    Rebuild()

                    Trace.WriteLine("About to create drawings in SolidWorks")
                    ' Drawings are created after the model is rebuilt. Each drawing copy is
                    ' re-pointed from the master path (.AssemblyFileName) to the new file. The
                    ' generated path is the first argument and the master path the second.
                    If .Drawings.Count > 0 Then CreateDrawings(strNewPartFileName, .AssemblyFileName, .Drawings, clonePart, MyReport)
                    MyCadApp.AttachToCurrentFile("")
                    SaveFile(strNewPartFileName, MyReport)

                    Trace.WriteLine("About to close the file in SolidWorks :- " & strNewPartFileName)

                    'We may be going to use it without closing it.
                    If Not LeaveFileOpen Then CloseFile(strNewPartFileName, MyReport)

                    Trace.WriteLine("Model Generation is complete for file " & strNewPartFileName)
                    Trace.WriteLine("************************************************************")

                    If Not LeaveFileOpen Then
                        If ReportOnPresenceOfFile Then
                            ' The end entry is written only when this call opened the start entry
                            ' and the file was closed.
                            If Not MyReport Is Nothing Then MyReport.WriteEndProcess(True)
                            RaiseEvent RefreshForm(MyReport)
                        End If
                    End If
                    GenerateModelNow = strNewPartFileName

                End If
            End If
        End With
    End Function

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="AssemblyName"></param>
    ''' <param name="MyClone"></param>
    ''' <param name="Overwrite"></param>
    ''' <param name="MyReport"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CopyFileFromMaster(ByVal AssemblyName As String, ByVal MyClone As DrivePart, ByVal Overwrite As Boolean, ByRef MyReport As XMLProcessReportWriter) As String
        Dim OldAssemblyName As String
        Dim NewAssemblyName As String = ""
        Dim CurrentAssemblyName As String = ""

        Try
            OldAssemblyName = MyClone.AssemblyFileName
            NewAssemblyName = MyClone.NewFileName
            'However we need to make sure that the directory that we are about to copy the file to actually exists.
            Directory.CreateDirectory(Path.GetDirectoryName(NewAssemblyName))

            'If the file already exists then do not copy unless we are overwriting it.
            If Not File.Exists(NewAssemblyName) Or Overwrite Then
                ' A missing master gives an empty result, which GenerateModelNow treats as
                ' failure.
                If Not File.Exists(OldAssemblyName) Then
                    If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_could_not_be_found, OldAssemblyName), False)
                    CurrentAssemblyName = ""
                Else
                    File.Copy(OldAssemblyName, NewAssemblyName, Overwrite)
                    If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_created_successfully, NewAssemblyName), True)
                    CurrentAssemblyName = NewAssemblyName
                End If
            Else
                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_is_already_present, OldAssemblyName), True)
                CurrentAssemblyName = NewAssemblyName
            End If
        Catch ex As Exception
            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_could_not_be_created, NewAssemblyName, ex.Message), False)
            CurrentAssemblyName = ""
        End Try
        Return CurrentAssemblyName
    End Function

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="AssemblyName"></param>
    ''' <param name="MyClone"></param>
    ''' <param name="MyReport"></param>
    ''' <remarks></remarks>
    Public Sub DriveCustomProperties(ByVal AssemblyName As String, ByVal MyClone As DrivePart, ByRef MyReport As XMLProcessReportWriter)
        For Each MyCustomProperty As DriveCustomProp In MyClone.CustomProps
            'NOTE here I could disable the Feature Manager
            With MyCustomProperty
                Trace.WriteLine("Driving Custom Property " & .Name & " to be " & .Value)

                MyCadApp.CurrentModel.DriveCustomProperty(.Name, .Value, MyReport)

            End With
        Next
    End Sub

    ''' <summary>
    ''' This method re-references the sub assemblies in the specified assembly.
    ''' </summary>
    ''' <param name="AssemblyName"></param>
    ''' <param name="ParentFileName">Parent filename</param>
    ''' <param name="OldParentname">Old filename</param>
    ''' <remarks></remarks>
    Public Sub RereferenceSubAssemblies(ByVal AssemblyName As String, ByVal clonePart As DrivePart, ByVal ParentFileName As String, ByVal OldParentname As String, ByRef MyReport As XMLProcessReportWriter)
        Dim KAction As KnownActions

        'If we are here then we know that all the sub assemblies exist.
        'So, we should be able to just go straight ahead and re-reference the sub assembly to its new name.
        'The only issue is where the action is not a known action.
        '(At least now a known action is not of type SolidWorksGeneration.KnownActions.NotKnownAction)


        'Find each subassembly
        If clonePart.SubAssemblies.Count > 0 Then
            For Each MySub As DriveSubAssembly In clonePart.SubAssemblies
                With MySub
                    ' Only values that are not action words (delete, hide, show, suppress,
                    ' unsuppress and their aliases) mean a renamed copy of the child. Children
                    ' driven by an action keep their master reference here.
                    ' DeleteOrSuppressSubAssemblies handles them after the parent is open.
                    KAction = ParseKnownAction(.Value)
                    Select Case KAction
                        Case SolidWorksGeneration.KnownActions.NotKnownAction
                            Dim sNewSubFileName As String
                            Dim sOldSubFileName As String
                            'This next line Should Not be required as the sub assembly should already have been created
                            'However, some extreme cases such as sub-sub assemblies may still be being created
                            'Therefore we will call this again and ensure that when it goes for the sub configuration switching
                            'That we have checked if the configuration exists or not and only switch if it exists.
                            sNewSubFileName = GenerateModelNow(.AssemblyType, .DrivePart, mEngine, MyReport, False, False)
                            sOldSubFileName = .OriginalFileName
                            Trace.WriteLine("Re-reference :-Assembly = " & ParentFileName & " :-Old Child = " & sOldSubFileName & " :-New Child = " & sNewSubFileName)
                            'Try to replace child reference in newly renamed assembly with new renamed sub assembly
                            Dim ReplaceResult As Boolean = MyCadApp.ReplaceReferencedDocument(ParentFileName, sOldSubFileName, sNewSubFileName)
                            If Not ReplaceResult Then
                                'If we are here then we could not find the reference or replace the reference for reasons of incompatibility.
                                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_The_file_was_NOT_replaced_with_the_file, Path.GetFileNameWithoutExtension(sOldSubFileName), Path.GetFileNameWithoutExtension(sNewSubFileName)), False)
                            Else
                                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_The_file_was_successfully_replaced_with_the_file, Path.GetFileNameWithoutExtension(sOldSubFileName), Path.GetFileNameWithoutExtension(sNewSubFileName)), True)
                            End If

                            'So if filename is for example: SS1/SS2/SS3/SSA.sldasm
                            'SS3 contains a sub-subassembly called SSB.sldprt
                            'We have already created the new parts and sub assemblies and referenced them appropriately
                            'While creating a new part or sub assembly of the highest level, say SS1, we also create the referenced 
                            'child assemblies.
                            'However when we are copying the sub-assemblies in the new parent container SS1/SS2... we
                            'copy the file SS2 which contains the old SSA.sldasm but as part of the call, we also create 
                            'a new SSA.sldasm referencing the new SSB.sldasm
                            'Therefore we will need to replace the reference in the OLD SSA.sldasm in the new SS2.sldasm with the new SSA.sldasm.
                            'So here we catch it again.
                            MyCadApp.ReplaceReferencedDocument(sNewSubFileName, OldParentname, ParentFileName)
                    End Select
                End With
            Next
        End If
    End Sub

    ''' <summary>
    ''' Ensures that all of the sub assemblies have been created.
    ''' While doing this it also renames the clone
    ''' But it does not switch the configurations or delete the sub assemblies
    ''' This will be done in another sub.
    ''' </summary>
    ''' <param name="AssemblyName"></param>
    ''' <param name="clonePart">Part for which all subassemblies are created here </param>
    ''' <param name="ParentFileName">Parent filename</param>
    ''' <param name="OldParentname">Old filename</param>
    ''' <returns>
    ''' </returns>
    ''' <remarks></remarks>
    Public Function EnsureSubAssembliesExist(ByVal AssemblyName As String, ByVal clonePart As DrivePart, ByVal ParentFileName As String, ByVal OldParentname As String, ByRef MyReport As XMLProcessReportWriter) As Boolean
        Dim KAction As KnownActions

        'Rename all the sub-assemblies without renameing the CurrentSubName
        'Find each subassembly
        'Normally for the main parent we will be calling GenerateModelNow above so we would not get here this time round
        'So Calling GenerateModelNow will in the first instance create the sub assemblies....renamed.
        'So either way we should be renaming any sub assemblies that need renaming and this deals with it!!
        For Each MySub As DriveSubAssembly In clonePart.SubAssemblies
            With MySub

                ' A missing value is stored back as an empty string, so this pass and later passes
                ' over the same sub see a string rather than Nothing.
                If .Value Is Nothing Then .Value = ""

                KAction = ParseKnownAction(.Value)
                Select Case KAction
                    Case SolidWorksGeneration.KnownActions.NotKnownAction
                        ' The generated path, or an empty string when generation failed, is kept
                        ' on the sub for later steps. ReportOnPresenceOfFile is True, so each
                        ' child gets its own start-process entry.
                        .NewFileName = GenerateModelNow(.AssemblyType, .DrivePart, mEngine, MyReport, True, False)
                End Select

            End With
        Next
    End Function

    ''' <summary>
    ''' Deletes or suppresses sub assemblies depending on the result of the rules.
    ''' </summary>
    ''' <param name="AssemblyName"></param>
    ''' <param name="ParentFileName">Parent filename</param>
    ''' <param name="MyClone">The Clone part</param>
    ''' <param name="MyReport">Report XML</param>
    ''' <remarks></remarks>
    Public Sub DeleteOrSuppressSubAssemblies(ByVal AssemblyName As String, ByVal ParentFileName As String, ByVal MyClone As DrivePart, ByRef MyReport As XMLProcessReportWriter)

        'For the ParentFileName - The UnSuppress
        Dim SuppressList As New DriveSubAssemblyCollection
        Dim UnSuppressList As New DriveSubAssemblyCollection
        Dim DeleteList As New DriveSubAssemblyCollection
        Dim HideList As New DriveSubAssemblyCollection
        Dim ShowList As New DriveSubAssemblyCollection
        ' With an upper bound of -1 the array starts empty (Length 0), so
        ' SwitchSubAssyConfiguration receives an empty array when no sub names a configuration.
        Dim MyConfigs(-1) As SolidWorksModel.SubAssyConfig
        ' THere seems to be a bug in SolidWorks VBA where if the sub-assembly has multiple instances and
        ' the sub-assembly itself is not suppressed then the sub assembly is NOT suppressed even if it says
        ' that it successfully suppressed the sub-assembly.
        Dim ConfigString As String

        ' The lists are filled first and applied afterwards in a fixed order: suppress,
        ' unsuppress, delete, hide, show, then the configuration switches. Each list item carries
        ' only AssemblyType. Values that are not action words go into no list.
        For Each MySub As DriveSubAssembly In MyClone.SubAssemblies
            Trace.WriteLine("Driving subassembly " & MySub.AssemblyType & " to be " & MySub.Value)

            Select Case ParseKnownAction(MySub.Value)
                Case KnownActions.Delete
                    Dim dnewDeleteSub As New DriveSubAssembly
                    dnewDeleteSub.AssemblyType = MySub.AssemblyType
                    DeleteList.Add(dnewDeleteSub)
                Case KnownActions.Hide
                    Dim dnewHideSub As New DriveSubAssembly
                    dnewHideSub.AssemblyType = MySub.AssemblyType
                    HideList.Add(dnewHideSub)
                Case KnownActions.Show
                    Dim dnewShowSub As New DriveSubAssembly
                    dnewShowSub.AssemblyType = MySub.AssemblyType
                    ShowList.Add(dnewShowSub)
                Case KnownActions.Suppress
                    Dim dnewSuppressSub As New DriveSubAssembly
                    dnewSuppressSub.AssemblyType = MySub.AssemblyType
                    SuppressList.Add(dnewSuppressSub)
                Case KnownActions.Unsuppress
                    Dim dnewUnSuppressSub As New DriveSubAssembly
                    dnewUnSuppressSub.AssemblyType = MySub.AssemblyType
                    UnSuppressList.Add(dnewUnSuppressSub)
            End Select

            'Now we get to the nitty gritty.  When we open the file in SW that contains this sub-assembly, one of two 
            'things have to happen.  The subassembly exists already or it has just been created.
            'If it exists already, there may be different configurations of it will need exploring.  In this case
            'the sub assembly might be of a configuration type that does not exit.  e.g. Scaled.
            'The important thing is that we are not going to do that here.
            If MySub.DrivePart.Configuration <> "" Then
                ' This grows the array by one slot each pass. Length 0 becomes upper bound 0 (one
                ' slot), and Length 1 becomes upper bound 1. The new slot is always index Length -
                ' 1.
                ReDim Preserve MyConfigs(MyConfigs.Length)

                'Now check to see if the sub-assembly name is actually an expected file.  It may have an asterix in front
                'or both an asterix in front of it and behind it.  The ConfigString is the name of the configuration
                If MySub.Value.StartsWith("*") Then
                    If MySub.Value.Substring(MySub.Value.Length - 1, 1) = "*" Then
                        ConfigString = MySub.Value.Substring(1, MySub.Value.Length - 2) & " " & MySub.AssemblyType
                    Else
                        ConfigString = MySub.Value.Substring(1)
                    End If
                Else
                    ConfigString = MySub.AssemblyType & " " & MySub.Value
                End If

                MyConfigs(MyConfigs.Length - 1).SubAssemblyName = ConfigString
                MyConfigs(MyConfigs.Length - 1).Configuration = MySub.DrivePart.Configuration
            End If
        Next

        'NOTE Here for all subassemblies in SuppressList suppress them.
        MyCadApp.CurrentModel.SuppressParts(SuppressList, MyReport)
        'NOTE Here for all subassemblies in UnSuppressList unsuppress them
        MyCadApp.CurrentModel.UnSuppressParts(UnSuppressList, MyReport)
        ' NOTE Here for all subassemblies in DeleteList delete them
        MyCadApp.CurrentModel.DeleteParts(DeleteList, MyReport)
        'NOTE Here for all subassemblies in HideList hide them
        MyCadApp.CurrentModel.HideParts(HideList, MyReport)
        'NOTE Here for all subassemblies in ShowList show them
        MyCadApp.CurrentModel.ShowParts(ShowList, MyReport)
        ' Now all parts are either Unsuppressed if they are to be Unsuppressed 
        ' or deleted if we are to Delete them.
        ' At this stage therefore we need to re-reference any subassemblies or non assembly parts on the drawing sheets to their new parts
        ' The subassemblies that existed which the people are referring to on the sheets at this stage will have previously been in the 
        ' main assembly as unsuppressed or if suppressed they may still be referred to on the sheets and may therefore have to be Unsuppressed
        ' at this point  i.e. when we re-reference.

        MyCadApp.CurrentModel.SwitchSubAssyConfiguration(MyConfigs, MyReport)

        MyConfigs = Nothing

    End Sub

    ''' <summary>
    ''' Opens the file in the SolidWorksApplication
    ''' </summary>
    ''' <param name="NewFileName">The parent assembly file name</param>
    ''' <returns>A value indicating the outcome of the attempt to open the file.</returns>
    ''' <remarks></remarks>
    Public Function OpenFileInCad(ByVal NewFileName As String) As SolidWorksApplication.FileOpenErrors

        'The application will try to open the file and return a result indicating whether the file was opened or not or the app is not
        'going yet.
        Return MyCadApp.OpenFile(NewFileName)

    End Function

    ''' <summary>
    ''' drives the Dimension values of the clone file after Rule evaluation.
    ''' </summary>
    ''' <param name="MyClone">Parent part for drivingdimensions</param>
    ''' <param name="MyReport">Report writer</param>
    ''' <remarks></remarks>
    Public Sub DriveDimensions(ByVal AssemblyName As String, ByVal MyClone As DrivePart, ByRef MyReport As XMLProcessReportWriter)

        Dim strCADResult As String = ""
        For Each MyDimension As DriveDimension In MyClone.Dimensions
            With MyDimension
                Trace.WriteLine("Driving dimension " & .ParameterName & " (" & .PrettyName & ") to be " & .CurrentValue)

                ' An empty result means the dimension was set. Nothing or any other text means it
                ' was not, and that text is the reason returned by the CAD side.
                strCADResult = MyCadApp.CurrentModel.DriveDimension(Nothing, .ParameterName, .CurrentValue)
                If Not strCADResult Is Nothing Then
                    If strCADResult <> "" Then
                        If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_Dimension_NOT_set_to, .PrettyName, .ParameterName, .CurrentValue, strCADResult), False)
                        Trace.WriteLine("Dimension " & .ParameterName & " (" & .PrettyName & ") NOT set to " & .CurrentValue & "' - " & strCADResult)
                    Else
                        If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_Dimension_set_to, .PrettyName, .ParameterName, .CurrentValue), True)
                    End If
                Else
                    If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_Dimension_NOT_set_to, .PrettyName, .ParameterName, .CurrentValue, strCADResult), False)
                End If

            End With
        Next
    End Sub

    ''' <summary>
    '''    Creates drawings in the ClonePart group based on all the existing drawings in the Master Group.
    ''' </summary>
    ''' <param name="OldFileName">The filename of the generated CAD file</param>
    ''' <param name="NewFileName">The Assembly file name of the MasterCloneGroup.</param>
    ''' <param name="MyDriveDrawings">for each driveDrawing:
    '''    Older name replaced by the Newersuffix and copied into ClonePart file path.
    ''' </param>
    ''' <param name="MyClone">The parent part for drawings</param>
    ''' <param name="MyReport">Report writer</param>
    ''' <returns>True
    ''' </returns>
    ''' <remarks></remarks>
    Public Function CreateDrawings(ByVal NewFileName As String, ByVal OldFileName As String, _
                                    ByVal MyDriveDrawings As DriveDrawingCollection, ByVal MyClone As DrivePart, _
                                    ByRef MyReport As XMLProcessReportWriter) As Boolean


        Dim DrawingOpen As Boolean
        Dim DrawingFailed As Boolean
        Try

            'Changed logic here such that we determine the drawing suffix here not at source.
            Dim strNewDrawingFileName As String
            ' Going by the call in GenerateModelNow, NewFileName is the generated model and
            ' OldFileName is its master. Each drawing copy is re-pointed from OldFileName to
            ' NewFileName.
            For Each Drawing As DriveDrawing In MyClone.Drawings
                ' A "*" in ChangeSuffix makes it the whole drawing name: "*Frame 200" gives "Frame
                ' 200" plus the drawing extension, in the new model's folder. Otherwise the suffix
                ' is appended after a space to the master drawing's name, so master "Frame" with
                ' suffix "200" gives "Frame 200". With a "*" every drawing of this clone maps to
                ' the same file name.
                If MyClone.ChangeSuffix.Contains("*") Then
                    strNewDrawingFileName = Path.Combine(Path.GetDirectoryName(MyClone.NewFileName), MyClone.ChangeSuffix.Replace("*", "") & MyDrawingFileExtension)
                Else
                    strNewDrawingFileName = Path.Combine(Path.GetDirectoryName(MyClone.NewFileName), Path.GetFileNameWithoutExtension(Drawing.DrawingFileName)) & " " & MyClone.ChangeSuffix & MyDrawingFileExtension
                End If

                'Open the file
                If Not MyReport Is Nothing Then MyReport.WriteStartProcess(String.Format(Reporting_Drawing, strNewDrawingFileName), String.Empty)
                ' This marks that a start-process entry is open, so the Catch below can end it as
                ' failed.
                DrawingOpen = True
                If File.Exists(Drawing.DrawingFileName) Then
                    'Copy the Drawing File
                    Try
                        ' File.Copy does not overwrite. An existing target makes it throw, the
                        ' failure is reported, and processing continues with the file already
                        ' there.
                        File.Copy(Drawing.DrawingFileName, strNewDrawingFileName)
                        If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_Drawing_was_copied_successfully, strNewDrawingFileName), True)
                    Catch ex As Exception
                        If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_Drawing_failed_to_be_copied_from_the_master, strNewDrawingFileName), False)
                    End Try

                    'Fix the Links
                    If MyCadApp.ReplaceReferencedDocument(strNewDrawingFileName, OldFileName, NewFileName) Then
                        If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_The_file_was_successfully_replaced_with_the_file, OldFileName, NewFileName), True)
                    Else
                        If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_The_file_was_NOT_replaced_with_the_file, OldFileName, NewFileName), False)

                    End If

                    ' Report is False, so sub-assembly re-pointing inside the drawing is done
                    ' silently.
                    RereferenceSubAssemblies(strNewDrawingFileName, MyClone, MyReport, False)

                    'Open the drawing
                    'NO Need to open a new CAD session as we already have one

                    If File.Exists(strNewDrawingFileName) Then
                        Select Case MyCadApp.OpenFile(strNewDrawingFileName)
                            Case SolidWorksApplication.FileOpenErrors.FileNotFound
                                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_Unable_to_locate_the_file_The_file_is_not_loaded_or_the_referenced_file_that_is_component_is_suppressed, strNewDrawingFileName), False)
                                ' This drawing's entry is ended here and the loop goes on to the
                                ' next drawing.
                                If Not MyReport Is Nothing Then MyReport.WriteEndProcess(False)
                                DrawingOpen = False
                                DrawingFailed = True
                                Continue For
                            Case SolidWorksApplication.FileOpenErrors.FutureVersion
                                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_Document_being_opened_is_of_a_future_version, strNewDrawingFileName), False)
                                If Not MyReport Is Nothing Then MyReport.WriteEndProcess(False)
                                DrawingOpen = False
                                DrawingFailed = True
                                Continue For
                            Case SolidWorksApplication.FileOpenErrors.IncorrectFileType
                                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_The_file_being_opened_is_not_a_SolidWorks_File, strNewDrawingFileName), False)
                                If Not MyReport Is Nothing Then MyReport.WriteEndProcess(False)
                                DrawingOpen = False
                                DrawingFailed = True
                                Continue For
                            Case SolidWorksApplication.FileOpenErrors.UnknownError
                                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_An_Unknown_Error_Occurred_Whilst_Opening_This_File, strNewDrawingFileName), False)
                                If Not MyReport Is Nothing Then MyReport.WriteEndProcess(False)
                                DrawingOpen = False
                                DrawingFailed = True
                                Continue For
                            Case SolidWorksApplication.FileOpenErrors.Success
                                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_File_Opened_Successfully, strNewDrawingFileName), True)
                        End Select


                        'Rebuild the Model
                        Rebuild()

                        'Save the Model
                        SaveFile(strNewDrawingFileName, MyReport)

                        'Close the Model
                        If MyCadApp.CloseFile(strNewDrawingFileName) Then
                            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_The_file_was_closed_successfully, strNewDrawingFileName), True)
                            If Not MyReport Is Nothing Then MyReport.WriteEndProcess(True)
                            DrawingOpen = False
                        Else
                            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_The_file_failed_to_close, strNewDrawingFileName), False)
                            If Not MyReport Is Nothing Then MyReport.WriteEndProcess(False)
                            DrawingOpen = False
                        End If
                    End If

                End If

            Next

            Return Not DrawingFailed
        Catch ex As Exception
            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_An_error_occurred_in_Drawing_creation, ex.Message), False)
            If DrawingOpen Then
                If Not MyReport Is Nothing Then MyReport.WriteEndProcess(False)
            End If

            Trace.WriteLine("*************Exception**************************************************************")
            Trace.WriteLine("An error occurred in Drawing creation - " & ex.Message)
            Trace.WriteLine(ex.ToString)
            Trace.WriteLine("*************Exception**************************************************************")
            Return False
        End Try
    End Function

    Public Sub RereferenceSubAssemblies(ByVal NewDrawingName As String, ByVal MyClone As DrivePart, ByRef MyReport As XMLProcessReportWriter, ByVal Report As Boolean)
        Dim strNewAssemblyFileName As String
        Dim strOldAssemblyFileName As String
        Dim strActionData As String
        Dim AssemblyType As String
        Try
            ' This walks every sub-assembly whatever its value, uses the value as the change
            ' suffix, and recurses into each child's own sub-assemblies. The recursion ends only
            ' at drive parts with no sub-assemblies, so a cycle in the group would never end.
            For Each MySub As DriveSubAssembly In MyClone.SubAssemblies
                strActionData = MySub.Value
                AssemblyType = MySub.AssemblyType

                'Also pass the change suffix here
                Dim MySubDrivePart As DrivePart

                ' This relies on mEngine, which GenerateModelNow sets. Without it the call throws
                ' and the outer Catch stops the loop.
                MySubDrivePart = mEngine.Group.GetDrivePart(AssemblyType, DrivePart.OpenStyle.All, "")
                MySubDrivePart.ChangeSuffix = strActionData
                strNewAssemblyFileName = MySubDrivePart.NewFileName
                strOldAssemblyFileName = MySubDrivePart.AssemblyFileName

                If MyCadApp.ReplaceReferencedDocument(NewDrawingName, strOldAssemblyFileName, strNewAssemblyFileName) Then
                    If Report Then
                        If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_The_file_was_successfully_replaced_with_the_file, strOldAssemblyFileName, strNewAssemblyFileName), True)
                    End If
                Else
                    If Report Then
                        If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_The_file_was_NOT_replaced_with_the_file, strOldAssemblyFileName, strNewAssemblyFileName), False)
                    End If
                End If

                ' Now we get to a problem in SolidWorks.
                ' if we have a main assembly and it has sub-assemblies in it and the sub-assemblies have subsystem and the sub systems have subsystems
                ' we do some recursive magic to get a new subassembly.
                ' We Go in to the Subassembly
                ' Open it 
                ' Build it
                ' Save its drawings
                ' Close it
                ' Go back up
                ' Then in SolidWorks, Lets assume that the main assembly file name is like this
                ' C:\MasterAssembly.sldasm
                ' And its sub assembly is called C:\ABCXYZmain.sldasm
                ' And that assembly has a file C:\ABCXYZmain Subsystem.sldasm
                ' The first sub-assembly has in it a file called C:\ABCXYZmain Subsystem Subsubsystem.sldasm
                ' The above file was copied from the Master assembly called C:\DEFXYZMain Subsystem Subsubsystem.sldasm
                ' So a reference in C:\ABCXYZMain Subsystem to C:\Defxyz Main Masterassembly is replaced by C:\ABCXYZ Main Subsystem Subsubsystem.sldasm
                ' Now if a drawing file is created for this second level assembly.
                ' The file name of that drawing of ABCXYZ Main Subsystem Subsubsystem is something like C:\DEFXYZMain Subsystem Subsubsystem.slddrw
                ' When we re-reference the File we have to be able to choose the above file from some already modified record.
                ' This can be done using and object collection of some type which details ALL the files that have been copied from the MasterAssembly
                ' i.e. all of the File to be copied are collected in a FileCopyCollection.
                ' The FileCopyCollection is a list from right at the beginning of the DrivePart that contains the original file and the destination file
                ' DEF converted to ABC
                ' This PartInformation reports on listing all the parts including that in a subassembly.
                ' So not only are we looking for all new parts that are to be created, we need a list of Old to New file changes.
                ' This would assume that we can look into an Assembly or Drawing and get a List of parts and subassemblies compared to what we have
                ' from the class model or from the control class we have now for this multi-branched assembly model.

                ' And this can be used in a harvester.
                ' Now to all the people that get the new files in the new sub-assembly etc. this will feed into the individual part and assembly
                ' models and populate the data there. e.g. all the custom properties.
                ' So there is a need to make sure that the method used by the vm to find the assembly names can handle the creation of assembly names
                ' not necessarily from the FileCopyCollection but from the AssemblyChangeCollection.
                ' I am going to have to find all the parts in an assembly whether the parts are in subassemblies or not in assemblies.
                ' They are going to have to be read from the files after the files are created.

                'If the part that we have just placed in has sub-assemblies
                'Process them too.

                'Point to the new revised child assembly sw model
                Try
                    'Also re-reference any sub-subs assemblies
                    RereferenceSubAssemblies(NewDrawingName, MySubDrivePart, MyReport, Report)
                Catch ex As Exception
                    ' An exception at a deeper level is only traced, and the loop goes on with the
                    ' next sibling. Exceptions at this level go to the outer Catch, which stops
                    ' the loop.
                    Trace.WriteLine("**********************exception***********************")
                    Trace.WriteLine("Rereferencing Sub assemblies in " & NewDrawingName)
                    Trace.WriteLine("Rereferencing sub assemblies of " & MySubDrivePart.NewFileName)
                    Trace.WriteLine(ex.ToString)
                    Trace.WriteLine("**********************exception***********************")
                End Try

            Next
        Catch ex As Exception
            If Report Then
                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Reporting_An_error_occurred_rereferencing_subassemblies_or_parts_on_the_drawing, ex.Message), False)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Drives the features (Suppressed, unsuppressed and deleted) of the clone file after Rule evaluation.
    ''' </summary>
    ''' <param name="AssemblyName"></param>
    ''' <param name="MyClone"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DriveFeatures(ByVal AssemblyName As String, ByVal MyClone As DrivePart, ByRef MyReport As XMLProcessReportWriter) As String
        Dim strResult As String = ""
        'Driving Features.
        'Three collections here. Unsuppress, Suppress and Delete

        'Before we can attempt to write the feature as True or False, we have to decide if for True it means unsuppress or to feature exists.
        'Well, True always means to make sure it exist.  So for unsuppress.
        'a) If True, UnSuppress the feature. But, if it is a known action we already know what to do,
        ' choose suppress list, unsuppress list or delete list
        'Deleting a feature may require the deleting of several sub features first.
        Dim SuppressFeatureList As New DriveFeatureCollection
        Dim UnsuppressFeatureList As New DriveFeatureCollection
        Dim DeleteFeatureList As New DriveFeatureCollection

        For Each MyDriveFeature As DriveFeature In MyClone.Features
            Dim Result As KnownActions

            Trace.WriteLine("Driving feature " & MyDriveFeature.ParameterName & " to be " & MyDriveFeature.CurrentValue)

            Dim MyUpperString As String = MyDriveFeature.CurrentValue

            'Establish whether we need to create or delete an override as part of the instruction.

            Dim SecondStringPosn As Integer
            Dim ActionString As String
            Dim ValueString As String
            ActionString = MyUpperString
            ' Only the text before the first "|" decides the action: "u|5" gives "u", which parses
            ' as Unsuppress. Without a "|", the whole value is the action.
            SecondStringPosn = ActionString.IndexOf("|"c)
            If SecondStringPosn = -1 Then
                'No second string member - There is just one action here
            Else
                'The are instructions for values here.  
                'Thus far all of the actions have been one word actions so we can split by space, comma or bar.
                ActionString = MyUpperString.Substring(0, SecondStringPosn)
                ValueString = MyUpperString.Substring(SecondStringPosn + 1)
            End If

            ' Hide, Show and unknown values are ignored for features.
            Result = ParseKnownAction(ActionString)
            Select Case Result
                Case KnownActions.Unsuppress
                    Dim dnewUnsuppressFeature As New DriveFeature
                    dnewUnsuppressFeature.ParameterName = MyDriveFeature.ParameterName
                    UnsuppressFeatureList.Add(dnewUnsuppressFeature)
                Case KnownActions.Suppress
                    Dim dnewSuppressFeature As New DriveFeature
                    dnewSuppressFeature.ParameterName = MyDriveFeature.ParameterName
                    SuppressFeatureList.Add(dnewSuppressFeature)
                Case KnownActions.Delete
                    Dim dnewDeleteFeature As New DriveFeature
                    dnewDeleteFeature.ParameterName = MyDriveFeature.ParameterName
                    DeleteFeatureList.Add(dnewDeleteFeature)
            End Select

        Next
        ' Delete the features in the Delete Feature List
        If Not MyCadApp.CurrentModel.DeleteFeatures(DeleteFeatureList, MyReport) Then
            Trace.WriteLine("Error in Feature Deletion")
        End If

        ' UnSuppress the features in the unsuppress Features List
        strResult = MyCadApp.CurrentModel.UnSuppressFeatures(UnsuppressFeatureList, MyReport)
        If strResult <> "" Then
            Trace.WriteLine("Unable to unsuppress - " & " " & strResult)
        End If

        ' Suppress the features in the Suppress Feature list
        strResult = MyCadApp.CurrentModel.SuppressFeatures(SuppressFeatureList, MyReport)
        If strResult <> "" Then
            Trace.WriteLine("Unable to unsuppress - " & " " & strResult)
        End If
        Return strResult
    End Function

    ''' <summary>
    ''' Drives Configuration in the clones and subassemblies
    ''' </summary>
    ''' <param name="AssemblyName"></param>
    ''' <param name="MyClone"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DriveConfigurations(ByVal AssemblyName As String, ByVal MyClone As DrivePart, ByRef MyReport As XMLProcessReportWriter) As Boolean
        Dim ConfigValue As String
        ConfigValue = MyClone.Configuration
        ' A missing configuration is treated as empty. In that case the function ends without a
        ' Return and yields False.
        If ConfigValue Is Nothing Then ConfigValue = ""
        Trace.WriteLine("About to Switch Configuration to " & ConfigValue)
        If ConfigValue.Length > 0 Then
            ' A leading "*" enables the feature manager before switching, even though
            ' GenerateModelNow disabled it for the driving steps. It stays enabled for the
            ' remaining steps.
            If ConfigValue(0) = "*" Then
                MyCadApp.CurrentModel.EnableFeatureManager()
            End If
            Return MyCadApp.CurrentModel.SwitchConfiguration("", ConfigValue, True, True, MyReport)
        End If
    End Function

    ''' <summary>
    ''' Forces the Rebuild of the current model
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Rebuild() As Boolean
        Return MyCadApp.CurrentModel.RebuildModel
    End Function

    ''' <summary>
    ''' Saves the file
    ''' </summary>
    ''' <param name="NewFileName"></param>
    ''' <param name="MyReport"></param>
    ''' <remarks></remarks>
    Public Sub SaveFile(ByVal NewFileName As String, ByRef MyReport As XMLProcessReportWriter)
        'Save the file
        If Not MyCadApp Is Nothing Then
            ' This saves whatever model is current in MyCadApp, so the intended file must be the
            ' current one when this is called.
            If Not MyCadApp.CurrentModel Is Nothing Then
                MyCadApp.CurrentModel.SaveModel(MyReport)
            Else
                Trace.WriteLine(Reporting_File_save_operation_failed)
                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(Reporting_File_save_operation_failed, False)
            End If
        Else
            Trace.WriteLine(Reporting_File_save_operation_failed)
            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(Reporting_File_save_operation_failed, False)
        End If
    End Sub

    ''' <summary>
    ''' Save the file with a new name.
    ''' This option is only to be used, if there is a sub-file in a main assembly that needs to be generated
    ''' but has been generated before and moved elsewhere.
    ''' </summary>
    ''' <param name="NewFileName">The new name of the CAD file</param>
    ''' <param name="MyReport">The report writer</param>
    ''' <returns>
    ''' </returns>
    ''' <remarks></remarks>
    Public Function SaveFileAs(ByVal NewFileName As String, ByRef MyReport As XMLProcessReportWriter) As Boolean

        If MyCadApp Is Nothing Then
            If Not MyReport Is Nothing Then
                MyReport.WriteUpdateProcess(Reporting_File_save_operation_failed, False)
                Trace.WriteLine(Reporting_File_save_operation_failed)
            End If
            Return False
        Else
            If MyCadApp.CurrentModel Is Nothing Then
                If Not MyReport Is Nothing Then
                    MyReport.WriteUpdateProcess(Reporting_File_save_operation_failed, False)
                    Trace.WriteLine("File save operation failed - Current Model not found")
                End If
                Return False
            Else
                If MyCadApp.CurrentModel.SaveModelAs(NewFileName, MyReport) Then
                    If Not MyReport Is Nothing Then
                        MyReport.WriteUpdateProcess(Reporting_File_save_operation_successful, True)
                        Trace.WriteLine("File save operation successful")
                    End If
                    Return True
                Else
                    If Not MyReport Is Nothing Then
                        MyReport.WriteUpdateProcess(Reporting_File_save_operation_failed, False)
                        Trace.WriteLine("File save operation failed")
                    End If
                    Return False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Closes the file with the specified name in the Solid
    ''' </summary>
    ''' <param name="NewFileName">The file name that we want to close.</param>
    ''' <returns>true if it is successfully closed, false if not, or us not found.</returns>
    ''' <remarks></remarks>
    Public Function CloseFile(ByVal NewFileName As String, ByRef MyReport As XMLProcessReportWriter) As Boolean
        If Not MyCadApp Is Nothing Then
            If MyCadApp.CloseFile(NewFileName) Then
                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(Reporting_The_file_was_closed_successfully, True)
                Return True
            Else
                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(Reporting_The_file_failed_to_close, False)
                Return False
            End If
        Else
            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(Reporting_The_file_failed_to_close, False)
            Return False
        End If
    End Function

    'Now that we have all the files to replace in a separate class, we could call a reference file method of the CadApp
    'But this is not yet done.

    ''' <summary>
    ''' Re-references an unsuppressed or unhid child CAD file to its parent. 
    ''' </summary>
    ''' <param name="Parent">File name of parent assembly </param>
    ''' <param name="OldChild">File name of the unsuppressed child to be Re-referenced</param>
    ''' <param name="NewChild">File name of the unhid child to be re-referenced</param>
    ''' <returns>Always False</returns>
    ''' <remarks></remarks>
    Public Function RereferenceCADFiles(ByVal Parent As String, ByVal OldChild As String, ByVal NewChild As String) As Boolean
        'Do The Main Replace, this may not work on all cases.
        MyCadApp.ReplaceReferencedDocument(Parent, OldChild, NewChild)
    End Function

    ''' <summary>
    ''' The match ignores case and the first matching branch wins. Nothing never matches, because
    ''' String.Compare orders Nothing before any string, so it gives NotKnownAction. Anything that
    ''' is not an action word, such as a suffix or a configuration name, also gives NotKnownAction,
    ''' which EnsureSubAssembliesExist reads as "make a renamed copy".
    ''' </summary>
    Public Shared Function ParseKnownAction(ByVal actionName As String) As SolidWorksGeneration.KnownActions
        If String.Compare(actionName, RuleResult_Delete_LowerCase, StringComparison.OrdinalIgnoreCase) = 0 OrElse _
                        String.Compare(actionName, "delete", StringComparison.OrdinalIgnoreCase) = 0 Then
            Return SolidWorksGeneration.KnownActions.Delete
        ElseIf String.Compare(actionName, RuleResult_Hide_LowerCase, StringComparison.OrdinalIgnoreCase) = 0 OrElse _
                    String.Compare(actionName, "hide", StringComparison.OrdinalIgnoreCase) = 0 Then
            Return SolidWorksGeneration.KnownActions.Hide
        ElseIf String.Compare(actionName, RuleResult_Show_LowerCase, StringComparison.OrdinalIgnoreCase) = 0 OrElse _
                   String.Compare(actionName, "show", StringComparison.OrdinalIgnoreCase) = 0 Then
            Return SolidWorksGeneration.KnownActions.Show
        ElseIf String.Compare(actionName, RuleResult_Suppress_LowerCase, StringComparison.OrdinalIgnoreCase) = 0 OrElse _
                 String.Compare(actionName, RuleResult_s_LowerCase, StringComparison.OrdinalIgnoreCase) = 0 OrElse _
                 String.Compare(actionName, RuleResult_False_LowerCase, StringComparison.OrdinalIgnoreCase) = 0 OrElse _
                    String.Compare(actionName, "suppress", StringComparison.OrdinalIgnoreCase) = 0 OrElse _
                 String.Compare(actionName, "s", StringComparison.OrdinalIgnoreCase) = 0 OrElse _
                 String.Compare(actionName, "false", StringComparison.OrdinalIgnoreCase) = 0 Then
            ' Besides the word itself, "s" and "false" also return Suppress.
            Return SolidWorksGeneration.KnownActions.Suppress
        ElseIf String.Compare(actionName, RuleResult_Unsuppress_LowerCase, StringComparison.OrdinalIgnoreCase) = 0 OrElse _
                String.Compare(actionName, RuleResult_u_LowerCase, StringComparison.OrdinalIgnoreCase) = 0 OrElse _
                String.Compare(actionName, RuleResult_True_LowerCase, StringComparison.OrdinalIgnoreCase) = 0 OrElse _
                    String.Compare(actionName, "unsuppress", StringComparison.OrdinalIgnoreCase) = 0 OrElse _
                String.Compare(actionName, "u", StringComparison.OrdinalIgnoreCase) = 0 OrElse _
                String.Compare(actionName, "true", StringComparison.OrdinalIgnoreCase) = 0 Then
            ' "u" and "true" return Unsuppress, so a Boolean rule result of True keeps a feature
            ' or sub-assembly active.
            Return SolidWorksGeneration.KnownActions.Unsuppress
        Else
            Return SolidWorksGeneration.KnownActions.NotKnownAction

        End If
    End Function

    Public Enum KnownActions As Integer
        ''' <summary>
        ''' NotKnownAction is 0, the default value of an unset KnownActions variable.
        ''' </summary>
        NotKnownAction = 0
        Delete = 1
        Hide = 2
        Show = 3
        Suppress = 4
        Unsuppress = 5
    End Enum

    ' Unsuppressing of a sub-assembly likely will be the sub system or something like that.
    ' If it is unsuppressed then an assumption must be made that the sub-assembly exists either because:
    ' - It is the part of the Master group and must thereforce exist.
    ' - It is dynamically created using the subsystem suffixes and this is assumed to exist
    ' - It is dynamically created using the other data collection and this is assumed to exist
    ' If the suffix CHANGES then we assume that the owner is taking dynamic action to change the suffix in order to create a sub-assembly.
    ' - So the subassembly is likely NOT to be present in the Master group.

End Class
