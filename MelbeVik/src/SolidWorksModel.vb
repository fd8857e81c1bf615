' Wraps one open SolidWorks document (ModelDoc2) and applies batch edits to it: switching the
' active configuration and the configurations referenced by top-level components, driving
' dimension values and tolerances, suppressing, unsuppressing or deleting features, setting custom
' properties, and deleting, suppressing, hiding or showing top-level components, then rebuilding
' and saving. Most methods act on the document given to the constructor, and GetFeature also
' depends on the document type captured there. The feature and component methods build a selection
' in the document, run one command on the whole selection and clear it again, so they all share
' the document's selection state. Outcomes go to an optional report writer. Most methods only skip
' reporting when it is Nothing, but SuppressFeatures also skips its suppressed-state check.
Imports System.IO
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class SolidWorksModel
    Implements IDisposable

    ''' <summary>
    ''' Set by the first Dispose call so that later calls do nothing.
    ''' </summary>
    Private boolDispose As Boolean = False

    ''' <summary>
    ''' Dispose sets this to Nothing. ManipulateParts checks for that and returns; the other methods
    ''' do not check it.
    ''' </summary>
    Private MyModelDoc As ModelDoc2
    Private swSelMgr As SelectionMgr
    ''' <summary>
    ''' swPart and swAssy are the same document seen through the part or the assembly interface. At
    ''' most one is set, chosen by DocType in the constructor, and GetFeature reads whichever one
    ''' matches.
    ''' </summary>
    Private swPart As PartDoc
    Private swAssy As AssemblyDoc
    ''' <summary>
    ''' Captured once in the constructor. GetFeature uses it to choose between swAssy and swPart.
    ''' </summary>
    Private DocType As swDocumentTypes_e

    Friend Sub New(ByVal ModelDoc As ModelDoc2)
        MyModelDoc = ModelDoc
        ' GetType here is the document's own ModelDoc2 method, which returns its document type,
        ' not .NET's Object.GetType.
        DocType = MyModelDoc.GetType

        ' A drawing or any other type leaves both swAssy and swPart as Nothing, so GetFeature
        ' cannot be used on it.
        If DocType = swDocumentTypes_e.swDocASSEMBLY Then
            swAssy = ModelDoc
        ElseIf DocType = swDocumentTypes_e.swDocPART Then
            swPart = ModelDoc
        End If
    End Sub

#Region "Utilities"

    ''' <summary>
    ''' Nothing turns the feature tree back on automatically, so each Disable call needs a matching
    ''' Enable call, including on error paths.
    ''' </summary>
    Public Sub DisableFeatureManager()
        MyModelDoc.FeatureManager.EnableFeatureTree = False
    End Sub

    Public Sub EnableFeatureManager()
        MyModelDoc.FeatureManager.EnableFeatureTree = True
    End Sub

#End Region

#Region "Configuration Switching"

    ''' <summary>
    ''' Activates the configuration named by ConfigName and returns True only when
    ''' ShowConfiguration2 reports success. A leading "*" is stripped first, so "*Long" and "Long"
    ''' ask for the same configuration.
    ''' </summary>
    Public Function SwitchConfiguration(ByVal AssemblyName As String, ByVal ConfigName As String, ByVal DeleteDesignTable As Boolean, ByVal DeleteUnusedConfigs As Boolean, ByRef MyReport As Reporting.XMLProcessReportWriter) As Boolean

        Dim ConfigFound As Boolean
        Dim NumConfigs As Integer
        Dim Names() As String
        Dim ConfigIndex As Integer
        Dim WasSuccessful As Boolean
        Dim strCurrentConfig As String = String.Empty


        Dim ReturnValue As Boolean = False

        ' "*" alone or an empty name skips all work. The function then ends without a Return,
        ' which yields the default False.
        If ConfigName <> "*" AndAlso ConfigName <> "" Then
            Try

                Dim MyConfigName As String

                ' Example: "*Default" becomes "Default", while "Default" is used as given.
                ' ConfigName(0) is safe because the empty string was excluded above.
                If ConfigName(0) = "*" Then
                    MyConfigName = ConfigName.Substring(1)
                Else
                    MyConfigName = ConfigName
                End If

                'Get the number of cofigurations that exist in the model

                NumConfigs = MyModelDoc.GetConfigurationCount()

                ' Return an array of configuration names from the indicated part.

                Names = CType(MyModelDoc.GetConfigurationNames, String())

                strCurrentConfig = ""

                ' With a single configuration nothing is switched; the name is only compared and
                ' the outcome reported.
                If NumConfigs = 1 Then

                    'If there is only one configuration then get the name and check to see whether it is the one that we want
                    'If not then generate an error as we cannot change the name

                    strCurrentConfig = Names(0)
                    If Not MyReport Is Nothing Then

                        If strCurrentConfig = MyConfigName Then
                            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Configuration_already_set_to, MyConfigName), True)
                        Else
                            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Unable_to_find_configuration, MyConfigName), False)
                        End If

                    End If


                Else

                    'Otherwise we need to run through the list of configurations to find out which one is the one that we want
                    For ConfigIndex = 0 To NumConfigs - 1

                        ' Names holds NumConfigs entries from GetConfigurationNames. Example: for
                        ' names {"Default", "Long"} and "*Long", the loop stops at index 1 with
                        ' ConfigFound True.
                        strCurrentConfig = Names(ConfigIndex)

                        If strCurrentConfig = MyConfigName Then
                            ' We have found the configuration that we want so exit the loop
                            ConfigFound = True
                            Exit For

                        End If

                    Next ConfigIndex

                    If ConfigFound Then

                        ' The configuration is shown even when it is already active, and the
                        ' result comes from ShowConfiguration2 alone.
                        WasSuccessful = MyModelDoc.ShowConfiguration2(MyConfigName)
                        ReturnValue = WasSuccessful

                        If Not MyReport Is Nothing Then

                            If WasSuccessful = True Then
                                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Configuration_switched_to, MyConfigName), True)
                            Else
                                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Unable_to_switch_configuration_to, MyConfigName), False)
                            End If

                        End If

                    Else
                        If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Unable_to_find_configuration, MyConfigName), False)
                        ' Leaves with the default False, after reporting that the name was not
                        ' found.
                        Exit Function
                    End If

                End If

                Return ReturnValue

            Catch ex As Exception

                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Unable_to_switch_configuration_to, strCurrentConfig), False)

            End Try

            Return ReturnValue

        End If

    End Function

