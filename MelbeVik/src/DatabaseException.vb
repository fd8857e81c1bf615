''' <summary>
''' Exception thrown when working with a group database fails. DatabasePath names the database.
''' </summary>
<Serializable()> _
Public Class DatabaseException
    Inherits Exception
    Private mDatabasePath As String
    Public Sub New(ByVal message As String, ByVal innerException As Exception, ByVal databasePath As String)
        MyBase.New(message, innerException)
        Me.mDatabasePath = databasePath
    End Sub
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        ' The key must match the one written in GetObjectData.
        Me.mDatabasePath = info.GetString("mDatabasePath")
    End Sub
    Public ReadOnly Property DatabasePath() As String
        Get
            Return Me.mDatabasePath
        End Get
    End Property
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("mDatabasePath", Me.mDatabasePath)
    End Sub
End Class

''' <summary>
''' Exception thrown when a database is not of the version this add-in reads. The message comes
''' from the ExDatabaseVersion resource; the connection string stands in for the path.
''' </summary>
<Serializable()> _
Public Class DatabaseVersionException
    Inherits DatabaseException
    Public Sub New(ByVal connectionString As String)
        MyBase.New(ExceptionResources.ExDatabaseVersion, Nothing, connectionString)
    End Sub
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
