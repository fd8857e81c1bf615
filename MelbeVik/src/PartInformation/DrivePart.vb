' Represents one driven part or assembly type, keyed by its assembly type name, and pairs
' in-memory collections of its dimensions, features, custom properties, drawings, subassemblies
' and parents with helper objects that write changes to the database reached through a shared
' Group. The Friend add, update and remove methods call the database helper first and change the
' in-memory collection only when the helper reports success, so the two stay in step. Other
' members read or write the AssemblyType, CloneList, ParentChild, tab_PartParams, OutputData and
' file-format tables directly through the Group, using the assembly type and, for clone rows, the
' change suffix as keys. Clone builds a new instance on the same Group and copies the state and an
' item-by-item clone of each collection into it. The class derives from MarshalByRefObject, so it
' can be used across application domains, and it overrides its lease so it is not collected while
' that domain lives.
Option Explicit On
Option Strict Off
Imports MelbeVik.Helpers.Data

Namespace PartInformation
    Public Class DrivePart
        Inherits MarshalByRefObject

        ''' <summary>
        ''' The {0} and {1} placeholders in these queries are filled by Group.DbBuildQuery with the
        ''' assembly type or file names supplied at the call site.
        ''' </summary>
        Private Const SQL_GET_PART_PARAMETERS As String = "SELECT [Id],[AssemblyFileName],[ComponentName],[Parameter],[PrettyName],[ComponentFileName],[ParameterType] FROM tab_PartParams WHERE [ComponentName]={0}"
        Private Const SQL_UPDATE_FILE_LOCATION As String = "UPDATE [AssemblyType] SET [AssemblyFileName] = {0} WHERE [AssemblyType] = {1}"
        ''' <summary>
        ''' {0} appears twice, so both AssemblyFileName and ComponentFileName get the new name on
        ''' every row that still has the old assembly file name.
        ''' </summary>
        Private Const SQL_UPDATE_FILE_LOCATION_IN_TAB_PARTPARAMS As String = "UPDATE [tab_PartParams] SET [AssemblyFileName] = {0}, [ComponentFileName] = {0} WHERE [AssemblyFileName] = {1}"
        ''' <summary>
        ''' SetConfigDriven inserts this only after SQL_CHECK_DRIVENCONFIG returns 0, so that method
        ''' adds no second Configuration row for the same component.
        ''' </summary>
        Private Const SQL_INSERT_DRIVENCONFIG As String = "INSERT INTO [tab_PartParams] ([ComponentName],[Parameter],[PrettyName],[ParameterType]) VALUES ({0}, 'Configuration', 'Configuration', 'Configuration')"
        Private Const SQL_DELETE_DRIVENCONFIG As String = "DELETE FROM [tab_PartParams] WHERE [ComponentName] = {0} AND [ParameterType] = 'Configuration'"
        Private Const SQL_DELETE_DRIVENCONFIG_FROM_OUTPUTDATA As String = "DELETE FROM [OutputData] WHERE [AssemblyName] = {0} AND [Type] = 'Configuration'"
        Private Const SQL_CHECK_DRIVENCONFIG As String = "SELECT COUNT(*) FROM [tab_PartParams] WHERE [ComponentName] = {0} AND [ParameterType] = 'Configuration'"

        ''' <summary>
        ''' Acts as a lazy cache: Nothing means the AssemblyType table has not been read yet, and
        ''' the AssemblyFileName getter fills it on first access.
        ''' </summary>
        Private mAssemblyFileName As String
        ''' <summary>
        ''' The key for almost every query in this class; it is set once in the constructor and
        ''' exposed read-only.
        ''' </summary>
        Private mAssemblyType As String
        Private mOriginalAssemblyType As String
        Private mCurrentAssemblyType As String
        Private mCurrentFileName As String
        Private mNewFileName As String
        Private mDriveConfig As Boolean
        Private mstrCurrentNumber As String
        Private mstrRelativePath As String
        Private mstrConfiguration As String
        ''' <summary>
        ''' Holds which parts of the record were loaded, as OpenStyle flags; within this class it is
        ''' only copied by Clone.
        ''' </summary>
        Private mOpenStyle As OpenStyle
        Private mChangeSuffix As String
        ''' <summary>
        ''' No member of this class assigns it except Clone, which copies it from the source, so it
        ''' keeps Integer's default of 0 unless Clone copies a different value.
        ''' </summary>
        Private mCloneID As Integer

        'Parts inherent collections
        Private mobjDimensions As DriveDimensionCollection
        Private mobjFeatures As DriveFeatureCollection
        Private mobjCustomProps As DriveCustomPropCollection
        Private mobjDrawings As DriveDrawingCollection
        Private mobjSubAssemblies As DriveSubAssemblyCollection
        Private mobjDriveParents As DriveParentCollection
        Private objGroup As Group
        Private mobjOutputData As DriveOutputData

        ''' <summary>
        ''' Database-side helpers for the in-memory collections above; the Friend add, update and
        ''' remove methods call these first and touch the matching collection only when they return
        ''' True.
        ''' </summary>
        Private mDriveDimensions As DriveDimensions
        Private mDriveFeatures As DriveFeatures
        Private mDriveProperties As DriveCustomProps
        Private mDriveParents As DriveParents

        ''' <summary>
        ''' Private, so no instance can be created without a Group and an assembly type.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Every helper gets the same assembly type and Group, so all of them act on this part's
        ''' rows; the collections start empty, and only the drawing collection is handed the Group.
        ''' </summary>
        Public Sub New(ByVal group As Group, ByVal assemblyType As String)

            objGroup = group
            mAssemblyType = assemblyType

            mDriveDimensions = New DriveDimensions(mAssemblyType, objGroup)
            mDriveFeatures = New DriveFeatures(mAssemblyType, objGroup)
            mDriveProperties = New DriveCustomProps(mAssemblyType, objGroup)
            mDriveParents = New DriveParents(mAssemblyType, objGroup)
            mobjOutputData = New DriveOutputData(mAssemblyType, objGroup)

            mobjDimensions = New DriveDimensionCollection
            mobjFeatures = New DriveFeatureCollection
            mobjCustomProps = New DriveCustomPropCollection
            mobjDrawings = New DriveDrawingCollection(objGroup)
            mobjSubAssemblies = New DriveSubAssemblyCollection
            mobjDriveParents = New DriveParentCollection
        End Sub

        ''' <summary>
        ''' The constructor gives the copy fresh helpers and empty collections; each item is then
        ''' cloned and added straight to those collections rather than through AddDimension and the
        ''' others, so cloning writes nothing to the database.
        ''' </summary>
        Public Function Clone() As DrivePart

            Dim pClone As New DrivePart(objGroup, mAssemblyType)
            ' The drawing collection made by the constructor has no AssemblyName set, so it is
            ' given the source's assembly type before drawings are copied in.
            pClone.mobjDrawings.AssemblyName = mAssemblyType

            pClone.mAssemblyFileName = mAssemblyFileName
            pClone.mAssemblyType = mAssemblyType
            pClone.mOriginalAssemblyType = mOriginalAssemblyType
            pClone.mCurrentAssemblyType = mCurrentAssemblyType
            pClone.mCurrentFileName = mCurrentFileName
            pClone.mNewFileName = mNewFileName
            pClone.mDriveConfig = Me.mDriveConfig
            pClone.mstrCurrentNumber = Me.mstrCurrentNumber
            pClone.mstrRelativePath = Me.mstrRelativePath
            pClone.mstrConfiguration = Me.mstrConfiguration
            pClone.mOpenStyle = Me.mOpenStyle
            pClone.mChangeSuffix = Me.mChangeSuffix
            pClone.mCloneID = Me.mCloneID

            'Clone the drive dimensions and add to clone
            For Each pDimension As DriveDimension In mobjDimensions
                pClone.Dimensions.Add(pDimension.Clone)
            Next

            'Clone the drive features and add to clone
            For Each pFeature As DriveFeature In mobjFeatures
                pClone.Features.Add(pFeature.Clone)
            Next

            'Clone the drive Custom Properties and add to clone
            For Each pCustomProp As DriveCustomProp In mobjCustomProps
                pClone.CustomProps.Add(pCustomProp.Clone)
            Next

            'Clone the drawings and add to clone

            For Each pDrawing As DriveDrawing In mobjDrawings
                pClone.Drawings.Add(pDrawing.Clone)

            Next

            'Clone the subassemblies and add to clone
            For Each pSubAssembly As DriveSubAssembly In mobjSubAssemblies
                pClone.SubAssemblies.Add(pSubAssembly.Clone)
            Next

            'Clone The Parents collection
            Dim oparent As DriveParent
            For Each oparent In mobjDriveParents
                pClone.Parents.Add(oparent.Clone)
            Next

            Return pClone

        End Function
        ''' <summary>
        ''' Maps a clone file name back to its assembly type in CloneList; this is the reverse of
        ''' GetCloneFileName, which looks up by type and suffix.
        ''' </summary>
        Public Function GetAssemblyTypeFromPath(ByVal FileNameIn As String) As String

            Return objGroup.DbGetValue(Of String)("SELECT [AssemblyType] FROM [CloneList] WHERE [CloneFileName] = '" & DatabaseUtil.SqlSafe(FileNameIn) & "'", String.Empty)

        End Function
        Public Function GetChangeSuffixFromPath(ByVal FileNameIn As String) As String

            Return objGroup.DbGetValue(Of String)("SELECT [ChangeSuffix] FROM [CloneList] WHERE [CloneFileName] = '" & DatabaseUtil.SqlSafe(FileNameIn) & "'", String.Empty)

        End Function

        ''' <summary>
        ''' Read-only because the constructor binds every helper object to this value; changing it
        ''' later would leave them pointing at the old type.
        ''' </summary>
        Public ReadOnly Property AssemblyType() As String
            Get
                Return mAssemblyType
            End Get
        End Property

        Public Property CurrentAssemblyType() As String
            Get
                Return mCurrentAssemblyType
            End Get
            Set(ByVal Value As String)
                mCurrentAssemblyType = Value
            End Set
        End Property

        Public Property CurrentFileName() As String
            Get
                Return mCurrentFileName
            End Get
            Set(ByVal Value As String)
                mCurrentFileName = Value
            End Set
        End Property

        Public Property DriveConfiguration() As Boolean
            Get
                Return mDriveConfig
            End Get
            Set(ByVal Value As Boolean)
                mDriveConfig = Value
            End Set
        End Property

        'Other methods.

        Public Function CheckIllegalChars(ByVal NameIn As String) As String

            Dim results As String = ""
            Dim intcount As Integer = 0
            Dim lookforchar As String
            lookforchar = " . ? [ ] ' "

            For intcount = 0 To NameIn.Length - 1
                Select Case NameIn.Chars(intcount)
                    Case "'", ".", "?", "[", "]"
                        results = lookforchar
                        Exit For
                    Case Else
                        results = ""
                End Select
            Next

            CheckIllegalChars = results

        End Function

        ''' <summary>
        ''' Reads through AssemblyFileName, so the first call can trigger the database load; the
        ''' extension is lowercased first, so "Top.SLDASM" counts as an assembly and "Top.sldprt"
        ''' does not.
        ''' </summary>
        Public ReadOnly Property IsAssembly() As Boolean
            Get
                Dim AssemblyExtension As String
                If AssemblyFileName Is Nothing Then
                    IsAssembly = False
                Else
                    If AssemblyFileName = "" Then
                        IsAssembly = False
                    Else
                        AssemblyExtension = System.IO.Path.GetExtension(AssemblyFileName).ToLower()
                        If AssemblyExtension = ".sldasm" Then
                            IsAssembly = True
                        Else
                            IsAssembly = False
                        End If
                    End If
                End If
            End Get
        End Property

        Public Property CurrentNumber() As String
            Get
                Return mstrCurrentNumber
            End Get
            Set(ByVal Value As String)
                mstrCurrentNumber = Value
            End Set
        End Property

        ''' <summary>
        ''' Adds to the database through the helper first; if that fails, the in-memory collection
        ''' is left unchanged and False is returned.
        ''' </summary>
        Friend Function AddDimension(ByVal NewDimension As DriveDimension) As Boolean
            'This is an internal Method

            If mDriveDimensions.Add(NewDimension) = True Then
                mobjDimensions.Add(NewDimension)
                Return True
            Else
                Return False
            End If
        End Function

        Friend Function AddFeature(ByVal NewFeature As DriveFeature) As Boolean
            'This is an internal Method

            If mDriveFeatures.Add(NewFeature) = True Then
                mobjFeatures.Add(NewFeature)
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Finds the in-memory dimension by PrettyName and copies the new ParameterName onto it, so
        ''' the pretty name acts as the stable key when the address changes.
        ''' </summary>
        Friend Function UpdateDimensionAddress(ByVal NewDimension As DriveDimension) As Boolean
            If mDriveDimensions.UpdateAddress(NewDimension) = True Then
                mobjDimensions.Item(NewDimension.PrettyName).ParameterName = NewDimension.ParameterName
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Works the other way from UpdateDimensionAddress: the ordinal, case-sensitive
        ''' ParameterName is the key and PrettyName is changed. If the helper succeeds but no
        ''' in-memory dimension has that exact ParameterName, the method still returns False.
        ''' </summary>
        Friend Function UpdateDimensionName(ByVal newdimension As DriveDimension) As Boolean
            'Changes the prettyname
            'objMatch is the object to be modified

            If mDriveDimensions.UpdateName(newdimension) = True Then
                For Each objMatch As DriveDimension In mobjDimensions
                    If String.Equals(objMatch.ParameterName, newdimension.ParameterName, StringComparison.Ordinal) Then
                        objMatch.PrettyName = newdimension.PrettyName
                        Return True
                    End If
                Next
            End If
            Return False
        End Function

        ''' <summary>
        ''' Like UpdateDimensionAddress, the in-memory feature is found by PrettyName and only its
        ''' ParameterName is replaced.
        ''' </summary>
        Friend Function UpdateFeature(ByVal NewFeature As DriveFeature) As Boolean
            If mDriveFeatures.Update(NewFeature) = True Then
                mobjFeatures.Item(NewFeature.PrettyName).ParameterName = NewFeature.ParameterName
                Return True
            Else
                Return False
            End If
        End Function

        Friend Function AddCustomProperty(ByVal NewCustomProp As DriveCustomProp) As Boolean
            'This is an internal method

            If mDriveProperties.Add(NewCustomProp) = True Then
                mobjCustomProps.Add(NewCustomProp)
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Only the parent name goes into the in-memory Parents collection; the child name goes to
        ''' the database helper alone.
        ''' </summary>
        Friend Function AddParentChildRelationShip(ByVal NewParent As String, ByVal NewChild As String) As Boolean
            If mDriveParents.Add(NewParent, NewChild) = True Then
                mobjDriveParents.Add(NewParent)
                Return True
            Else
                Return False
            End If
        End Function

        Friend Function RemoveDimension(ByVal Dimension As DriveDimension) As Boolean
            'This is an internal method

            If mDriveDimensions.Delete(Dimension) = True Then
                mobjDimensions.Remove(Dimension)
                Return True
            Else
                Return False
            End If
        End Function

        Friend Function RemoveDimension(ByVal DimensionName As String) As Boolean
            'This is an internal method
            If mDriveDimensions.Delete(DimensionName) = True Then
                mobjDimensions.Remove(DimensionName)
                Return True
            Else
                Return False
            End If
        End Function

        Friend Function RemoveFeature(ByVal NewFeature As DriveFeature) As Boolean
            'This is an internal method
            If mDriveFeatures.Delete(NewFeature) = True Then
                mobjFeatures.Remove(NewFeature)
                Return True
            Else
                Return False
            End If
        End Function
        Friend Function RemoveFeature(ByVal FeatureName As String) As Boolean
            'This is an internal method
            If mDriveFeatures.Delete(FeatureName) = True Then
                mobjFeatures.Remove(FeatureName)
                Return True
            Else
                Return False
            End If
        End Function

        Friend Function RemoveCustomProperty(ByVal NewCustomProp As DriveCustomProp) As Boolean
            'This is an internal method
            If mDriveProperties.Delete(NewCustomProp) = True Then
                mobjCustomProps.Remove(NewCustomProp)
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Unlike the other removers, this one only calls the helper and leaves mobjDriveParents
        ''' unchanged.
        ''' </summary>
        Friend Function RemoveParentChildRelationship(ByVal ParentName As String, ByVal chileName As String) As Boolean
            Return mDriveParents.Delete(ParentName, chileName)
        End Function

        ''' <summary>
        ''' True when at least one AssemblyType row stores exactly this file name as its
        ''' AssemblyFileName.
        ''' </summary>
        Public Function IsQuadeFenPart(ByVal FileNameIn As String) As Boolean
            Dim intCount As Integer
            intCount = objGroup.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [AssemblyType] WHERE [AssemblyFileName] = '" & DatabaseUtil.SqlSafe(FileNameIn) & "'", 0)
            If intCount > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Same check as the instance overload, but it takes the Group directly, so a caller can
        ''' test a file before any DrivePart exists.
        ''' </summary>
        Public Shared Function IsQuadeFenPart(ByVal group As Group, ByVal FileNameIn As String) As Boolean
            Dim intCount As Integer
            intCount = group.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [AssemblyType] WHERE [AssemblyFileName] = '" & DatabaseUtil.SqlSafe(FileNameIn) & "'", 0)
            If intCount > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' The assembly type key is the file name without folder or extension, so
        ''' "C:\Parts\Bracket.sldprt" is looked up as "Bracket". Returns True only when that type
        ''' exists and its stored file name is a different string, for example
        ''' "D:\Old\Bracket.sldprt"; no row, or an identical path, gives False.
        ''' </summary>
        Public Function DoesFileNameDifferExistingAssemblyType(ByVal FileNameIn As String) As Boolean
            Dim intCount As Integer
            Dim strExistingAssemblyType As String
            intCount = objGroup.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [AssemblyType] WHERE [AssemblyType] = '" & DatabaseUtil.SqlSafe(System.IO.Path.GetFileNameWithoutExtension(FileNameIn)) & "'", 0)
            If intCount > 0 Then
                strExistingAssemblyType = objGroup.DbGetValue(Of String)("SELECT [AssemblyFileName] FROM [AssemblyType] WHERE [AssemblyType] = '" & DatabaseUtil.SqlSafe(System.IO.Path.GetFileNameWithoutExtension(FileNameIn)) & "'", "")
                If strExistingAssemblyType = FileNameIn Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Matches on the type name taken from the file name, not on the full path, so two files
        ''' with the same base name in different folders both match.
        ''' </summary>
        Public Function IsQuadeFenAssemblyType(ByVal FileNameIn As String) As Boolean
            Dim intCount As Integer
            intCount = objGroup.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [AssemblyType] WHERE [AssemblyType] = '" & DatabaseUtil.SqlSafe(System.IO.Path.GetFileNameWithoutExtension(FileNameIn)) & "'", 0)
            If intCount > 0 Then
                Return True
            Else
                Return False
            End If
        End Function


        ''' <summary>
        ''' FullPath is a '|'-separated chain, and every adjacent pair must exist as a ParentChild
        ''' row. For "Top|Sub|Part" the loop checks (Top, Sub) and then (Sub, Part), and stops at
        ''' the first missing link. A path with no '|' passes once FileNameIn itself is a known
        ''' part.
        ''' </summary>
        Public Function IsQuadeFenPath(ByVal FileNameIn As String, ByVal FullPath As String) As Boolean
            Dim intCount As Integer
            Dim intCounter As Integer
            Dim strArray() As String
            IsQuadeFenPath = False

            If Not IsQuadeFenPart(FileNameIn) Then
                Return False
            End If

            strArray = FullPath.Split("|"c)
            If strArray.Length < 2 Then Return True

            For intCounter = 1 To strArray.Length - 1
                intCount = objGroup.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [ParentChild] WHERE [Parent] = '" & DatabaseUtil.SqlSafe(strArray(intCounter - 1)) & "' AND [Child] = '" & DatabaseUtil.SqlSafe(strArray(intCounter)) & "'", 0)
                If intCount = 0 Then
                    Return False
                End If
            Next

            Return True

        End Function
        ''' <summary>
        ''' These reserved names are compared trimmed and case-insensitive: this object's type name,
        ''' order, quadefendrawing, assemblyfilename, configuration and relative path. The database
        ''' lookups below use ParameterName exactly as given, untrimmed. ParameterName must not be
        ''' Nothing.
        ''' </summary>
        Public Function IsExistingParameter(ByVal ParameterName As String) As Boolean

            Dim intCount As Integer

            ' The reserved names return early; when none matches and no ParentChild row exists,
            ' control falls through to the tab_PartParams check after the If block.
            If ParameterName.Trim.ToLower = mAssemblyType.Trim.ToLower Then
                'Parameter is the type name of this object
                Return True
            ElseIf ParameterName.Trim.ToLower = "order" Then
                'Parameter is order
                Return True
            ElseIf ParameterName.Trim.ToLower = "quadefendrawing" Then
                'Parameter is QuadeFenDrawing
                Return True
            ElseIf ParameterName.Trim.ToLower = "assemblyfilename" Then
                Return True
            ElseIf ParameterName.Trim.ToLower = "configuration" Then
                Return True
            ElseIf ParameterName.Trim.ToLower = "relative path" Then
                Return True
            Else

                'Parameter has to be a child of the assembly type

                intCount = objGroup.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [ParentChild] WHERE [Parent] = '" & DatabaseUtil.SqlSafe(mAssemblyType) & "' AND [Child] = '" & DatabaseUtil.SqlSafe(ParameterName) & "'", 0)
                If intCount > 0 Then
                    Return True
                End If

            End If

            intCount = objGroup.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [tab_PartParams] WHERE [ComponentName] = '" & DatabaseUtil.SqlSafe(mAssemblyType) & "' AND [PrettyName] = '" & DatabaseUtil.SqlSafe(ParameterName) & "'", 0)
            If intCount > 0 Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Same ParentChild test that IsExistingParameter uses, but for any parent instead of this
        ''' part's own type.
        ''' </summary>
        Public Function IsExistingChild(ByVal ParentName As String, ByVal ParameterName As String) As Boolean

            Dim intCount As Integer

            intCount = objGroup.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [ParentChild] WHERE [Parent] = '" & DatabaseUtil.SqlSafe(ParentName) & "' AND [Child] = '" & DatabaseUtil.SqlSafe(ParameterName) & "'", 0)

            If intCount > 0 Then
                Return True
            Else
                Return False
            End If

        End Function
        ''' <summary>
        ''' Checks only tab_PartParams for the given component, without the reserved names or the
        ''' ParentChild test of the single-argument overload.
        ''' </summary>
        Public Function IsExistingParameter(ByVal ParentName As String, ByVal ParameterName As String) As Boolean


            Dim intCount As Integer

            intCount = objGroup.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [tab_PartParams] WHERE [ComponentName] = '" & DatabaseUtil.SqlSafe(ParentName) & "' AND [PrettyName] = '" & DatabaseUtil.SqlSafe(ParameterName) & "'", 0)

            If intCount > 0 Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' True adds the Configuration parameter row once; False removes it from tab_PartParams and
        ''' also deletes this type's Configuration rows from OutputData. The mDriveConfig field
        ''' behind DriveConfiguration is not changed here.
        ''' </summary>
        Public Sub SetConfigDriven(ByVal ConfigDriven As Boolean)
            Dim lngConfigExists As Integer

            If ConfigDriven Then
                lngConfigExists = objGroup.DbGetValue(Of Integer)(Group.DbBuildQuery(SQL_CHECK_DRIVENCONFIG, mAssemblyType), 0)
                If lngConfigExists = 0 Then
                    objGroup.DbExecute(Group.DbBuildQuery(SQL_INSERT_DRIVENCONFIG, mAssemblyType))
                End If
            Else
                objGroup.DbExecute(Group.DbBuildQuery(SQL_DELETE_DRIVENCONFIG, mAssemblyType))
                objGroup.DbExecute(Group.DbBuildQuery(SQL_DELETE_DRIVENCONFIG_FROM_OUTPUTDATA, mAssemblyType))
            End If

        End Sub

        ''' <summary>
        ''' The getter reads from the database only while the cache is Nothing; after that it
        ''' returns the cached value, so changes made by others to the AssemblyType row are not
        ''' seen.
        ''' </summary>
        Public Property AssemblyFileName() As String
            Get
                If mAssemblyFileName Is Nothing Then
                    mAssemblyFileName = objGroup.DbGetValue(Of String)("SELECT [AssemblyFileName] FROM [AssemblyType] WHERE [AssemblyType] = '" & DatabaseUtil.SqlSafe(mAssemblyType) & "'", String.Empty)
                End If
                Return mAssemblyFileName
            End Get
            Set(ByVal Value As String)
                Dim strOldFileName As String = AssemblyFileName
                ' Targets the AssemblyType row keyed by this object's type, not by the old file
                ' name.
                objGroup.DbExecute(Group.DbBuildQuery(SQL_UPDATE_FILE_LOCATION, Value, mAssemblyType))
                ' This must run before the field is reassigned below, because its WHERE clause
                ' matches on the old file name. The old name is read through the getter before
                ' the AssemblyType row changes, so it is loaded from the database if not cached.
                objGroup.DbExecute(Group.DbBuildQuery(SQL_UPDATE_FILE_LOCATION_IN_TAB_PARTPARAMS, Value, strOldFileName))
                mAssemblyFileName = Value
            End Set
        End Property
        ''' <summary>
        ''' Shared, so the clone file for any type and change suffix can be found through a Group
        ''' without creating a DrivePart.
        ''' </summary>
        Public Shared Function GetCloneFileName(ByVal Database As Group, ByVal AssemblyType As String, ByVal CloneName As String) As String
            Return Database.DbGetValue(Of String)("SELECT [CloneFileName] FROM [CloneList] WHERE [AssemblyType] = '" & DatabaseUtil.SqlSafe(AssemblyType) & "' AND [ChangeSuffix] = '" & DatabaseUtil.SqlSafe(CloneName) & "'", "")

        End Function
        ''' <summary>
        ''' Looks up the CloneList key for this type and the given suffix; the CloneID property does
        ''' not read this value, so callers must call this method to get it.
        ''' </summary>
        Public Function GetCloneID(ByVal CloneName As String) As Integer
            Return objGroup.DbGetValue(Of Integer)("SELECT [CloneListID] FROM [CloneList] WHERE [AssemblyType] = '" & DatabaseUtil.SqlSafe(mAssemblyType) & "' AND [ChangeSuffix] = '" & DatabaseUtil.SqlSafe(CloneName) & "'", 0)
        End Function
        Public ReadOnly Property CloneID() As Integer
            Get
                Return mCloneID
            End Get
        End Property

        Public Property RelativePath() As String
            Get
                Return mstrRelativePath
            End Get
            Set(ByVal Value As String)
                mstrRelativePath = Value
            End Set
        End Property
        Public Property Configuration() As String
            Get
                Return mstrConfiguration
            End Get
            Set(ByVal Value As String)
                mstrConfiguration = Value
            End Set
        End Property

        Public Property ChangeSuffix() As String
            Get
                Return mChangeSuffix
            End Get
            Set(ByVal Value As String)
                mChangeSuffix = Value
            End Set
        End Property

        ''' <summary>
        ''' Keyed on mChangeSuffix as well as the type, so ChangeSuffix must be set before this is
        ''' read or written. The reader loop keeps the value from the last matching row, and with no
        ''' row the result is False.
        ''' </summary>
        Public Property Generated() As Boolean
            Get
                Dim flg As Boolean
                Using rs As System.Data.IDataReader = objGroup.DbGetReader("SELECT [Generated] FROM [CloneList] WHERE [ChangeSuffix] = '" & DatabaseUtil.SqlSafe(mChangeSuffix) & "' AND [AssemblyType] = '" & DatabaseUtil.SqlSafe(mAssemblyType) & "'")
                    Do While rs.Read
                        flg = DatabaseUtil.DBool(rs("Generated"))
                    Loop

                    Return flg
                End Using
            End Get
            Set(ByVal Value As Boolean)

                ' Writes to every CloneList row with this suffix and type; nothing is inserted
                ' when no such row exists.
                objGroup.DbExecute("UPDATE [CloneList] SET [Generated] = " & DatabaseUtil.SqlBool(Value) & " WHERE [ChangeSuffix] = '" & DatabaseUtil.SqlSafe(mChangeSuffix) & "' AND [AssemblyType] = '" & DatabaseUtil.SqlSafe(mAssemblyType) & "'")

            End Set
        End Property

        ''' <summary>
        ''' Matches on NewFileName alone, so rows for any assembly type with that file name are
        ''' marked; the return value is True whether or not a row matched.
        ''' </summary>
        Public Function MarkForRegeneration(ByVal FileName As String) As Boolean
            objGroup.DbExecute("UPDATE [CloneList] SET [Generated] = " & DatabaseUtil.SqlBool(True) & " WHERE [NewFileName] = '" & DatabaseUtil.SqlSafe(FileName) & "'")
            Return True
        End Function

        ''' <summary>
        ''' Like MarkForRegeneration, this deletes by NewFileName across all assembly types and
        ''' returns True even when nothing was deleted.
        ''' </summary>
        Public Function DeleteClone(ByVal fileName As String) As Boolean
            objGroup.DbExecute("DELETE FROM [CloneList] " & _
                    " WHERE [NewFileName] = '" & DatabaseUtil.SqlSafe(fileName) & "'")
            Return True
        End Function

        ''' <summary>
        ''' This overload reads the CloneList row for the given suffix and has no link to the
        ''' RelativePath field above; the last matching row wins, and no match gives String.Empty.
        ''' </summary>
        Public ReadOnly Property RelativePath(ByVal CloneNameIn As String) As String
            Get

                Using rs As System.Data.IDataReader = objGroup.DbGetReader("SELECT [RelativePath] FROM [CloneList] WHERE [ChangeSuffix] = '" & DatabaseUtil.SqlSafe(CloneNameIn) & "' AND [AssemblyType] = '" & DatabaseUtil.SqlSafe(mAssemblyType) & "'")
                    Dim Result As String = String.Empty
                    Do While rs.Read
                        Result = DatabaseUtil.DStr(rs("RelativePath"))
                    Loop

                    Return Result
                End Using
            End Get
        End Property

        ''' <summary>
        ''' Reads the clone's stored configuration from CloneList instead of the Configuration
        ''' field; the last matching row wins, and no match gives String.Empty.
        ''' </summary>
        Public ReadOnly Property Configuration(ByVal CloneNameIn As String) As String
            Get

                Using rs As System.Data.IDataReader = objGroup.DbGetReader("SELECT [Configuration] FROM [CloneList] WHERE [ChangeSuffix] = '" & DatabaseUtil.SqlSafe(CloneNameIn) & "' AND [AssemblyType] = '" & DatabaseUtil.SqlSafe(mAssemblyType) & "'")
                    Dim Result As String = String.Empty
                    Do While rs.Read
                        Result = DatabaseUtil.DStr(rs("Configuration"))
                    Loop

                    Return Result
                End Using
            End Get
        End Property
        ''' <summary>
        ''' The format name is first turned into its AlternativeFileFormatsID, and the link table is
        ''' then checked for this type and that ID. Setting True inserts the link only when the
        ''' count is 0, so repeated sets add no duplicate rows; setting False deletes every matching
        ''' link.
        ''' </summary>
        Public Property FileFormat(ByVal FormatName As String) As Boolean
            Get
                Dim lngFormatID As Integer
                Dim lngFormatCount As Integer

                lngFormatID = objGroup.DbGetValue(Of Integer)("SELECT [AlternativeFileFormatsID] FROM [AlternativeFileFormats] WHERE [FileFormatName] = '" & DatabaseUtil.SqlSafe(FormatName) & "'", 0)
                lngFormatCount = objGroup.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [AdditionalFileFormatList] WHERE [AssemblyType] = '" & DatabaseUtil.SqlSafe(mAssemblyType) & "' AND [AlternativeFileFormatsID] = " & DatabaseUtil.SqlInt(lngFormatID), 0)

                If lngFormatCount > 0 Then
                    Return True
                Else
                    Return False
                End If

            End Get
            Set(ByVal Value As Boolean)

                Dim lngFormatID As Integer
                Dim lngFormatCount As Integer

                lngFormatID = objGroup.DbGetValue(Of Integer)("SELECT [AlternativeFileFormatsID] FROM [AlternativeFileFormats] WHERE [FileFormatName] = '" & DatabaseUtil.SqlSafe(FormatName) & "'", 0)

                If Value = True Then
                    lngFormatCount = objGroup.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [AdditionalFileFormatList] WHERE [AssemblyType] = '" & DatabaseUtil.SqlSafe(mAssemblyType) & "' AND [AlternativeFileFormatsID] = " & DatabaseUtil.SqlInt(lngFormatID), 0)
                    If lngFormatCount = 0 Then
                        objGroup.DbExecute("INSERT INTO [AdditionalFileFormatList] ([AssemblyType], [AlternativeFileFormatsID]) VALUES ('" & DatabaseUtil.SqlSafe(mAssemblyType) & "', " & DatabaseUtil.SqlInt(lngFormatID) & ")")
                    End If
                Else
                    objGroup.DbExecute("DELETE FROM [AdditionalFileFormatList] WHERE [AssemblyType] = '" & DatabaseUtil.SqlSafe(mAssemblyType) & "' AND [AlternativeFileFormatsID] = " & DatabaseUtil.SqlInt(lngFormatID))
                End If
            End Set
        End Property
        ''' <summary>
        ''' These properties return the live collections; adding to them directly, as Clone does,
        ''' skips the database helpers.
        ''' </summary>
        Public ReadOnly Property Dimensions() As DriveDimensionCollection
            Get
                Return mobjDimensions
            End Get
        End Property
        Public ReadOnly Property Parents() As DriveParentCollection
            Get
                Return mobjDriveParents
            End Get
        End Property
        Public ReadOnly Property Features() As DriveFeatureCollection
            Get
                Return mobjFeatures
            End Get
        End Property

        Public ReadOnly Property CustomProps() As DriveCustomPropCollection
            Get
                Return mobjCustomProps
            End Get
        End Property

        Public ReadOnly Property Drawings() As DriveDrawingCollection
            Get
                Return mobjDrawings
            End Get
        End Property

        Public ReadOnly Property SubAssemblies() As DriveSubAssemblyCollection
            Get
                Return mobjSubAssemblies
            End Get
        End Property

        Public ReadOnly Property OutputData() As DriveOutputData
            Get
                Return mobjOutputData
            End Get
        End Property
        <Flags()>
        Public Enum OpenStyle
            None = 0
            TypeAndName = 1
            Dimensions = 2
            Features = 4
            CustomProps = 8
            SubAssemblies = 16
            Drawings = 32
            Alternatives = 64
            Parents = 128
            FileFormats = 256
            OutputData = 512
            Instances = 1024
            AllNoSubDetail = 2031
            All = 2047
        End Enum

        Public Property OriginalAssemblyType() As String
            Get
                Return mOriginalAssemblyType
            End Get
            Set(ByVal Value As String)
                mOriginalAssemblyType = Value
            End Set
        End Property

        ''' <summary>
        ''' Held only in memory; MarkForRegeneration and DeleteClone take their file name as a
        ''' parameter and do not read this field.
        ''' </summary>
        Public Property NewFileName() As String
            Get
                Return mNewFileName
            End Get
            Set(ByVal Value As String)
                mNewFileName = Value
            End Set
        End Property

        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
        Public Overrides Function InitializeLifetimeService() As Object
            ' Returning Nothing causes the object to live forever, or 
            ' at least until the context it exists in terminates.
            Return Nothing
        End Function
    End Class

End Namespace