#End Region

#Region "Subassembly Configuration Switching"


    ''' <summary>
    ''' One requested change. SubAssemblyName is compared with a top-level component's file name,
    ''' minus folder and extension. Configuration names the configuration to reference and may carry
    ''' a leading "*".
    ''' </summary>
    Public Structure SubAssyConfig

        Dim ParentName As String
        Dim SubAssemblyName As String
        Dim Configuration As String

    End Structure


    ''' <summary>
    ''' Applies each entry to every top-level component whose file name matches, sets that
    ''' component's referenced configuration, then reads it back to confirm. Entries run in order,
    ''' so a later entry for the same component overrides an earlier one. A failure on one component
    ''' is reported and the loops go on; only a failure to get the component list ends the whole
    ''' call.
    ''' </summary>
    Public Sub SwitchSubAssyConfiguration(ByVal Config() As SubAssyConfig, ByRef MyReport As Reporting.XMLProcessReportWriter)

        Dim vChild As Object()
        Dim swChildComp As Component2

        Try

            ' Takes the root component of the active configuration. GetChildren gives only its
            ' direct children, so components nested inside subassemblies are never matched.
            vChild = CType(CType(CType(MyModelDoc.GetActiveConfiguration, IConfiguration).GetRootComponent, Component2).GetChildren, Object())

            If vChild IsNot Nothing Then

                For Each SubAssy As SubAssyConfig In Config

                    Dim strConfigName As String = SubAssy.Configuration

                    ' An entry with a blank configuration is skipped entirely.
                    If strConfigName.Trim <> "" Then
                        ' Example: "*Short" becomes "Short". The exception message below still
                        ' reports the unstripped SubAssy.Configuration.
                        If (strConfigName(0) = "*"c) Then
                            strConfigName = strConfigName.Substring(1)
                        End If


                        For i As Integer = 0 To UBound(vChild)

                            swChildComp = vChild(i)

                            Try

                                ' Example: a component whose path ends in "Frame.SLDASM" matches
                                ' SubAssemblyName "Frame". Several instances of the same file all
                                ' match, and each one is changed.
                                If Path.GetFileNameWithoutExtension(Path.GetFileName(swChildComp.GetPathName())) = SubAssy.SubAssemblyName Then

                                    If swChildComp.ReferencedConfiguration = strConfigName Then

                                        If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_The_configuration_for_is_already_set_to_be, SubAssy.SubAssemblyName, strConfigName), True)

                                    Else
                                        swChildComp.ReferencedConfiguration = strConfigName
                                        ' The property is read back rather than trusted, so a
                                        ' value SolidWorks did not accept is reported as a
                                        ' failure.
                                        If swChildComp.ReferencedConfiguration = strConfigName Then


                                            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_The_switching_of_the_configuration_for_to_be_was_successful, SubAssy.SubAssemblyName, strConfigName), True)

                                        Else

                                            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_The_switching_of_the_configuration_for_to_be_failed, SubAssy.SubAssemblyName, strConfigName), False)

                                        End If

                                    End If

                                End If

                            Catch ex As Exception

                                ' Caught per component, so one bad component does not stop the
                                ' remaining children or entries.
                                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_The_switching_of_the_configuration_for_to_be_failed_WithException, SubAssy.SubAssemblyName, SubAssy.Configuration, ex.Message), False)

                            End Try

                        Next

                    End If


                Next

            End If

        Catch ex As Exception

            ' Reached only when getting the active configuration, root component or children
            ' throws.
            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_The_switching_of_configurations_of_parts_or_subassemblies_failed_completelly, ex.Message), False)

        End Try

        vChild = Nothing
        swChildComp = Nothing

    End Sub

