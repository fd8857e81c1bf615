' Maintains parent-child links between assemblies in the ParentChild table and reads the parents
' of the assembly named at construction. DriveParents loads those parent names into a
' DriveParentCollection, each wrapped in a DriveParent whose AssemblyType holds the name. The
' Parents property caches the loaded collection. Add and Delete act directly on the table for any
' pair of names and leave the cache alone, so a refresh is needed to see their effect.
Imports MelbeVik.Helpers.Data

Namespace PartInformation
Public Class DriveParents : Inherits MarshalByRefObject
    Friend Sub New(ByVal AssemblyName As String, ByVal database As Group)
        MyAssemblyName = AssemblyName
        MyDatabase = database
    End Sub
    Private MyAssemblyName As String
    Friend Property AssemblyName() As String
        Get
            Return MyAssemblyName
        End Get
        Set(ByVal value As String)
            MyAssemblyName = value
        End Set
    End Property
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
    Private mParents As DriveParentCollection
    ''' <summary>
    ''' Caches the same way as DriveFeatures.Features: True reloads, and False returns the last
    ''' collection, or a new empty one that is then cached.
    ''' </summary>
    Default Public ReadOnly Property Parents(ByVal Refresh As Boolean) As DriveParentCollection
        Get
            If Refresh Then
                mParents = GetDriveParents()
            End If
            If mParents Is Nothing Then
                mParents = New DriveParentCollection
            End If
            Return mParents
        End Get
    End Property
    ''' <summary>
    ''' Reads only the Parent column of rows whose Child equals this instance's assembly name;
    ''' duplicate link rows would appear as duplicate entries.
    ''' </summary>
    Private Function GetDriveParents() As DriveParentCollection
        Dim LocalParents As New DriveParentCollection
        Using DataReader As IDataReader = MyDatabase.DbGetReader("SELECT [Parent] FROM [ParentChild] WHERE [Child] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "'")
            While DataReader.Read()
                Dim p As New DriveParent
                p.AssemblyType = DatabaseUtil.DStr(DataReader("Parent"))
                LocalParents.Add(p)
            End While
        End Using
        Return LocalParents

    End Function

    ''' <summary>
    ''' Takes both names as arguments, so it can link any pair and not only this instance's
    ''' assembly. It returns False without writing when the pair already exists, so a pair added
    ''' here is stored at most once.
    ''' </summary>
    Public Function [Add](ByVal parentName As String, ByVal childName As String) As Boolean
        If MyDatabase.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [ParentChild] WHERE [Parent] = '" & DatabaseUtil.SqlSafe(parentName) & "' AND [Child] = '" & DatabaseUtil.SqlSafe(childName) & "'", 0) < 1 Then
            MyDatabase.DbExecute("INSERT INTO [ParentChild] ([Parent], [Child]) VALUES ('" & DatabaseUtil.SqlSafe(parentName) & "', '" & DatabaseUtil.SqlSafe(childName) & "')")
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns False when the pair is absent; otherwise it deletes every row for the pair and
    ''' returns True.
    ''' </summary>
    Public Function Delete(ByVal parentName As String, ByVal childName As String) As Boolean
        If MyDatabase.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [ParentChild] WHERE [Parent] = '" & DatabaseUtil.SqlSafe(parentName) & "' AND [Child] = '" & DatabaseUtil.SqlSafe(childName) & "'", 0) > 0 Then
            MyDatabase.DbExecute("DELETE FROM [ParentChild] WHERE [Parent] = '" & DatabaseUtil.SqlSafe(parentName) & "' AND [Child] = '" & DatabaseUtil.SqlSafe(childName) & "'")
        Else
            Return False
        End If
        Return True
    End Function

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

End Class

Public Class DriveParent : Inherits MarshalByRefObject
    ''' <summary>
    ''' Holds a parent assembly's name as read from the Parent column.
    ''' </summary>
    Private mAssemblyType As String
    Public Function Clone() As DriveParent
        Dim newDriveParent As New DriveParent
        newDriveParent.mAssemblyType = mAssemblyType
        Return newDriveParent
    End Function

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    Public Property AssemblyType() As String
        Get
            Return mAssemblyType
        End Get
        Set(ByVal value As String)
            mAssemblyType = value
        End Set
    End Property
End Class

''' <summary>
''' Lookups and removals match on AssemblyType and take the first match. The string Add overload
''' wraps the name in a new DriveParent and, like the other Add, returns the new item's index.
''' </summary>
<Serializable()>
Public Class DriveParentCollection : Inherits ReadOnlyCollectionBase
    Public Function [Add](ByVal DriveInstance As DriveParent) As Integer
        Return InnerList.Add(DriveInstance)
    End Function
    Public Function [Add](ByVal Parentname As String) As Integer
        Dim newParent As New DriveParent
        newParent.AssemblyType = Parentname
        Return InnerList.Add(newParent)
    End Function
    Default Public ReadOnly Property Item(ByVal index As Integer) As DriveParent
        Get
            Return InnerList.Item(index)
        End Get
    End Property
    ''' <summary>
    ''' Stops after the first removal because the loop bound was fixed before RemoveAt shortened the
    ''' list; when nothing matches, the list is unchanged.
    ''' </summary>
    Public Sub Remove(ByVal DriveParent As DriveParent)
        For i As Integer = 0 To InnerList.Count - 1
            If DriveParent.AssemblyType = CType(InnerList(i), DriveParent).AssemblyType Then
                InnerList.RemoveAt(i)
                Exit For
            End If
        Next
    End Sub
    Public Sub Remove(ByVal ParentName As String)
        For i As Integer = 0 To InnerList.Count - 1
            If ParentName = CType(InnerList(i), DriveParent).AssemblyType Then
                InnerList.RemoveAt(i)
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns Nothing when no parent has that name.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal ParentName As String) As DriveParent
        Get
            For i As Integer = 0 To InnerList.Count - 1
                If ParentName = CType(InnerList(i), DriveParent).AssemblyType Then
                    Return CType(InnerList(i), DriveParent)
                End If
            Next
            Return Nothing
        End Get
    End Property

End Class
End Namespace
