' Records assembly output fields in the OutputData table in two steps: AddOutputDataToTable
' inserts a row with empty Formula and Result, and StoreFormulaAndResult later fills both for the
' row found by FullPath and Project. The Project column holds the top-level assembly passed to the
' insert, so the same value must be given to StoreFormulaAndResult for its updates to reach that
' row.
Imports MelbeVik.Helpers.Data

Namespace PartInformation
Public Class DriveOutputData : Inherits MarshalByRefObject
    Friend Sub New(ByVal AssemblyName As String, ByVal group As MelbeVik.Group)
        MyDatabase = group
        MyAssemblyName = AssemblyName
    End Sub
    Private MyDatabase As Group
    Private MyAssemblyName As String
    Friend Property AssemblyName() As String
        Get
            Return MyAssemblyName
        End Get
        Set(ByVal value As String)
            MyAssemblyName = value
        End Set
    End Property
    <Serializable()> _
        Public Structure OutputLine
        Public FullPath As String
        Public Parent As String
        Public Formula As String
        Public Result As String
        Public Type As XpressOutputTypes
        Public FieldName As String
        Public FileName As String
        Public IsAssembly As Boolean
        Public Comment As String
        Public FullPathAlias As String
    End Structure
    ''' <summary>
    ''' No duplicate check is made, so two calls for one path and project add two rows. The returned
    ''' OutputLine mirrors the inserted values, takes FileName from the AssemblyName argument rather
    ''' than the instance's assembly name, and leaves IsAssembly, Comment and FullPathAlias at their
    ''' defaults.
    ''' </summary>
    Public Function AddOutputDataToTable(ByVal TopLevelAssembly As String, ByVal FullPath As String, ByVal AssemblyName As String, ByVal Parent As String, ByVal Type As XpressOutputTypes, ByVal FieldName As String, ByVal InvalidFormulaString As String) As OutputLine
        Dim OutputRecord As New OutputLine
        MyDatabase.DbExecute("INSERT INTO [OutputData] ([FullPath], [Parent], [Type], [FieldName], [AssemblyName], [Formula], [Result], [Project],  [AlternativeProject]) VALUES " & _
                             "('" & DatabaseUtil.SqlSafe(FullPath) & "', " & _
                             "'" & DatabaseUtil.SqlSafe(Parent) & "', " & _
                             "'" & DatabaseUtil.SqlSafe(XpressOutputs.OutputTypeToString(Type)) & "', " & _
                             "'" & DatabaseUtil.SqlSafe(FieldName) & "', " & _
                             "'" & DatabaseUtil.SqlSafe(AssemblyName) & "', " & _
                             "'', '', " & _
                             "'" & DatabaseUtil.SqlSafe(TopLevelAssembly) & "', " & _
                             "'" & DatabaseUtil.SqlSafe("") & "'" & _
                             ")")

        OutputRecord.FullPath = FullPath
        OutputRecord.Parent = Parent
        OutputRecord.Formula = ""
        OutputRecord.Result = ""
        OutputRecord.Type = Type
        OutputRecord.FieldName = FieldName
        OutputRecord.FileName = AssemblyName
        Return OutputRecord
    End Function

    ''' <summary>
    ''' Shared, so it works with any Group. Both updates change every row with that path and
    ''' project, and when no such row exists nothing is written and this code raises no error.
    ''' </summary>
    Public Shared Sub StoreFormulaAndResult(ByVal group As Group, ByVal TopLevelAssembly As String, ByVal FullPath As String, ByVal Formula As String, ByVal Result As String)
        group.DbExecute("UPDATE [OutputData] SET [Formula] = '" & DatabaseUtil.SqlSafe(Formula) & _
                       "' WHERE [FullPath] = '" & DatabaseUtil.SqlSafe(FullPath) & _
                       "' AND [Project] = '" & DatabaseUtil.SqlSafe(TopLevelAssembly) & "'")
        group.DbExecute("UPDATE [OutputData] SET [Result] = '" & DatabaseUtil.SqlSafe(Result) & _
                       "' WHERE [FullPath] = '" & DatabaseUtil.SqlSafe(FullPath) & _
                       "' AND [Project] = '" & DatabaseUtil.SqlSafe(TopLevelAssembly) & "'")

    End Sub

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

End Class
End Namespace
