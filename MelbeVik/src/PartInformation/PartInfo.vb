' Loads assembly, parent-child, drawing, parameter and rule data from the database behind a Group,
' and caches it in dictionaries keyed by assembly type or by rule path. RefreshBaseData fills the
' assembly and hierarchy dictionaries. RefreshDrivePartData also loads drawings and parameters,
' then merges everything into one DrivePart per assembly type. RefreshRuleSummaryData and
' RefreshOutputData read one project's OutputData rows into per-path and per-type count
' dictionaries. Add and Delete change the tables: Add patches the caches in place, while Delete
' rebuilds them through RefreshDrivePartData, and every property returns Nothing until a method
' that fills it has run.
Option Explicit On
Option Strict On
Imports System.ComponentModel

Imports MelbeVik.Helpers.Data
Imports MelbeVik.Helpers.SolidWorks
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace PartInformation
''' <summary>
''' Deriving from MarshalByRefObject lets instances be used by reference across application domain
''' boundaries; the lease override at the end of the class keeps such a remote instance alive.
''' </summary>
Public Class PartInfo
    Inherits MarshalByRefObject

#Region " Class Constants "
    'All XpressProjects in XpressInputData should be in AssemblyType so
    'we do not need to join to XpressInputData as in the SQL that gets
    'the top level assemblies below
    Private Const SQL_GET_ALL_ASSEMBLY_TYPES As String = "SELECT [AssemblyType], [AssemblyFileName] FROM [AssemblyType]"
    ''' <summary>
    ''' The left join keeps every assembly type, and the Is Null test drops those that appear as a
    ''' Child in ParentChild, so only types with no parent remain; with rows Frame→Door and
    ''' Door→Hinge, only Frame is returned.
    ''' </summary>
    Private Const SQL_GET_TOP_LEVEL_ASSEMBLY_TYPES As String = "SELECT AssemblyType.AssemblyType, AssemblyType.AssemblyFileName FROM AssemblyType LEFT JOIN ParentChild ON AssemblyType.AssemblyType = ParentChild.Child WHERE ParentChild.Child Is Null"

    Private Const SQL_GET_ALL_PARENT_CHILD As String = "SELECT [Parent], [Child] FROM [ParentChild]"
    Private Const SQL_GET_ALL_DRAWINGS As String = "SELECT [AssemblyType], [DrawingFileName] FROM [QuadeFenDrawings]"
    ''' <summary>
    ''' The {0} placeholder takes the project name through Group.DbBuildQuery; this query, the count
    ''' query and the full-row query below select the same rows and differ only in their columns.
    ''' </summary>
    Private Const SQL_GET_BASIC_MODEL_RULES As String = "SELECT [FullPath], [Formula] FROM [OutputData] WHERE [Project] = {0}"
    Private Const SQL_GET_ALL_MODEL_PARAMETERS As String = "SELECT * FROM [tab_PartParams]"
    Private Const SQL_GET_COUNT_MODEL_RULES As String = "SELECT [Type], [Formula] FROM [OutputData] WHERE [Project] = {0}"
    Private Const SQL_GET_ALL_MODEL_RULES_FOR_ALTERNATIVE As String = "SELECT [FullPath], [Formula] FROM [OutputData] WHERE [Project] = {0} AND [AlternativeProject] = {1}"
    Private Const SQL_GET_ALL_MODEL_RULES As String = "SELECT [FullPath], [Formula], [Result], [Parent], [Type], [AssemblyName], [FieldName], [Project] FROM [OutputData] WHERE [Project] = {0}"
#End Region

    ''' <summary>
    ''' Source of every query and command in this class; it is set once by the constructor and also
    ''' handed to each DrivePart that GetDriveParts and Add create.
    ''' </summary>
    Private objDatabase As Group

    ''' <summary>
    ''' Maps a parent assembly type to its child types in read order; a parent with duplicate
    ''' ParentChild rows gets the same child listed more than once.
    ''' </summary>
    Private mParentChildDictionary As Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' One drawing file name per assembly type; when the drawings table has several rows for a
    ''' type, the last one read wins.
    ''' </summary>
    Private mDrawingDictionary As Dictionary(Of String, String)
    ''' <summary>
    ''' Holds only True values, one per component with a "Configuration" parameter row; a component
    ''' without an entry is treated as not configured.
    ''' </summary>
    Private mConfigurationDictionary As Dictionary(Of String, Boolean)
    ''' <summary>
    ''' These three map a component name to its parameter rows of type "Input", "Feature" and
    ''' "Custom" respectively; like the configuration map, they are rebuilt by RefreshParameters and
    ''' read only by GetDriveParts.
    ''' </summary>
    Private mDimensionDictionary As Dictionary(Of String, List(Of ParameterDetails))
    Private mFeatureDictionary As Dictionary(Of String, List(Of ParameterDetails))
    Private mCustomPropertyDictionary As Dictionary(Of String, List(Of ParameterDetails))
    'After the data is collected it will go into DriveParts
    Private mAssemblyDictionary As Dictionary(Of String, AssemblyTypeDetails)
    ''' <summary>
    ''' Same shape as mAssemblyDictionary but limited to types with no parent; IsTopLevel reads it
    ''' while the full dictionary is being built.
    ''' </summary>
    Private mTopLevelAssemblyDictionary As Dictionary(Of String, AssemblyTypeDetails)
    ''' <summary>
    ''' Assembly type to DrivePart; filled by GetDriveParts and patched in place by Add and
    ''' UpDateDrivePart.
    ''' </summary>
    Private mDrivePartDictionary As Dictionary(Of String, DrivePart)

    ''' <summary>
    ''' FullPath to Formula for one project; unlike the assembly maps, it uses the default
    ''' case-sensitive comparer.
    ''' </summary>
    Private mOutputDataDictionary As Dictionary(Of String, String)
    ''' <summary>
    ''' After CreateOutputDataRuleCountDictionary runs, it holds the twelve fixed "RuleCount..."
    ''' keys, with zero where nothing matched.
    ''' </summary>
    Private mOutputDataCountDictionary As Dictionary(Of String, Integer)

    ''' <summary>
    ''' FullPath to the whole OutputData row for one project; it is case-sensitive like
    ''' mOutputDataDictionary.
    ''' </summary>
    Private mOutputDataCompleteDictionary As Dictionary(Of String, DriveOutputData.OutputLine)


    ''' <summary>
    ''' Result of IsXpress; CreateAssemblyDictionary turns each value into the IsProject and
    ''' IsRunnable flags.
    ''' </summary>
    <Serializable()> Public Enum XpressProjectComplete
        Complete = 0
        NoInputs = 1
        IncompleteRule = 2
    End Enum

    ''' <summary>
    ''' Cached per assembly type; IsProject and IsRunnable are derived from XpressStatus, except in
    ''' Add, which leaves both False for a new entry.
    ''' </summary>
    <Serializable()> Public Structure AssemblyTypeDetails
        Public AssemblyFileName As String
        Public IsProject As Boolean
        Public IsRunnable As Boolean
        Public XpressStatus As XpressProjectComplete
    End Structure

    ''' <summary>
    ''' One tab_PartParams row; AssemblyType holds the row's ComponentName.
    ''' </summary>
    <Serializable()> Public Structure ParameterDetails
        Dim AssemblyType As String
        Dim PrettyName As String
        Dim ParameterName As String
    End Structure

    ''' <summary>
    ''' Only stores the database; no dictionary exists until a refresh method runs, so every
    ''' property reads as Nothing before that.
    ''' </summary>
    Friend Sub New(ByVal PartInfoDatabase As Group)
        Me.objDatabase = PartInfoDatabase
    End Sub

    ''' <summary>
    ''' The top-level dictionary must be built first. Building the full dictionary calls IsTopLevel
    ''' for assemblies with no Xpress inputs, so with the order reversed it would read the previous
    ''' or a Nothing top-level map and mark such assemblies as non-projects.
    ''' </summary>
    Public Sub RefreshBaseData()
        Me.mTopLevelAssemblyDictionary = CreateAssemblyDictionary(True) 'Only the top level 
        Me.mAssemblyDictionary = CreateAssemblyDictionary() 'Not only the top level
        Me.CreateParentChildDictionary()
    End Sub

    ''' <summary>
    ''' GetDriveParts reads the assembly, parent-child, drawing and all parameter dictionaries, so
    ''' it has to run last. It replaces the whole DrivePart map, which drops anything stored earlier
    ''' through UpDateDrivePart.
    ''' </summary>
    Public Sub RefreshDrivePartData()
        Me.RefreshBaseData()
        Me.CreateDrawingDictionary()
        Me.RefreshParameters()
        Me.GetDriveParts()
    End Sub

    ''' <summary>
    ''' Only the count dictionary is rebuilt; the per-path dictionaries keep whichever project they
    ''' were last loaded for.
    ''' </summary>
    Public Sub RefreshRuleSummaryData(ByVal projectName As String)
        Me.CreateOutputDataRuleCountDictionary(projectName)
    End Sub

    ''' <summary>
    ''' Both dictionaries are read from the same project's OutputData rows: one holds only formulas,
    ''' the other whole rows.
    ''' </summary>
    Public Sub RefreshOutputData(ByVal projectName As String)
        Me.CreateOutputDataDictionary(projectName)
        Me.CreateOutputDataDictionaryComplete(projectName)
    End Sub

    ''' <summary>
    ''' Each property returns the field itself rather than a copy; because every refresh assigns a
    ''' new dictionary, a reference taken earlier keeps the old data, and callers must read the
    ''' property again.
    ''' </summary>
    Public ReadOnly Property ParentChildDictionary() As Dictionary(Of String, List(Of String))
        Get
            Return Me.mParentChildDictionary
        End Get
    End Property

    Public ReadOnly Property DrivePartDictionary() As Dictionary(Of String, DrivePart)
        Get
            Return Me.mDrivePartDictionary
        End Get
    End Property

    Public ReadOnly Property DrawingDictionary() As Dictionary(Of String, String)
        Get
            Return Me.mDrawingDictionary
        End Get
    End Property

    Public ReadOnly Property AssemblyDictionary() As Dictionary(Of String, AssemblyTypeDetails)
        Get
            Return Me.mAssemblyDictionary
        End Get
    End Property

    Public ReadOnly Property TopLevelAssemblyDictionary() As Dictionary(Of String, AssemblyTypeDetails)
        Get
            Return Me.mTopLevelAssemblyDictionary
        End Get
    End Property

    Public ReadOnly Property OutputDataDictionary() As Dictionary(Of String, String)
        Get
            Return Me.mOutputDataDictionary
        End Get
    End Property

    Public ReadOnly Property OutputDataCountDictionary() As Dictionary(Of String, Integer)
        Get
            Return Me.mOutputDataCountDictionary
        End Get
    End Property

    Public ReadOnly Property OutputDataCompleteDictionary() As Dictionary(Of String, DriveOutputData.OutputLine)
        Get
            Return Me.mOutputDataCompleteDictionary
        End Get
    End Property

    ''' <summary>
    ''' For each row, the status from IsXpress decides the flags. Complete gives project and
    ''' runnable; IncompleteRule gives project but not runnable; NoInputs gives not runnable, and a
    ''' project only when the type is top level. So a top-level Frame with no inputs becomes
    ''' IsProject True, IsRunnable False, while a child Bolt with no inputs gets both False.
    ''' </summary>
    Private Function CreateAssemblyDictionary(Optional ByVal TopLevelOnly As Boolean = False) As Dictionary(Of String, AssemblyTypeDetails)
        ' Keys compare case-insensitively under the current culture, so "Frame" and "FRAME" are
        ' the same assembly type, and the later row overwrites the earlier one at the Item
        ' assignment below.
        CreateAssemblyDictionary = New Dictionary(Of String, AssemblyTypeDetails)(System.StringComparer.Create(System.Globalization.CultureInfo.CurrentCulture, True))
        Dim sqlCommand As String
        If TopLevelOnly = True Then
            sqlCommand = SQL_GET_TOP_LEVEL_ASSEMBLY_TYPES
        Else
            sqlCommand = SQL_GET_ALL_ASSEMBLY_TYPES
        End If
        ' Using disposes the reader when the loop ends or when any row throws.
        Using objDataReader As IDataReader = Me.objDatabase.DbGetReader(sqlCommand)
            With objDataReader
                While .Read
                    Dim AssemblyFileName As String = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("AssemblyFileName"))
                    Dim AssemblyType As String = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("AssemblyType"))
                    'All components should be in the AssemblyType table
                    'This is all that is used for the mAssemblyDictionary dictionary, used to create DriveParts
                    Dim assemblyDetails As AssemblyTypeDetails
                    assemblyDetails = New AssemblyTypeDetails
                    assemblyDetails.AssemblyFileName = AssemblyFileName
                    ' IsXpress runs one to three count queries, so each assembly row here costs
                    ' extra database round trips.
                    assemblyDetails.XpressStatus = Me.IsXpress(AssemblyType)
                    Select Case assemblyDetails.XpressStatus
                        Case XpressProjectComplete.Complete
                            assemblyDetails.IsProject = True
                            assemblyDetails.IsRunnable = True
                        Case XpressProjectComplete.IncompleteRule
                            assemblyDetails.IsProject = True
                            assemblyDetails.IsRunnable = False
                        Case XpressProjectComplete.NoInputs
                            ' The comparison binds before OrElse, so this reads as (TopLevelOnly =
                            ' True) OrElse IsTopLevel. In the top-level pass, the query already
                            ' guarantees each row is top level, and IsTopLevel is skipped; the
                            ' full pass relies on mTopLevelAssemblyDictionary already being
                            ' filled.
                            assemblyDetails.IsProject = TopLevelOnly = True OrElse Me.IsTopLevel(AssemblyType)
                            assemblyDetails.IsRunnable = False
                    End Select
                    CreateAssemblyDictionary.Item(AssemblyType) = assemblyDetails
                End While
            End With
        End Using
    End Function

    ''' <summary>
    ''' Rebuilds the whole map from ParentChild. A parent gets its list on its first row and each
    ''' later row appends to it, so the map holds only parents with at least one child.
    ''' </summary>
    Private Sub CreateParentChildDictionary()
        Me.mParentChildDictionary = New Dictionary(Of String, List(Of String))(System.StringComparer.Create(System.Globalization.CultureInfo.CurrentCulture, True))
        Dim strComponent As String
        Dim strSubComponent As String
        Using objDataReader As IDataReader = Me.objDatabase.DbGetReader(SQL_GET_ALL_PARENT_CHILD)
            With objDataReader
                While .Read
                    strComponent = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("Parent"))
                    strSubComponent = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("Child"))
                    If Me.mParentChildDictionary.ContainsKey(strComponent) = False Then
                        Me.mParentChildDictionary.Item(strComponent) = New List(Of String)
                    End If
                    Me.mParentChildDictionary.Item(strComponent).Add(strSubComponent)
                End While
            End With
        End Using
    End Sub

    Private Sub CreateDrawingDictionary()
        'The AssemblyType itself is the key
        Me.mDrawingDictionary = New Dictionary(Of String, String)(System.StringComparer.Create(System.Globalization.CultureInfo.CurrentCulture, True))
        Dim strComponent As String
        Dim strDrawingFileName As String
        Using objDataReader As IDataReader = Me.objDatabase.DbGetReader(SQL_GET_ALL_DRAWINGS)
            With objDataReader
                While .Read
                    strComponent = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("AssemblyType"))
                    strDrawingFileName = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("DrawingFileName"))
                    ' Assigning through Item adds or overwrites, so duplicate rows raise no error.
                    Me.mDrawingDictionary.Item(strComponent) = strDrawingFileName
                End While
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Later rows with the same FullPath overwrite earlier ones through the Item assignment.
    ''' </summary>
    Private Sub CreateOutputDataDictionary(ByVal projectName As String)
        Me.mOutputDataDictionary = New Dictionary(Of String, String)
        '[FullPath] is the key
        Dim fullPath As String
        Dim formula As String
        Using objDataReader As IDataReader = Me.objDatabase.DbGetReader(Group.DbBuildQuery(SQL_GET_BASIC_MODEL_RULES, projectName))
            With objDataReader
                While .Read
                    fullPath = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("FullPath"))
                    formula = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("Formula"))
                    Me.mOutputDataDictionary.Item(fullPath) = formula
                End While
            End With
        End Using

    End Sub

    ''' <summary>
    ''' Every row counts once in the totals, by whether its Formula is empty. It counts again in one
    ''' per-type pair only if its type matches one of the five cases. For rows (Dimension, "W*2"),
    ''' (Dimension, "") and a blank row whose type matches no case, the totals are 1 complete and 2
    ''' incomplete, the dimension pair is 1 and 1, and the third row appears only in the totals.
    ''' Unlike IsXpress, no type is excluded here.
    ''' </summary>
    Private Sub CreateOutputDataRuleCountDictionary(ByVal projectName As String)
        'This is used to get number of rules, # complete, # incomplete
        Me.mOutputDataCountDictionary = New Dictionary(Of String, Integer)
        Dim DataType As XpressOutputTypes
        Dim Formula As String

        Dim numberRulesCompleteTotal As Integer = 0
        Dim numberRulesIncompleteTotal As Integer = 0
        Dim numberRulesCompleteFileName As Integer = 0
        Dim numberRulesIncompleteFileName As Integer = 0
        Dim numberRulesCompleteConfiguration As Integer = 0
        Dim numberRulesIncompleteConfiguration As Integer = 0
        Dim numberRulesCompleteCustomProperty As Integer = 0
        Dim numberRulesIncompleteCustomProperty As Integer = 0
        Dim numberRulesCompleteDimension As Integer = 0
        Dim numberRulesIncompleteDimension As Integer = 0
        Dim numberRulesCompleteFeature As Integer = 0
        Dim numberRulesIncompleteFeature As Integer = 0

        Using objDataReader As IDataReader = Me.objDatabase.DbGetReader(Group.DbBuildQuery(SQL_GET_COUNT_MODEL_RULES, projectName))
            With objDataReader
                While .Read
                    DataType = XpressOutputs.OutputTypeFromString(MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("Type")))
                    Formula = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("Formula"))

                    'Give the totals
                    If Formula = "" Then
                        numberRulesIncompleteTotal += 1
                    Else
                        numberRulesCompleteTotal += 1
                    End If

                    Select Case DataType
                        Case XpressOutputTypes.File_Name
                            If Formula = "" Then
                                numberRulesIncompleteFileName += 1
                            Else
                                numberRulesCompleteFileName += 1
                            End If
                        Case XpressOutputTypes.Configuration
                            If Formula = "" Then
                                numberRulesIncompleteConfiguration += 1
                            Else
                                numberRulesCompleteConfiguration += 1
                            End If
                        Case XpressOutputTypes.Custom_Property
                            If Formula = "" Then
                                numberRulesIncompleteCustomProperty += 1
                            Else
                                numberRulesCompleteCustomProperty += 1
                            End If
                        Case XpressOutputTypes.Dimension
                            If Formula = "" Then
                                numberRulesIncompleteDimension += 1
                            Else
                                numberRulesCompleteDimension += 1
                            End If
                        Case XpressOutputTypes.Feature
                            If Formula = "" Then
                                numberRulesIncompleteFeature += 1
                            Else
                                numberRulesCompleteFeature += 1
                            End If
                    End Select

                End While
            End With
        End Using
        ' All twelve keys are written even when the project has no rows, so readers can index them
        ' without checking ContainsKey.
        mOutputDataCountDictionary.Item("RuleCountAllComplete") = numberRulesCompleteTotal
        mOutputDataCountDictionary.Item("RuleCountAllIncomplete") = numberRulesIncompleteTotal
        mOutputDataCountDictionary.Item("RuleCountFileNameComplete") = numberRulesCompleteFileName
        mOutputDataCountDictionary.Item("RuleCountFileNameIncomplete") = numberRulesIncompleteFileName
        mOutputDataCountDictionary.Item("RuleCountConfigurationComplete") = numberRulesCompleteConfiguration
        mOutputDataCountDictionary.Item("RuleCountConfigurationIncomplete") = numberRulesIncompleteConfiguration
        mOutputDataCountDictionary.Item("RuleCountCustomPropertyComplete") = numberRulesCompleteCustomProperty
        mOutputDataCountDictionary.Item("RuleCountCustomPropertyIncomplete") = numberRulesIncompleteCustomProperty
        mOutputDataCountDictionary.Item("RuleCountDimensionComplete") = numberRulesCompleteDimension
        mOutputDataCountDictionary.Item("RuleCountDimensionIncomplete") = numberRulesIncompleteDimension
        mOutputDataCountDictionary.Item("RuleCountFeatureComplete") = numberRulesCompleteFeature
        mOutputDataCountDictionary.Item("RuleCountFeatureIncomplete") = numberRulesIncompleteFeature


    End Sub

    ''' <summary>
    ''' Public, unlike the other builders, so callers can reload the full rows without the formula
    ''' map; the key is the FullPath column, which is also stored inside the line.
    ''' </summary>
    Public Sub CreateOutputDataDictionaryComplete(ByVal projectName As String)
        Me.mOutputDataCompleteDictionary = New Dictionary(Of String, DriveOutputData.OutputLine)
        Dim fullPath As String
        Using objDataReader As IDataReader = Me.objDatabase.DbGetReader(Group.DbBuildQuery(SQL_GET_ALL_MODEL_RULES, projectName))
            With objDataReader
                While .Read
                    Dim ThisOutputLine As DriveOutputData.OutputLine = New DriveOutputData.OutputLine()
                    fullPath = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("FullPath"))
                    ThisOutputLine.FullPath = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("FullPath"))
                    ThisOutputLine.Parent = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("Parent"))
                    ThisOutputLine.Formula = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("Formula"))
                    ThisOutputLine.Result = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("Result"))
                    ThisOutputLine.Type = XpressOutputs.OutputTypeFromString(MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("Type")))
                    ThisOutputLine.FieldName = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("FieldName"))
                    ' FileName is filled from the AssemblyName column.
                    ThisOutputLine.FileName = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("AssemblyName"))
                    Me.mOutputDataCompleteDictionary.Item(fullPath) = ThisOutputLine
                End While
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Each tab_PartParams row lands in at most one map, chosen by its ParameterType text. A
    ''' "Configuration" row only sets a flag and its names are dropped, and rows with any other type
    ''' text are ignored.
    ''' </summary>
    Private Sub RefreshParameters()
        Me.mConfigurationDictionary = New Dictionary(Of String, Boolean)(System.StringComparer.Create(System.Globalization.CultureInfo.CurrentCulture, True))
        Me.mDimensionDictionary = New Dictionary(Of String, List(Of ParameterDetails))(System.StringComparer.Create(System.Globalization.CultureInfo.CurrentCulture, True))
        Me.mFeatureDictionary = New Dictionary(Of String, List(Of ParameterDetails))(System.StringComparer.Create(System.Globalization.CultureInfo.CurrentCulture, True))
        Me.mCustomPropertyDictionary = New Dictionary(Of String, List(Of ParameterDetails))(System.StringComparer.Create(System.Globalization.CultureInfo.CurrentCulture, True))

        Using objDataReader As IDataReader = Me.objDatabase.DbGetReader(SQL_GET_ALL_MODEL_PARAMETERS)
            With objDataReader
                While .Read
                    Dim ComponentName As String = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("ComponentName"))
                    Dim paramDetails As ParameterDetails
                    paramDetails = New ParameterDetails
                    paramDetails.AssemblyType = ComponentName
                    paramDetails.PrettyName = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("PrettyName"))
                    paramDetails.ParameterName = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("Parameter"))

                    Dim type As String = MelbeVik.Helpers.Data.DatabaseUtil.DStr(.Item("ParameterType"))
                    Select Case type
                        Case "Configuration"
                            Me.mConfigurationDictionary.Item(ComponentName) = True
                        Case "Input"
                            If Me.mDimensionDictionary.ContainsKey(ComponentName) = False Then
                                Me.mDimensionDictionary.Item(ComponentName) = New List(Of ParameterDetails)
                            End If
                            Me.mDimensionDictionary.Item(ComponentName).Add(paramDetails)
                        Case "Feature"
                            If Me.mFeatureDictionary.ContainsKey(ComponentName) = False Then
                                Me.mFeatureDictionary.Item(ComponentName) = New List(Of ParameterDetails)
                            End If
                            Me.mFeatureDictionary.Item(ComponentName).Add(paramDetails)
                        Case "Custom"
                            If Me.mCustomPropertyDictionary.ContainsKey(ComponentName) = False Then
                                Me.mCustomPropertyDictionary.Item(ComponentName) = New List(Of ParameterDetails)
                            End If
                            Me.mCustomPropertyDictionary.Item(ComponentName).Add(paramDetails)

                    End Select
                End While
            End With
        End Using
    End Sub


    ''' <summary>
    ''' Each entry of mAssemblyDictionary becomes one DrivePart, built from the configuration flag,
    ''' the parameter lists, the known child types and the drawing cached by the other refresh
    ''' steps. Names that appear only in ParentChild or tab_PartParams, and not in AssemblyType, get
    ''' no DrivePart of their own.
    ''' </summary>
    Private Sub GetDriveParts()
        Me.mDrivePartDictionary = New Dictionary(Of String, DrivePart)
        For Each objAssemblyTypeDetail As KeyValuePair(Of String, AssemblyTypeDetails) In Me.mAssemblyDictionary
            'objAssembly is a DrivePart
            Dim objAssembly As DrivePart
            objAssembly = New DrivePart(Me.objDatabase, objAssemblyTypeDetail.Key)
            'Useful in building the tool tips in the treeview in Move Part
            Dim ConfigurationValue As Boolean = Nothing
            'If the Assembly is to be configured ...
            If Me.mConfigurationDictionary.TryGetValue(objAssemblyTypeDetail.Key, ConfigurationValue) = False Then
                objAssembly.DriveConfiguration = False
            Else
                objAssembly.DriveConfiguration = ConfigurationValue
            End If
            'If the Assembly has Dimensions ...
            Dim dimensionList As List(Of ParameterDetails) = Nothing
            If Me.mDimensionDictionary.TryGetValue(objAssemblyTypeDetail.Key, dimensionList) = True Then
                For Each objDimension As ParameterDetails In dimensionList
                    Dim newDimension As New DriveDimension
                    newDimension.PrettyName = objDimension.PrettyName
                    newDimension.ParameterName = objDimension.ParameterName
                    objAssembly.Dimensions.Add(newDimension)
                Next
            End If
            'If the Assembly has Features ...
            Dim featureList As List(Of ParameterDetails) = Nothing
            If Me.mFeatureDictionary.TryGetValue(objAssemblyTypeDetail.Key, featureList) = True Then
                For Each objFeature As ParameterDetails In featureList
                    Dim newFeature As New DriveFeature
                    newFeature.PrettyName = objFeature.PrettyName
                    newFeature.ParameterName = objFeature.ParameterName
                    objAssembly.Features.Add(newFeature)
                Next
            End If
            'If the Assembly has CustomProps ...
            Dim customPropList As List(Of ParameterDetails) = Nothing
            If Me.mCustomPropertyDictionary.TryGetValue(objAssemblyTypeDetail.Key, customPropList) = True Then
                For Each objCustomProp As ParameterDetails In customPropList
                    Dim newCustomProp As New DriveCustomProp
                    newCustomProp.Name = objCustomProp.PrettyName
                    newCustomProp.Name = objCustomProp.ParameterName
                    objAssembly.CustomProps.Add(newCustomProp)
                Next
            End If
            'If the Assembly has derived Assemblies (SubAssemblies) ...
            Dim childList As List(Of String) = Nothing
            If Me.mParentChildDictionary.TryGetValue(objAssemblyTypeDetail.Key, childList) = True Then
                For Each assyType As String In childList
                    ' Children that are not assembly types are skipped: with rows Frame→Door and
                    ' Frame→Ghost, where only Door is in AssemblyType, Frame gets one
                    ' sub-assembly.
                    If Me.mAssemblyDictionary.ContainsKey(assyType) = True Then
                        Dim subAssembly As New DriveSubAssembly
                        subAssembly.AssemblyType = assyType
                        objAssembly.SubAssemblies.Add(subAssembly)
                    End If
                Next
            End If
            'If the Assembly has a Drawing ...
            Dim drawingName As String = Nothing
            ' The drawing collection is tagged with the assembly type even when no drawing row
            ' exists, the same as Add does for a new part.
            objAssembly.Drawings.AssemblyName = objAssemblyTypeDetail.Key
            If Me.mDrawingDictionary.TryGetValue(objAssemblyTypeDetail.Key, drawingName) = True Then
                Dim newDrawing As New DriveDrawing
                newDrawing.AssemblyName = objAssemblyTypeDetail.Key
                newDrawing.DrawingFileName = drawingName
                objAssembly.Drawings.Add(newDrawing)
            End If
            ' Add cannot meet a duplicate key here: this dictionary is new, and the keys come from
            ' the case-insensitive mAssemblyDictionary, so no two of them differ even by case.
            Me.mDrivePartDictionary.Add(objAssemblyTypeDetail.Key, objAssembly)
        Next objAssemblyTypeDetail
    End Sub

    ''' <summary>
    ''' Returns False, not an error, when the top-level dictionary has not been built yet; the name
    ''' is matched case-insensitively.
    ''' </summary>
    Public Function IsTopLevel(ByVal assemblyName As String) As Boolean
        Return Me.mTopLevelAssemblyDictionary IsNot Nothing AndAlso Me.mTopLevelAssemblyDictionary.ContainsKey(assemblyName)
    End Function

    ''' <summary>
    ''' A type with no XpressInputData rows is NoInputs. With inputs, it is IncompleteRule if any of
    ''' its OutputData rows outside the Drawing and Drawing Name types has an empty formula, or if
    ''' it has no OutputData rows at all; only at least one rule and no such blank formula gives
    ''' Complete. For example, 3 inputs and 4 rules with one blank Dimension rule gives
    ''' IncompleteRule, while 3 inputs with 2 filled rules plus a blank Drawing rule gives Complete.
    ''' </summary>
    Public Function IsXpress(ByVal Assembly As String) As XpressProjectComplete
        'We want to know if all Xpress rules are present

        'This is a project if there are fields in the XpressInputData table
        If Me.objDatabase.DbGetCount("XpressInputData", "[AssemblyName] = '" & MelbeVik.Helpers.Data.DatabaseUtil.SqlSafe(Assembly) & "'") > 0 Then
            Dim countOfBlankRules As Integer = Me.objDatabase.DbGetCount("OutputData", "[Project] = '" & MelbeVik.Helpers.Data.DatabaseUtil.SqlSafe(Assembly) & "' AND [Formula] = '' AND [Type] <> 'Drawing' AND [Type] <> 'Drawing Name'")
            'countOfBlankRules should be 0
            If countOfBlankRules = 0 Then
                If Me.objDatabase.DbGetCount("OutputData", "[Project] = '" & MelbeVik.Helpers.Data.DatabaseUtil.SqlSafe(Assembly) & "'") > 0 Then
                    'There are no blank Formulas and there is at least 1 Xpress Rule, so Rules are complete
                    Return XpressProjectComplete.Complete
                Else
                    Return XpressProjectComplete.IncompleteRule
                End If
            Else
                Return XpressProjectComplete.IncompleteRule
            End If
        Else
            Return XpressProjectComplete.NoInputs
        End If

    End Function

    ''' <summary>
    ''' The Item assignment adds the part or replaces the cached one. The dictionary must already
    ''' exist from RefreshDrivePartData, and the next RefreshDrivePartData replaces this entry
    ''' again.
    ''' </summary>
    Public Sub UpDateDrivePart(ByVal assemblyType As String, ByVal drivePart As DrivePart)
        'Update or overwrite the entry in mDrivePartDictionary with the supplied DrivePart
        'DrivePart contains the latest data
        Me.mDrivePartDictionary.Item(assemblyType) = drivePart
    End Sub

    'Adds a component to the database and to the DrivePart data
    Public Function Add(ByVal AssemblyFileName As String, ByVal AssemblyType As String, Optional ByRef Id As Integer = 0) As DrivePart
        Dim objAssembly As DrivePart
        ' Duplicates are checked by file name, not by type name; when the file is already
        ' registered, Nothing is returned, Id keeps the caller's value and no cache changes.
        Dim count As Integer = Me.objDatabase.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [AssemblyType] WHERE [AssemblyFileName] = '" & MelbeVik.Helpers.Data.DatabaseUtil.SqlSafe(AssemblyFileName) & "'", 0)
        'If the component is not already saved in AssemblyType ...
        If count < 1 Then
            ' Records whether the insert itself succeeded, so the handler can tell a failed insert
            ' from a failure in the cache updates after it.
            Dim inserted As Boolean = False
            Try
                ' Id is ByRef, so the caller receives the identity value returned for the new row.
                Id = Me.objDatabase.DbExecuteAndGetId("INSERT INTO [AssemblyType] ([AssemblyType], [AssemblyFileName]) VALUES ('" & MelbeVik.Helpers.Data.DatabaseUtil.SqlSafe(AssemblyType) & "', '" & MelbeVik.Helpers.Data.DatabaseUtil.SqlSafe(AssemblyFileName) & "')")
                inserted = True
                'assyTypeDetails is an AssemblyTypeDetail
                Dim assyTypeDetails As AssemblyTypeDetails
                assyTypeDetails = New AssemblyTypeDetails
                assyTypeDetails.AssemblyFileName = AssemblyFileName
                ' A new part has no inputs yet, so it starts as NoInputs with IsProject and
                ' IsRunnable left False, without calling IsXpress; the top-level dictionary is not
                ' updated here.
                assyTypeDetails.XpressStatus = XpressProjectComplete.NoInputs
                Me.mAssemblyDictionary.Item(AssemblyType) = assyTypeDetails
                ' The part is cached directly, so callers see it without a full refresh; both
                ' mAssemblyDictionary and mDrivePartDictionary must already exist.
                objAssembly = New DrivePart(Me.objDatabase, AssemblyType)
                objAssembly.AssemblyFileName = AssemblyFileName
                objAssembly.Drawings.AssemblyName = AssemblyType
                Me.mDrivePartDictionary.Item(AssemblyType) = objAssembly
                Return objAssembly
            Catch ex As Exception
                'This Add method could be called twice before the XpressInputData query picks up new records.
                If inserted OrElse Me.objDatabase.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [AssemblyType] WHERE [AssemblyFileName] = '" & MelbeVik.Helpers.Data.DatabaseUtil.SqlSafe(AssemblyFileName) & "'", 0) < 1 Then
                    Throw
                End If
                Return Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Steps run in this order. First the link to this parent is removed. Then the remaining uses
    ''' are counted, so the link just deleted is no longer counted. The assembly's own child links
    ''' and component data are removed only when no other parent still lists the assembly. The
    ''' cached dictionaries are rebuilt from the database at the end.
    ''' </summary>
    Public Function Delete(ByVal AssemblyName As String, ByVal ParentAssemblyName As String, _
            ByVal ProjectName As String, ByVal FullPath As String) As Boolean
        'delete any reference to the assembly from the database
        'Delete assembly reference from ParentChild table
        Me.objDatabase.DbExecute("DELETE FROM [ParentChild] WHERE [Parent] = '" & MelbeVik.Helpers.Data.DatabaseUtil.SqlSafe(ParentAssemblyName) & "' AND [Child] = '" & MelbeVik.Helpers.Data.DatabaseUtil.SqlSafe(AssemblyName) & "'")

        'Only delete the components if part is only used once, in one place
        If Me.IsPartUsedAnyWhereElse(AssemblyName, ParentAssemblyName) = False Then
            'Delete where the assembly is the Parent in the ParentChild table
            Me.objDatabase.DbExecute("DELETE FROM [ParentChild] WHERE [Parent] = '" & MelbeVik.Helpers.Data.DatabaseUtil.SqlSafe(AssemblyName) & "'")
            'Delete the component from AssemblyType
            Me.objDatabase.DbExecute("DELETE FROM [AssemblyType] WHERE [AssemblyType] = '" & MelbeVik.Helpers.Data.DatabaseUtil.SqlSafe(AssemblyName) & "'")
            'All parameters of component
            Me.objDatabase.DbExecute("DELETE FROM [tab_PartParams] WHERE [ComponentName] = '" & MelbeVik.Helpers.Data.DatabaseUtil.SqlSafe(AssemblyName) & "'")
            'Delete all Rules
            Me.objDatabase.DbExecute("DELETE FROM [OutputData] WHERE [AssemblyName] = '" & MelbeVik.Helpers.Data.DatabaseUtil.SqlSafe(AssemblyName) & "'")
            'Delete Xpress Inputs of component
            Me.objDatabase.DbExecute("DELETE FROM [XpressInputData] WHERE [AssemblyName] = '" & MelbeVik.Helpers.Data.DatabaseUtil.SqlSafe(AssemblyName) & "'")
        End If
        'Delete this particular rule
        If ProjectName <> "" Then
            ' This rule row is removed whether or not the component's own data was kept; an empty
            ' ProjectName skips the step.
            Me.objDatabase.DbExecute("DELETE FROM [OutputData] WHERE [Project] = '" & MelbeVik.Helpers.Data.DatabaseUtil.SqlSafe(ProjectName) & "' AND [FullPath] = '" & MelbeVik.Helpers.Data.DatabaseUtil.SqlSafe(FullPath) & "'")
        End If
        'Refresh DrivePart Data
        Me.RefreshDrivePartData()
        ' Every run of this method returns True, so the result carries no success information.
        Return True
    End Function

    ''' <summary>
    ''' Counts the ParentChild rows that list the assembly as a child under any other parent. If
    ''' Bolt sits under Frame and Door, removing it from Frame finds the Door row and returns True,
    ''' and Delete keeps Bolt's data; with Frame as its only parent, the count is 0.
    ''' </summary>
    Private Function IsPartUsedAnyWhereElse(ByVal WhichAssyName As String, ByVal WhichParentName As String) As Boolean
        Dim qty As Integer = Me.objDatabase.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [ParentChild] WHERE [Parent] <> '" & MelbeVik.Helpers.Data.DatabaseUtil.SqlSafe(WhichParentName) & "' AND [Child] = '" & MelbeVik.Helpers.Data.DatabaseUtil.SqlSafe(WhichAssyName) & "'", 0)
        If qty > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returning Nothing from the lease hook gives the remoted instance an infinite lifetime, so
    ''' the remoting infrastructure does not disconnect it when it sits idle.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overloads Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

End Class
End Namespace