#End Region

#Region "Save Model"
    ''' <summary>
    ''' Rebuilds the document and zooms the view to fit. True only means neither call threw.
    ''' </summary>
    Public Function RebuildModel() As Boolean

        Try

            ' False asks for a rebuild of all levels, not just the top level.
            MyModelDoc.ForceRebuild3(False)
            MyModelDoc.ViewZoomtofit2()

            Return True


        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>
    ''' An exception, or Save3 returning False, counts as failure. Warnings are not examined.
    ''' </summary>
    Public Function SaveModel(ByRef MyReport As Reporting.XMLProcessReportWriter) As Boolean

        ' Output arguments filled by Save3; their contents are not inspected.
        Dim Errors As Integer
        Dim Warnings As Integer

        Try

            ' True limits this rebuild to the top level before saving.
            MyModelDoc.ForceRebuild3(True)
            ' The Silent option keeps SolidWorks from showing dialogs during an unattended save.
            If Not MyModelDoc.Save3(swSaveAsOptions_e.swSaveAsOptions_Silent, Errors, Warnings) Then
                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(Strings.Reporting_File_save_operation_failed, False)
                Return False
            End If

            If Not MyReport Is Nothing Then

                MyReport.WriteUpdateProcess(Strings.Reporting_File_save_operation_successful, True)

            End If


            Return True


        Catch ex As Exception

            If Not MyReport Is Nothing Then

                MyReport.WriteUpdateProcess(Strings.Reporting_File_save_operation_failed, False)

            End If


            Return False

        End Try

    End Function
    ''' <summary>
    ''' Rebuilds all levels, then saves. Unlike SaveModel, success here only means that nothing
    ''' threw, because the value Save2 returns is not checked.
    ''' </summary>
    Public Function SaveTopLevelModel(ByRef MyReport As Reporting.XMLProcessReportWriter) As Boolean
        Try

            MyModelDoc.ForceRebuild3(False)
            ' True runs the save silently, without dialogs.
            MyModelDoc.Save2(True)

            If Not MyReport Is Nothing Then

                MyReport.WriteUpdateProcess(Strings.Reporting_File_save_operation_successful, True)

            End If


            Return True


        Catch ex As Exception

            If Not MyReport Is Nothing Then
                MyReport.WriteUpdateProcess(Strings.Reporting_File_save_operation_failed, False)
            End If


            Return False

        End Try

    End Function
    ''' <summary>
    ''' Saves under WhichFileName and reports failure when SaveAs4 returns False or throws. The
    ''' Errors and Warnings outputs are not examined.
    ''' </summary>
    Public Function SaveModelAs(ByVal WhichFileName As String, ByRef MyReport As Reporting.XMLProcessReportWriter) As Boolean

        Dim Errors As Integer
        Dim Warnings As Integer

        Try

            If Not MyModelDoc.SaveAs4(WhichFileName, 0, swSaveAsOptions_e.swSaveAsOptions_Silent, Errors, Warnings) Then
                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(Strings.Reporting_File_save_operation_failed, False)
                Return False
            End If

            If Not MyReport Is Nothing Then

                MyReport.WriteUpdateProcess(Strings.Reporting_File_save_operation_successful, True)

            End If


            Return True


        Catch ex As Exception

            If Not MyReport Is Nothing Then

                MyReport.WriteUpdateProcess(Strings.Reporting_File_save_operation_failed, False)

            End If


            Return False

        End Try

    End Function

#End Region

#Region "Dimension Driving"

    ''' <summary>
    ''' Sets dimension DimensionName, as found by ModelDoc2.Parameter, in ModelDoc, or in this
    ''' wrapper's document when ModelDoc is Nothing. Returns String.Empty on success or a message
    ''' from Strings. Value is either a plain number, applied to all configurations, or
    ''' "value|lower|upper|type", which also sets tolerances and applies the value in specific
    ''' configurations. An empty Value changes nothing.
    ''' </summary>
    Public Function DriveDimension(ByVal ModelDoc As ModelDoc2, ByVal DimensionName As String, ByVal Value As String) As String

        ' 100 is a sentinel. It stays 100 only when an exception occurs before SetUserValueIn2
        ' returns, which the catch below maps to the tolerance-error message.
        Dim ReturnValue As Integer = 100
        Dim Splitarray() As String
        Dim strValue As String
        Dim strLower As String
        Dim strUpper As String
        Dim strToleranceType As String

        If ModelDoc Is Nothing Then ModelDoc = MyModelDoc

        ' "> 0" means a pipe at position 0 is not counted. "|0.1" falls to the plain branch, where
        ' CDbl fails and the generic unknown-error message comes back.
        If Value.IndexOfAny("|".ToCharArray) > 0 Then

            ' Example: "25|0.05|0.1|2" gives strValue "25", strLower "0.05", strUpper "0.1" and
            ' strToleranceType "2".
            Splitarray = Value.Split("|".ToCharArray)

            strValue = Splitarray(0)

            ' A missing piece makes the index throw, and the catch turns it into "". Example:
            ' "25|0.05" leaves strUpper and strToleranceType empty.
            Try
                strLower = Splitarray(1)
            Catch ex As Exception
                strLower = ""
            End Try

            Try
                strUpper = Splitarray(2)
            Catch ex As Exception
                strUpper = ""
            End Try

            Try
                strToleranceType = Splitarray(3)
            Catch ex As Exception
                strToleranceType = ""
            End Try

            Try

                ' The parameter is looked up again for each call below. CDbl parses with the
                ' current culture, so the decimal separator follows the machine settings.
                ReturnValue = CType(ModelDoc.Parameter(DimensionName), IDimension).SetUserValueIn2(ModelDoc, CDbl(strValue), swSetValueInConfiguration_e.swSetValue_InSpecificConfigurations)

                ' An empty type leaves the dimension's tolerance type unchanged.
                If strToleranceType <> "" Then
                    CType(ModelDoc.Parameter(DimensionName), IDimension).SetToleranceType(CInt(strToleranceType))
                End If

                ' Runs even without a tolerance type. If the lower or upper part is empty, CDbl
                ' throws here, after the value itself has already been set.
                CType(ModelDoc.Parameter(DimensionName), IDimension).SetToleranceValues(CDbl(strLower), CDbl(strUpper))


                ' The status from SetUserValueIn2 is not examined on this path; it matters only
                ' when a later step throws.
                Return String.Empty

            Catch ex As Exception

                ' ReturnValue holds the status SetUserValueIn2 returned, or still 100 if that call
                ' or the lookup threw. Example: for "25|0.05", the value is set with status 0,
                ' CDbl("") then throws, and the result is String.Empty.
                Select Case ReturnValue

                    Case 0
                        Return String.Empty

                    Case 100
                        Return Strings.SolidWorks_Dimension_Error_An_Unknown_Error_Occurred_Calculating_Tolerances_for_this_Dimension

                    Case 1
                        Return Strings.SolidWorks_Error_Failed_for_an_unknown_reason

                    Case 2
                        Return Strings.SolidWorks_Error_Not_a_valid_value_for_change_parameter

                    Case 3
                        Return Strings.SolidWorks_Error_Cannot_be_done_on_a_dimension_driven_by_geometry

                    Case 4
                        Return Strings.SolidWorks_Error_Model_must_be_loaded_in_order_to_set_this_value

                    Case Else
                        Return Strings.An_Unknown_Error_Occurred_Selecting_this_Dimension

                End Select

            End Try


        ElseIf Value <> "" Then

            Try

                ' Plain-number branch: no tolerances are touched, and the value goes to all
                ' configurations.
                ReturnValue = CType(ModelDoc.Parameter(DimensionName), IDimension).SetUserValueIn2(ModelDoc, CDbl(Value), swSetValueInConfiguration_e.swSetValue_InAllConfigurations)

                ' 0 means success. Each listed status maps to a fixed message, and any other
                ' status maps to the generic one.
                Select Case ReturnValue

                    Case 0
                        Return String.Empty

                    Case 100
                        Return Strings.SolidWorks_Dimension_Error_An_Unknown_Error_Occurred_Calculating_Tolerances_for_this_Dimension

                    Case 1
                        Return Strings.SolidWorks_Error_Failed_for_an_unknown_reason

                    Case 2
                        Return Strings.SolidWorks_Error_Not_a_valid_value_for_change_parameter

                    Case 3
                        Return Strings.SolidWorks_Error_Cannot_be_done_on_a_dimension_driven_by_geometry

                    Case 4
                        Return Strings.SolidWorks_Error_Model_must_be_loaded_in_order_to_set_this_value

                    Case Else
                        Return Strings.An_Unknown_Error_Occurred_Selecting_this_Dimension

                End Select

            Catch ex As Exception

                ' Reached when the lookup finds no dimension, the cast fails or CDbl cannot parse
                ' Value.
                Return Strings.An_Unknown_Error_Occurred_Selecting_this_Dimension

            End Try

        End If

        Return String.Empty

    End Function

