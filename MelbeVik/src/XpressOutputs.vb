' Reads the OutputData rows of one project and turns each row into an XpressOutput. Both readers
' filter by the project name given to the constructor. Each column is read inside its own Try, so
' a missing or unconvertible column falls back to an empty string or XpressOutputTypes.None and
' the rest of the row is kept. The Type column holds enum names with spaces where the enum has
' underscores, and the two shared helpers convert between the forms. The class derives from
' MarshalByRefObject and has no lease, so it can be used through remoting across application
' domains.
Imports MelbeVik.Helpers.Data
Imports System.Data

Public Class XpressOutputs
    Inherits MarshalByRefObject

    Private mgroup As Group
    Private MyAssemblyName As String

    Public Sub New(ByVal group As Group, ByVal projectName As String)
        mgroup = group
        MyAssemblyName = projectName
    End Sub

    ''' <summary>
    ''' Setting FileNamesOnly keeps only rows whose Type is 'File Name', which OutputTypeFromString
    ''' parses as the member named File_Name.
    ''' </summary>
    Public Function GetOutputs(Optional ByVal FileNamesOnly As Boolean = False) As XpressOutput()
        Dim outputs As New ArrayList
        Dim Query As String
        If FileNamesOnly Then
            Query = "SELECT * FROM [OutputData] WHERE [Project] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "' AND [Type] = 'File Name'"
        Else
            Query = "SELECT * FROM [OutputData] WHERE [Project] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "'"
        End If
        ' The Using block disposes the reader even when reading throws.
        Using reader As IDataReader = mgroup.DbGetReader(Query)
            While reader.Read()
                Dim FieldData As New XpressOutput(MyAssemblyName)
                ' Each field has its own Try. For example, a row whose Type text matches no enum
                ' member makes Enum.Parse throw, so FieldType becomes None while Result, Formula
                ' and the other fields are still read.
                Try
                    FieldData.CurrentValue = DatabaseUtil.DStr(reader.Item("Result"))
                Catch ex As Exception
                    FieldData.CurrentValue = ""
                End Try
                Try
                    FieldData.FieldType = OutputTypeFromString(DatabaseUtil.DStr(reader.Item("Type")))
                Catch ex As Exception
                    FieldData.FieldType = XpressOutputTypes.None
                End Try
                Try
                    FieldData.Formula = DatabaseUtil.DStr(reader.Item("Formula"))
                Catch ex As Exception
                    FieldData.Formula = ""
                End Try
                Try
                    FieldData.FullPath = DatabaseUtil.DStr(reader.Item("FullPath"))
                Catch ex As Exception
                    FieldData.FullPath = ""
                End Try
                Try
                    FieldData.Parent = DatabaseUtil.DStr(reader.Item("Parent"))
                Catch ex As Exception
                    FieldData.Parent = ""
                End Try
                Try
                    FieldData.FieldName = DatabaseUtil.DStr(reader.Item("FieldName"))
                Catch ex As Exception
                    FieldData.FieldName = ""
                End Try
                outputs.Add(FieldData)
            End While
        End Using
        ' An empty result gives a zero-length array rather than Nothing, so callers can loop over
        ' the result without a null check.
        If outputs.Count > 0 Then
            Dim outputArray(outputs.Count - 1) As XpressOutput
            outputs.CopyTo(outputArray)
            Return outputArray
        Else
            Return {}
        End If
    End Function

    ''' <summary>
    ''' This runs the same unfiltered project query as GetOutputs but keeps only rows that have a
    ''' non-empty FullPathAlias. For the rows it keeps, it also fills that alias.
    ''' </summary>
    Public Function GetOutputAlias() As XpressOutput()
        Dim outputs As New ArrayList
        Dim Query As String
        Query = "SELECT * FROM [OutputData] WHERE [Project] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "'"
        Using reader As IDataReader = mgroup.DbGetReader(Query)
            While reader.Read()
                Dim FieldData As New XpressOutput(MyAssemblyName)
                Try
                    FieldData.FullPathAlias = DatabaseUtil.DStr(reader.Item("FullPathAlias"))
                Catch ex As Exception
                    FieldData.FullPathAlias = ""
                End Try
                ' In Visual Basic, = treats Nothing as equal to String.Empty, so a Nothing alias
                ' skips the row too. The remaining columns are read only for rows that are kept.
                If Not FieldData.FullPathAlias = String.Empty Then
                    Try
                        FieldData.CurrentValue = DatabaseUtil.DStr(reader.Item("Result"))
                    Catch ex As Exception
                        FieldData.CurrentValue = ""
                    End Try
                    Try
                        FieldData.FieldType = OutputTypeFromString(DatabaseUtil.DStr(reader.Item("Type")))
                    Catch ex As Exception
                        FieldData.FieldType = XpressOutputTypes.None
                    End Try
                    Try
                        FieldData.Formula = DatabaseUtil.DStr(reader.Item("Formula"))
                    Catch ex As Exception
                        FieldData.Formula = ""
                    End Try
                    Try
                        FieldData.FullPath = DatabaseUtil.DStr(reader.Item("FullPath"))
                    Catch ex As Exception
                        FieldData.FullPath = ""
                    End Try
                    Try
                        FieldData.Parent = DatabaseUtil.DStr(reader.Item("Parent"))
                    Catch ex As Exception
                        FieldData.Parent = ""
                    End Try
                    Try
                        FieldData.FieldName = DatabaseUtil.DStr(reader.Item("FieldName"))
                    Catch ex As Exception
                        FieldData.FieldName = ""
                    End Try
                    outputs.Add(FieldData)
                End If
            End While
        End Using
        If outputs.Count > 0 Then
            Dim outputArray(outputs.Count - 1) As XpressOutput
            outputs.CopyTo(outputArray)
            Return outputArray
        Else
            Return {}
        End If
    End Function

    ''' <summary>
    ''' For example, File_Name becomes "File Name". This is the inverse of OutputTypeFromString.
    ''' </summary>
    Friend Shared Function OutputTypeToString(ByVal outputType As XpressOutputTypes) As String
        Return outputType.ToString.Replace("_"c, " "c)
    End Function

    ''' <summary>
    ''' Enum.Parse is case-sensitive here and throws ArgumentException for unknown text. A Nothing
    ''' argument fails at Replace. The callers above catch both failures.
    ''' </summary>
    Friend Shared Function OutputTypeFromString(ByVal outputTypeString As String) As XpressOutputTypes
        Return CType(System.Enum.Parse(GetType(XpressOutputTypes), outputTypeString.Replace(" "c, "_"c)), XpressOutputTypes)
    End Function

    '/// <summary>
    '/// Avoids life time service.
    '/// </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overrides Function InitializeLifetimeService() As Object
        ' Returning Nothing gives this object no lease, so its remoting proxy does not expire
        ' while the application domain lives.
        Return Nothing
    End Function

End Class
