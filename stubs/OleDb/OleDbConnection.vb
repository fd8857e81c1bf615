' Stands in for System.Data.OleDb.OleDbConnection with the Jet 4.0 provider, which Mono does not
' have (New OleDbConnection throws NotImplementedException). It opens the file named by the
' connection string's Data Source as a SQLite database through Mono.Data.Sqlite; OleDbCommand
' hands it the add-in's SQL.
Namespace Global.System.Data.OleDb
    Public Class OleDbConnection
        Implements IDbConnection

        Private mConnection As Mono.Data.Sqlite.SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString As String Implements IDbConnection.ConnectionString

        Public ReadOnly Property State As ConnectionState Implements IDbConnection.State
            Get
                If mConnection Is Nothing Then Return ConnectionState.Closed
                Return mConnection.State
            End Get
        End Property

        ''' <summary>
        ''' Data Source may be quoted, with doubled quotes inside. Mono.Data.Sqlite takes a path
        ''' holding ; but none holding , or ". As with Jet, a missing file or one that is not a
        ''' database gives OleDbException.
        ''' </summary>
        Public Sub Open() Implements IDbConnection.Open
            Dim jet As New Common.DbConnectionStringBuilder()
            jet.ConnectionString = ConnectionString
            Dim sqlite As New Mono.Data.Sqlite.SqliteConnectionStringBuilder()
            sqlite.DataSource = CStr(jet("Data Source"))
            sqlite.FailIfMissing = True
            mConnection = New Mono.Data.Sqlite.SqliteConnection(sqlite.ConnectionString)
            Try
                mConnection.Open()
            Catch ex As Mono.Data.Sqlite.SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Sub

        Public Sub Close() Implements IDbConnection.Close
            mConnection.Close()
        End Sub

        Public Function CreateCommand() As IDbCommand Implements IDbConnection.CreateCommand
            Return New OleDbCommand(mConnection.CreateCommand())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If mConnection IsNot Nothing Then mConnection.Dispose()
        End Sub

        ' Not used by the add-in.
        Public ReadOnly Property ConnectionTimeout As Integer Implements IDbConnection.ConnectionTimeout
            Get
                Throw New NotSupportedException()
            End Get
        End Property
        Public ReadOnly Property Database As String Implements IDbConnection.Database
            Get
                Throw New NotSupportedException()
            End Get
        End Property
        Public Function BeginTransaction() As IDbTransaction Implements IDbConnection.BeginTransaction
            Throw New NotSupportedException()
        End Function
        Public Function BeginTransaction(ByVal il As IsolationLevel) As IDbTransaction Implements IDbConnection.BeginTransaction
            Throw New NotSupportedException()
        End Function
        Public Sub ChangeDatabase(ByVal databaseName As String) Implements IDbConnection.ChangeDatabase
            Throw New NotSupportedException()
        End Sub
    End Class
End Namespace