#End Region

#Region "Feature Suppression / Unsuppression"

    ''' <summary>
    ''' Selects every listed feature and suppresses them all with one EditSuppress2 call. Returns
    ''' the names whose lookup or selection threw, each prefixed with " - ". For features A and B
    ''' where B does not exist, the result is " - B". A missing name gives Nothing from GetFeature,
    ''' and the next call on it throws, which lands the name in that list.
    ''' </summary>
    Public Function SuppressFeatures(ByVal SuppressionFeatures As PartInformation.DriveFeatureCollection, ByRef MyReport As Reporting.XMLProcessReportWriter) As String

        Dim swFeat As Feature
        Dim AtLeastOneFeature As Boolean = False
        Dim FailedFeatures As String = ""
        ' Mark passed to Select2, starting at 1. It goes up once per attempted selection,
        ' including when Select2 returns False.
        Dim ItemIndex As Integer = 1

        Try

            ' Starts from an empty selection so that EditSuppress2 acts only on the features
            ' selected below.
            MyModelDoc.ClearSelection2(True)

            For Each DriveFeature As PartInformation.DriveFeature In SuppressionFeatures

                If DriveFeature.ParameterName <> "" Then

                    Try
                        swFeat = GetFeature(DriveFeature.ParameterName)

                        ' Without a report, the suppressed state and the Select2 result are not
                        ' checked, and every feature found counts as selected.
                        If MyReport Is Nothing Then
                            swFeat.Select2(True, ItemIndex)
                            AtLeastOneFeature = True
                            ItemIndex = ItemIndex + 1
                        Else
                            If swFeat.IsSuppressed() = False Then

                                If swFeat.Select2(True, ItemIndex) = True Then
                                    If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Feature_selected, DriveFeature.ParameterName), True)
                                    AtLeastOneFeature = True
                                Else
                                    If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Feature_not_found, DriveFeature.ParameterName), False)
                                End If

                                ItemIndex = ItemIndex + 1
                            Else
                                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Feature_already_suppressed, DriveFeature.ParameterName), True)
                            End If
                        End If
                    Catch ex As Exception
                        ' Exceptions are caught per feature, so one bad name does not stop the
                        ' rest of the collection.
                        FailedFeatures = FailedFeatures & " - " & DriveFeature.ParameterName
                        If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Error_in_Feature_selection, DriveFeature.ParameterName), False)
                    End Try
                End If
            Next

            ' EditSuppress2 runs once on the whole selection, and only when something was
            ' selected, so an empty or fully failed list leaves the model untouched.
            If AtLeastOneFeature = True Then

                If MyModelDoc.EditSuppress2() = True Then
                    If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(Strings.Reporting_Feature_suppression_successful, True)
                Else
                    If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(Strings.Reporting_Feature_suppression_failed, False)
                End If

                MyModelDoc.ClearSelection2(True)

            End If

            ' Both returns give the list gathered so far. An outer exception is reported but does
            ' not reset the list.
            Return FailedFeatures

        Catch ex As Exception
            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Feature_suppression_failed_WithFeature, ex.Message), False)
        End Try

        'Clean up Code
        swFeat = Nothing

        Return FailedFeatures
    End Function

    ''' <summary>
    ''' Mirrors SuppressFeatures but uses EditUnsuppress2. Here the suppressed-state check runs
    ''' whether or not a report is given, so only features that are currently suppressed get
    ''' selected.
    ''' </summary>
    Public Function UnSuppressFeatures(ByVal SuppressionFeatures As PartInformation.DriveFeatureCollection, ByRef MyReport As Reporting.XMLProcessReportWriter) As String

        Dim swFeat As Feature
        Dim AtLeastOneFeature As Boolean = False
        Dim FailedFeatures As String = ""
        Dim ItemIndex As Integer = 1

        Try

            MyModelDoc.ClearSelection2(True)

            For Each DriveFeature As PartInformation.DriveFeature In SuppressionFeatures

                If DriveFeature.ParameterName <> "" Then

                    Try
                        swFeat = GetFeature(DriveFeature.ParameterName)

                        If swFeat.IsSuppressed() = True Then

                            If swFeat.Select2(True, ItemIndex) = True Then
                                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Feature_selected, DriveFeature.ParameterName), True)
                                AtLeastOneFeature = True
                            Else
                                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Feature_not_found, DriveFeature.ParameterName), False)
                            End If

                            ItemIndex = ItemIndex + 1
                        Else
                            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Feature_already_unsuppressed, DriveFeature.ParameterName), True)
                        End If

                    Catch ex As Exception

                        FailedFeatures = FailedFeatures & " - " & DriveFeature.ParameterName
                        If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Error_in_Feature_selection, DriveFeature.ParameterName), False)

                    End Try

                End If

            Next

            ' As in SuppressFeatures, the command runs once and only if at least one feature was
            ' selected.
            If AtLeastOneFeature = True Then

                If MyModelDoc.EditUnsuppress2() = True Then
                    If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(Strings.Reporting_Feature_unsuppression_successful, True)
                Else
                    If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(Strings.Reporting_Feature_unsuppression_failed, False)
                End If

                MyModelDoc.ClearSelection2(True)

            End If

            Return FailedFeatures

        Catch ex As Exception

            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Feature_unsuppression_failed_WithFeature, ex.Message), False)

        End Try

        swFeat = Nothing

        Return FailedFeatures

    End Function

    ''' <summary>
    ''' Turns any exception escaping DeleteSubFeatures into False. DeleteSubFeatures already catches
    ''' its own, so this is a second guard.
    ''' </summary>
    Public Function DeleteFeatures(ByVal SuppressionFeatures As PartInformation.DriveFeatureCollection, ByRef MyReport As Reporting.XMLProcessReportWriter) As Boolean

        Try


            Return DeleteSubFeatures(SuppressionFeatures, MyReport)

        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Deletes each listed feature, its sub-features first: they are selected together and
    ''' removed with one DeleteSelection, then the feature itself is. Returns False when a
    ''' deletion fails. A name that is not found throws, which ends the run and returns False.
    ''' </summary>
    Private Function DeleteSubFeatures(ByVal DeletionFeatures As PartInformation.DriveFeatureCollection, ByRef MyReport As Reporting.XMLProcessReportWriter) As Boolean

        Dim swFeat As Feature
        Dim swSubFeat As Feature
        Dim AllDeleted As Boolean = True

        Try

            ' Clears the selection so leftover selections cannot be deleted along with the listed
            ' features.
            MyModelDoc.ClearSelection2(True)

            For Each DriveFeature As PartInformation.DriveFeature In DeletionFeatures

                If DriveFeature.ParameterName <> "" Then

                    swFeat = GetFeature(DriveFeature.ParameterName)
                    ' Nothing here means the feature has no sub-features, and only the feature
                    ' itself is deleted.
                    swSubFeat = swFeat.IGetFirstSubFeature()
                    If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Feature_found_for_deletion, DriveFeature.ParameterName), True)

                    If Not swSubFeat Is Nothing Then

                        Do While Not swSubFeat Is Nothing
                            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Subfeature_found_for_deletion, swSubFeat.Name), True)
                            ' Append True builds one selection out of all sub-features. The chain
                            ' is walked to its end before DeleteSelection runs, so
                            ' IGetNextSubFeature is always read from a feature that still exists.
                            swSubFeat.Select2(True, 0)
                            swSubFeat = swSubFeat.IGetNextSubFeature()
                        Loop

                        If MyModelDoc.DeleteSelection(False) = True Then
                            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(Strings.Reporting_subfeature_deletion_successful, True)
                        Else
                            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(Strings.Reporting_subfeature_deletion_failed, False)
                            AllDeleted = False
                        End If

                        MyModelDoc.ClearSelection2(True)

                    End If

                    ' Append False replaces whatever is selected with just this feature. If
                    ' Select2 fails, AndAlso skips the delete and the feature counts as not
                    ' deleted.
                    If swFeat.Select2(False, 0) = True AndAlso MyModelDoc.DeleteSelection(False) = True Then
                        If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(Strings.Reporting_Feature_deletion_successful, True)
                    Else
                        If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(Strings.Reporting_Feature_deletion_failed, False)
                        AllDeleted = False
                    End If

                    MyModelDoc.ClearSelection2(True)

                End If

            Next

        Catch ex As Exception

            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_An_Error_occurred_in_the_deletion_of_features, ex.Message), False)
            AllDeleted = False

        End Try

        swFeat = Nothing
        swSubFeat = Nothing

        Return AllDeleted

    End Function

    ''' <summary>
    ''' Returns what FeatureByName gives for SelStr, which is Nothing for an unknown name. Callers
    ''' dereference the result inside Try blocks, so a missing name surfaces there as an exception.
    ''' </summary>
    Public Function GetFeature(ByVal SelStr As String) As Feature

        ' Function to return a IFeature object using the Name passed

        If DocType = swDocumentTypes_e.swDocASSEMBLY Then

            Return swAssy.FeatureByName(SelStr)

        Else

            ' Every type other than assembly ends up here. For a drawing swPart is Nothing, and
            ' this line throws a NullReferenceException.
            Return swPart.FeatureByName(SelStr)

        End If

    End Function

