' Two serializable database exceptions pass a resource message and the database path to the shared
' DatabaseException base. The validation exception also carries its error list, writing it to
' serialization data and reading it back under one key.
Imports System
Imports System.ComponentModel
Imports System.Runtime.Serialization

''' <summary>
''' Exception thrown when opening a database file fails.
''' </summary>
''' 
<Serializable()>  _
Public Class DatabaseOpenException
    Inherits MelbeVik.DatabaseException
    Public Sub New(ByVal innerException As Exception, ByVal databasePath As String)
        MyBase.New(ExceptionResources.ExDatabaseOpen, innerException, databasePath)
    End Sub
    <EditorBrowsableAttribute(EditorBrowsableState.Advanced)>  _
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class

''' <summary>
''' Exception thrown when a database is missing data.
''' </summary>
''' 
<Serializable()>  _
Public Class DatabaseValidationException
    Inherits MelbeVik.DatabaseException
    Private mValidationErrors As String()
    Public Sub New(ByVal databasePath As String, ByVal validationErrors As String())
        MyBase.New(ExceptionResources.ExDatabaseValidation, Nothing, databasePath)
        ' The array reference is kept as given and is not checked for Nothing.
        Me.mValidationErrors = validationErrors
    End Sub
    <EditorBrowsableAttribute(EditorBrowsableState.Advanced)>  _
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
        ' This key must match the one written in GetObjectData, or the error list cannot be
        ' restored.
        Me.mValidationErrors = CType(info.GetValue("mValidationErrors", GetType(String())), String())
    End Sub
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Base fields are written first, so the restored exception keeps its message and path as
        ' well as the error list.
        MyBase.GetObjectData(info, context)
        info.AddValue("mValidationErrors", Me.mValidationErrors)
    End Sub
End Class
