' Reads and writes one component's feature parameters in tab_PartParams, matching rows whose
' ComponentName is the assembly name given to the constructor. DriveFeatures sends the SQL through
' its Group and turns each row into a DriveFeature. The features are gathered in a
' DriveFeatureCollection that is searched by PrettyName. The Features property caches the last
' loaded collection, and Add, Update and Delete write straight to the database without touching
' that cache, so callers must read again with Refresh set to True to see their changes.
Imports MelbeVik.Helpers.Data

Namespace PartInformation
Public Class DriveFeatures : Inherits MarshalByRefObject
    Private MyAssemblyName As String
    Friend Property AssemblyName() As String
        Get
            Return MyAssemblyName
        End Get
        Set(ByVal value As String)
            MyAssemblyName = value
        End Set
    End Property

    ''' <summary>
    ''' Written into both AssemblyFileName and ComponentFileName when a row is inserted; the
    ''' constructor does not set it, so assign it before Add, or before Update is given a new pretty
    ''' name.
    ''' </summary>
    Private MyAssemblyFileName As String
    Friend Property AssemblyFileName() As String
        Get
            Return MyAssemblyFileName
        End Get
        Set(ByVal value As String)
            MyAssemblyFileName = value
        End Set
    End Property
    Private MyDatabase As Group

    Friend Sub New(ByVal AssemblyName As String, ByVal database As Group)
        MyAssemblyName = AssemblyName
        MyDatabase = database
    End Sub

    Private mFeatures As DriveFeatureCollection
    ''' <summary>
    ''' Reloads from the database only when Refresh is True. If it is called with False before any
    ''' load, a new empty collection is created and cached, and later calls without Refresh keep
    ''' returning that same empty instance.
    ''' </summary>
    Default Public ReadOnly Property Features(ByVal Refresh As Boolean) As DriveFeatureCollection
        Get
            If Refresh Then
                mFeatures = GetFeatures()
            End If
            If mFeatures Is Nothing Then
                mFeatures = New DriveFeatureCollection
            End If
            Return mFeatures
        End Get
    End Property
    ''' <summary>
    ''' Each matching row gives a DriveFeature with only PrettyName and ParameterName filled. An
    ''' assembly with no feature rows gives an empty collection, not Nothing.
    ''' </summary>
    Private Function GetFeatures() As DriveFeatureCollection
        Dim LocalFeatures As New DriveFeatureCollection
        Using DataReader As IDataReader = MyDatabase.DbGetReader("SELECT * FROM [tab_PartParams] WHERE [ComponentName] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "' AND [ParameterType] = 'Feature'")
            While DataReader.Read()
                Dim NewFeature As New DriveFeature
                NewFeature.PrettyName = DatabaseUtil.DStr(DataReader("PrettyName"))
                NewFeature.ParameterName = DatabaseUtil.DStr(DataReader("Parameter"))
                LocalFeatures.Add(NewFeature)
            End While
        End Using
        Return LocalFeatures
    End Function

    ''' <summary>
    ''' Returns False without writing when this component already has a row with the same pretty
    ''' name. That check does not filter on ParameterType, so a non-feature row with the name also
    ''' blocks the insert.
    ''' </summary>
    Public Function [Add](ByVal NewFeature As DriveFeature) As Boolean
        Dim p As String = NewFeature.PrettyName
        Dim v As String = NewFeature.ParameterName
        If MyDatabase.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [tab_PartParams] WHERE [ComponentName] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "' AND [Prettyname] = '" & DatabaseUtil.SqlSafe(p) & "'", 0) = 0 Then
            Dim sql As String = "INSERT INTO [tab_PartParams] ([AssemblyFileName], [ComponentName], [Parameter], [Prettyname], [ComponentFileName], [ParameterType]) VALUES " & _
                                    "('" & DatabaseUtil.SqlSafe(MyAssemblyFileName) & "', '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "', '" & DatabaseUtil.SqlSafe(v) & "', '" & DatabaseUtil.SqlSafe(p) & "', '" & DatabaseUtil.SqlSafe(MyAssemblyFileName) & "', 'Feature')"
            MyDatabase.DbExecute(sql)
        Else
            Return False
        End If
        Return True

    End Function
    ''' <summary>
    ''' Inserts the row as Add does when the pretty name is new, and otherwise rewrites only the
    ''' Parameter column; it returns True on both paths.
    ''' </summary>
    Public Function Update(ByVal NewFeature As DriveFeature) As Boolean
        Dim p As String = NewFeature.PrettyName
        Dim v As String = NewFeature.ParameterName
        Dim sql As String
        If MyDatabase.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [tab_PartParams] WHERE [ComponentName] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "' AND [Prettyname] = '" & DatabaseUtil.SqlSafe(p) & "'", 0) = 0 Then
            sql = "INSERT INTO [tab_PartParams] ([AssemblyFileName], [ComponentName], [Parameter], [Prettyname], [ComponentFileName], [ParameterType]) VALUES " & _
                                    "('" & DatabaseUtil.SqlSafe(MyAssemblyFileName) & "', '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "', '" & DatabaseUtil.SqlSafe(v) & "', '" & DatabaseUtil.SqlSafe(p) & "', '" & DatabaseUtil.SqlSafe(MyAssemblyFileName) & "', 'Feature')"
            MyDatabase.DbExecute(sql)
        Else
            ' There is no ParameterType filter here either, so every row of this component with
            ' that pretty name takes the new parameter name.
            sql = "UPDATE [tab_PartParams] SET [Parameter] = '" & DatabaseUtil.SqlSafe(v) &
                        "' WHERE [ComponentName] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) &
                        "' AND [Prettyname] = '" & DatabaseUtil.SqlSafe(p) & "'"

            MyDatabase.DbExecute(sql)
        End If
        Return True
    End Function

    Private Const SQL_GET_CLONE_FEATURES As String = "SELECT * FROM [CloneListParameters] WHERE [CloneListID] = {0} AND [Type] = 'Feature'"
    ''' <summary>
    ''' Reads per-clone rows and also fills CurrentValue from the Value column; the result is built
    ''' fresh on each call and is not cached.
    ''' </summary>
    Public Function GetFeatureValues(ByVal CloneListID As Integer) As DriveFeatureCollection
        Dim LocalFeatures As New DriveFeatureCollection
        Using DataReader As IDataReader = MyDatabase.DbGetReader(Group.DbBuildQuery(SQL_GET_CLONE_FEATURES, CloneListID))
            While DataReader.Read()
                Dim NewFeature As New DriveFeature
                NewFeature.PrettyName = DatabaseUtil.DStr(DataReader("PrettyName"))
                NewFeature.ParameterName = DatabaseUtil.DStr(DataReader("Parameter"))
                NewFeature.CurrentValue = DatabaseUtil.DStr(DataReader("Value"))
                LocalFeatures.Add(NewFeature)
            End While
        End Using
        Return LocalFeatures
    End Function

    ''' <summary>
    ''' Deletes the parameter row and also the OutputData rows whose FieldName equals the same
    ''' pretty name for this assembly. Any exception yields False, but the statements run in turn,
    ''' so a failure in the second one leaves the first delete in place.
    ''' </summary>
    Private Function DeleteFeature(ByVal FeatureName As String) As Boolean
        Try
            MyDatabase.DbExecute("DELETE FROM tab_PartParams WHERE PrettyName='" & DatabaseUtil.SqlSafe(FeatureName) & "' AND ComponentName = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "'")
            MyDatabase.DbExecute("DELETE FROM OutputData WHERE FieldName='" & DatabaseUtil.SqlSafe(FeatureName) & "' AND AssemblyName = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "'")
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function Delete(ByVal Feature As DriveFeature) As Boolean
        Return DeleteFeature(Feature.PrettyName)
    End Function

    Public Function Delete(ByVal FeatureName As String) As Boolean
        Return DeleteFeature(FeatureName)
    End Function

    ''' <summary>
    ''' Returning Nothing gives the remoting lease no expiry, so a remoted instance is not
    ''' disconnected by a lease timeout.
    ''' </summary>
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class

    Public Class DriveFeature : Inherits MarshalByRefObject
    Private mPrettyName As String
    Private mCurrentValue As String
    Private mParameterName As String
    Private mAssemblyName As String

    Private mType As String

    ''' <summary>
    ''' Copies all five fields into a new instance, so later changes to the copy do not reach the
    ''' original.
    ''' </summary>
    Public Function Clone() As DriveFeature
        Dim newDriveFeature As New DriveFeature
        newDriveFeature.mPrettyName = mPrettyName
        newDriveFeature.mCurrentValue = mCurrentValue
        newDriveFeature.mParameterName = mParameterName
        newDriveFeature.mAssemblyName = mAssemblyName
        newDriveFeature.mType = mType
        Return newDriveFeature
    End Function

    Property PrettyName() As String
        Get
            Return mPrettyName
        End Get
        Set(ByVal value As String)
            mPrettyName = value
        End Set
    End Property

    Property CurrentValue() As String
        Get
            Return mCurrentValue
        End Get
        Set(ByVal value As String)
            mCurrentValue = value
        End Set
    End Property

    Property ParameterName() As String
        Get
            Return mParameterName
        End Get
        Set(ByVal value As String)
            mParameterName = value
        End Set
    End Property

    Public Property AssemblyName() As String
        Get
            Return mAssemblyName
        End Get
        Set(ByVal value As String)
            mAssemblyName = value
        End Set
    End Property

    Public Property Type() As String
        Get
            Return mType
        End Get
        Set(ByVal value As String)
            mType = value
        End Set
    End Property


    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
    End Class
''' <summary>
''' Add does no duplicate check, and lookups and removals take the first PrettyName match, so a
''' second feature with the same name is kept but cannot be reached by name.
''' </summary>
<Serializable()> _
Public Class DriveFeatureCollection : Inherits ReadOnlyCollectionBase
    Public Function [Add](ByVal DriveFeature As DriveFeature) As Integer
        Return InnerList.Add(DriveFeature)
    End Function
    ''' <summary>
    ''' The argument must not be Nothing, because its PrettyName is read; if nothing matches, the
    ''' list is left unchanged.
    ''' </summary>
    Public Sub Remove(ByVal DriveFeature As DriveFeature)
        For i As Integer = 0 To InnerList.Count - 1
            If DriveFeature.PrettyName = CType(InnerList(i), DriveFeature).PrettyName Then
                InnerList.RemoveAt(i)
                ' Exit For is required: the loop bound was fixed when the loop started, so
                ' carrying on after RemoveAt would index past the end of the shorter list.
                Exit For
            End If
        Next
    End Sub
    Public Sub Remove(ByVal FeatureName As String)
        For i As Integer = 0 To InnerList.Count - 1
            If FeatureName = CType(InnerList(i), DriveFeature).PrettyName Then
                InnerList.RemoveAt(i)
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns Nothing instead of throwing when no name matches. VB string equality treats Nothing
    ''' and an empty string as equal.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal FeatureName As String) As DriveFeature
        Get
            For i As Integer = 0 To InnerList.Count - 1
                If FeatureName = CType(InnerList(i), DriveFeature).PrettyName Then
                    Return CType(InnerList(i), DriveFeature)
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' An index outside 0 to Count - 1 makes the underlying ArrayList throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As DriveFeature
        Get
            Return CType(InnerList.Item(index), DriveFeature)
        End Get
    End Property

End Class
End Namespace