#End Region

#Region "Custom Properties"


    Public Function GetCustomProperty(ByVal CustomPropertyName As String) As String

        Try
            ' The empty configuration name reads the document-level property rather than one tied
            ' to a configuration. An exception gives String.Empty, the same result as an empty
            ' value.
            Return MyModelDoc.CustomInfo2("", CustomPropertyName)
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Writes a document-level text custom property. AddCustomInfo3 is tried first, and CustomInfo2
    ''' is used when it returns False.
    ''' </summary>
    Public Sub DriveCustomProperty(ByVal CustomPropertyName As String, ByVal PropertyValue As String, ByRef MyReport As Reporting.XMLProcessReportWriter)

        Try

            If MyModelDoc.AddCustomInfo3("", CustomPropertyName, swCustomInfoType_e.swCustomInfoText, PropertyValue) = False Then

                ' Fallback write, followed by a read-back. Success is reported only when the read
                ' value equals PropertyValue; a mismatch adds nothing to the report.
                MyModelDoc.CustomInfo2("", CustomPropertyName) = PropertyValue

                If MyModelDoc.CustomInfo2("", CustomPropertyName) = PropertyValue AndAlso Not MyReport Is Nothing Then
                    MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Custom_Property_set_to, CustomPropertyName, PropertyValue), True)
                End If

            Else
                If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Custom_Property_set_to, CustomPropertyName, PropertyValue), True)
            End If

        Catch

            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Failed_to_create_a_Custom_Property_with_a_value_of, CustomPropertyName, PropertyValue), False)

        End Try

    End Sub

#End Region


#Region "Part Hiding Supressing Deleting"

    ''' <summary>
    ''' These five wrappers differ only in the PartManipulation value they pass to ManipulateParts.
    ''' </summary>
    Public Sub SuppressParts(ByVal SuppressionParts As PartInformation.DriveSubAssemblyCollection, ByRef MyReport As Reporting.XMLProcessReportWriter)

        ManipulateParts(SuppressionParts, PartManipulation.Suppress, MyReport)

    End Sub

    Public Sub ShowParts(ByVal SuppressionParts As PartInformation.DriveSubAssemblyCollection, ByRef MyReport As Reporting.XMLProcessReportWriter)

        ManipulateParts(SuppressionParts, PartManipulation.Show, MyReport)

    End Sub

    Public Sub UnSuppressParts(ByVal SuppressionParts As PartInformation.DriveSubAssemblyCollection, ByRef MyReport As Reporting.XMLProcessReportWriter)

        ManipulateParts(SuppressionParts, PartManipulation.Unsuppress, MyReport)

    End Sub

    Public Sub HideParts(ByVal SuppressionParts As PartInformation.DriveSubAssemblyCollection, ByRef MyReport As Reporting.XMLProcessReportWriter)

        ManipulateParts(SuppressionParts, PartManipulation.Hide, MyReport)

    End Sub

    Public Sub DeleteParts(ByVal SuppressionParts As PartInformation.DriveSubAssemblyCollection, ByRef MyReport As Reporting.XMLProcessReportWriter)

        ManipulateParts(SuppressionParts, PartManipulation.Delete, MyReport)

    End Sub

    ''' <summary>
    ''' Chooses the single command ManipulateParts runs on the components it has selected.
    ''' </summary>
    Public Enum PartManipulation
        [Delete] = 0
        Suppress = 1
        Unsuppress = 2
        Hide = 3
        [Show] = 4
    End Enum

    ''' <summary>
    ''' Selects every top-level component of the active configuration whose name, minus its instance
    ''' suffix, matches an entry's AssemblyType case-insensitively. It then runs one command on the
    ''' whole selection and clears it. Example: the entry "Bracket" selects both "Bracket-1" and
    ''' "Bracket-2". The selection is not cleared first, so anything already selected is included in
    ''' the command.
    ''' </summary>
    Public Sub ManipulateParts(ByVal WhichParts As PartInformation.DriveSubAssemblyCollection, ByVal ManipulationType As PartManipulation, ByRef MyReport As Reporting.XMLProcessReportWriter)


        Dim swConfig As IConfiguration
        Dim swRootComp, swSubComp As Component2
        Dim vChild As Object()
        Dim i As Integer
        Dim PartSelected As Boolean = False
        Dim strFullName As String
        Dim strPartName As String

        ' Any of the early returns here exits before anything is selected or changed.
        If MyModelDoc Is Nothing Then Return

        Try

            If MyModelDoc Is Nothing Then Return

            ' Get the active configuration of MyModelDoc
            swConfig = CType(MyModelDoc.GetActiveConfiguration(), IConfiguration)
            If swConfig Is Nothing Then Return

            ' Get the root component (assembly) of MyModelDoc
            swRootComp = CType(swConfig.GetRootComponent(), Component2)

            If swRootComp Is Nothing Then Return

            ' Get all the counterparts in MyModelDoc
            vChild = CType(swRootComp.GetChildren, Object())
            If vChild Is Nothing Then Return


            ' Select all the parts to be manipulated
            For nIndex As Integer = 0 To UBound(vChild) + 1 - 1

                ' Only direct children of the root are examined, so parts inside subassemblies are
                ' not candidates.
                swSubComp = vChild(nIndex)

                If Not swSubComp Is Nothing Then

                    strFullName = swSubComp.Name
                    ' Example: "Bolt-M6-1" becomes "Bolt-M6" because the cut is made at the last
                    ' "-".
                    strPartName = RemoveInstance(strFullName, "-")

                    ' Every entry is checked, so a component matching more than one entry is
                    ' selected more than once. Entries with a blank AssemblyType are ignored.
                    For i = 0 To WhichParts.Count - 1
                        If WhichParts(i).AssemblyType <> "" Then

                            If String.Compare(strPartName, WhichParts(i).AssemblyType, StringComparison.OrdinalIgnoreCase) = 0 Then

                                If swSubComp.Select(True) Then
                                    If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_selected_successfully, strFullName), True)
                                    PartSelected = True
                                Else
                                    If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Unable_to_select, strFullName), False)
                                End If

                            End If

                        End If
                    Next

                End If

            Next

            ' Execute the command on the selection we've generated
            swRootComp = Nothing
            swConfig = Nothing

            If MyModelDoc Is Nothing Then Return

            ' Nothing is run or cleared when no component matched.
            If PartSelected = True Then

                ' Both branches issue the same commands. This one reports each outcome, while the
                ' other ignores the results.
                If Not MyReport Is Nothing Then

                    Select Case ManipulationType

                        Case PartManipulation.Delete

                            If MyModelDoc.DeleteSelection(False) Then
                                MyReport.WriteUpdateProcess(Strings.Reporting_Parts_andor_subassemblies_deleted_successfully, True)
                            Else
                                MyReport.WriteUpdateProcess(Strings.Reporting_Parts_andor_subassembly_deletion_failed, False)
                            End If

                        Case PartManipulation.Hide
                            ' HideComponent2 and ShowComponent2 return no value, so only an
                            ' exception counts as failure.
                            Try
                                MyModelDoc.HideComponent2()
                                MyReport.WriteUpdateProcess(Strings.Reporting_Parts_andor_subassemblies_hidden_successfully, True)
                            Catch ex As Exception
                                MyReport.WriteUpdateProcess(Strings.Reporting_Hidding_of_Parts_andor_subassemblies_failed, False)
                            End Try

                        Case PartManipulation.Show
                            Try
                                MyModelDoc.ShowComponent2()
                                MyReport.WriteUpdateProcess(Strings.Reporting_Parts_andor_subassemblies_shown_successfully, True)
                            Catch ex As Exception
                                MyReport.WriteUpdateProcess(Strings.Reporting_Showing_of_Parts_andor_subassemblies_failed, False)
                            End Try

                        Case PartManipulation.Suppress
                            If MyModelDoc.EditSuppress2() = True Then
                                MyReport.WriteUpdateProcess(Strings.Reporting_Parts_andor_subassemblies_suppressed_successfully, True)
                            Else
                                MyReport.WriteUpdateProcess(Strings.Reporting_Parts_andor_subassembly_suppression_failed, False)
                            End If

                        Case PartManipulation.Unsuppress
                            If MyModelDoc.EditUnsuppress2() = True Then
                                MyReport.WriteUpdateProcess(Strings.Reporting_Parts_andor_subassemblies_unsuppressed_successfully, True)
                            Else
                                MyReport.WriteUpdateProcess(Strings.Reporting_Parts_andor_subassembly_unsuppression_failed, False)
                            End If


                    End Select

                Else

                    Select Case ManipulationType

                        Case PartManipulation.Delete
                            MyModelDoc.DeleteSelection(False)

                        Case PartManipulation.Hide
                            Try
                                MyModelDoc.HideComponent2()
                            Catch ex As Exception
                            End Try

                        Case PartManipulation.Show
                            Try
                                MyModelDoc.ShowComponent2()
                            Catch ex As Exception
                            End Try

                        Case PartManipulation.Suppress
                            MyModelDoc.EditSuppress2()

                        Case PartManipulation.Unsuppress
                            MyModelDoc.EditUnsuppress2()


                    End Select


                End If

                ' Clears the selection so the next selection-based call starts empty.
                MyModelDoc.ClearSelection2(True)


            End If


        Catch ex As Exception

            If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(String.Format(Strings.Reporting_Subassembly_and_Part_manipulation_failed_completely, ex.Message), False)

        End Try

        ' Clean up the code
        swConfig = Nothing
        swRootComp = Nothing
        vChild = Nothing
        swSubComp = Nothing

    End Sub

    ''' <summary>
    ''' Cuts StringIn at the last occurrence of WhichDelimiter, dropping the delimiter and
    ''' everything after it. "Bracket-2" gives "Bracket", and a string without the delimiter comes
    ''' back unchanged. WhichDelimiter must be one character: the loop compares it only with the
    ''' last character, and a longer delimiter trims the string to empty, after which Left fails
    ''' with a negative length.
    ''' </summary>
    Public Function RemoveInstance(StringIn As String, WhichDelimiter As String) As String
        Dim MyString As String

        MyString = StringIn

        ' InStr returns a 1-based position, or 0 when the delimiter is absent; any nonzero
        ' position reads as True.
        If InStr(StringIn, WhichDelimiter) Then
            ' Drops characters from the end until the last character is the delimiter. The loop
            ' ends because InStr has confirmed the delimiter is present.
            Do While Right(MyString, 1) <> WhichDelimiter
                MyString = Left(MyString, Len(MyString) - 1)
            Loop
            ' Removes the delimiter itself.
            MyString = Left(MyString, Len(MyString) - 1)
        End If

        RemoveInstance = MyString

    End Function

#End Region

    ''' <summary>
    ''' Only the first call has any effect. It drops the reference to the document and closes
    ''' nothing in SolidWorks.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not boolDispose = True Then
            boolDispose = True
            GC.SuppressFinalize(Me)

            MyModelDoc = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Writes to the report only when a writer was supplied, the same null check the methods above
    ''' repeat inline.
    ''' </summary>
    Private Sub WriteUpdateProcess(ByRef MyReport As Reporting.XMLProcessReportWriter, ByVal Message As String, ByVal Success As Boolean)
        If Not MyReport Is Nothing Then MyReport.WriteUpdateProcess(Message, Success)
    End Sub


End Class
