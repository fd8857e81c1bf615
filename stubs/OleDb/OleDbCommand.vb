' Stands in for System.Data.OleDb.OleDbCommand (see OleDbConnection.vb): runs the add-in's Jet SQL
' on SQLite, and gives integers back as Int32, as Jet does.
Namespace Global.System.Data.OleDb
    Public Class OleDbCommand
        Implements IDbCommand

        Private mCommand As Mono.Data.Sqlite.SqliteCommand

        Friend Sub New(ByVal command As Mono.Data.Sqlite.SqliteCommand)
            mCommand = command
        End Sub

        Public Property CommandText As String Implements IDbCommand.CommandText

        Public Function ExecuteNonQuery() As Integer Implements IDbCommand.ExecuteNonQuery
            Try
                mCommand.CommandText = ToSqlite(CommandText)
                Return mCommand.ExecuteNonQuery()
            Catch ex As Mono.Data.Sqlite.SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Public Function ExecuteScalar() As Object Implements IDbCommand.ExecuteScalar
            Try
                mCommand.CommandText = ToSqlite(CommandText)
                Return OleDbDataReader.AsJet(mCommand.ExecuteScalar())
            Catch ex As Mono.Data.Sqlite.SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Public Function ExecuteReader() As IDataReader Implements IDbCommand.ExecuteReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Function ExecuteReader(ByVal behavior As CommandBehavior) As IDataReader Implements IDbCommand.ExecuteReader
            Try
                mCommand.CommandText = ToSqlite(CommandText)
                Return New OleDbDataReader(mCommand.ExecuteReader(behavior))
            Catch ex As Mono.Data.Sqlite.SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        ''' <summary>
        ''' The Jet-only SQL the add-in writes: SELECT @@IDENTITY, and the column types of
        ''' GroupValidator's CREATE and ALTER TABLE. Memo becomes text (SQLite would give memo
        ''' numeric affinity, turning '007' into 7), and text columns compare without regard to
        ''' case, as in Jet.
        ''' </summary>
        Private Shared Function ToSqlite(ByVal sql As String) As String
            If sql = "SELECT @@IDENTITY" Then Return "SELECT last_insert_rowid()"
            If Not (sql.StartsWith("CREATE TABLE") OrElse sql.StartsWith("ALTER TABLE")) Then Return sql
            sql = sql.Replace("] autoincrement", "] integer PRIMARY KEY AUTOINCREMENT")
            sql = sql.Replace("] memo ", "] text COLLATE NOCASE ")
            sql = System.Text.RegularExpressions.Regex.Replace(sql, "varchar \(\d+\)", "$0 COLLATE NOCASE")
            ' SQLite adds a NOT NULL column only with a default.
            If sql.Contains("] ADD [") AndAlso sql.EndsWith(" NOT NULL") Then sql &= " DEFAULT ''"
            Return sql
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mCommand.Dispose()
        End Sub

        ' Not used by the add-in.
        Public Property Connection As IDbConnection Implements IDbCommand.Connection
        Public Property Transaction As IDbTransaction Implements IDbCommand.Transaction
        Public Property CommandTimeout As Integer Implements IDbCommand.CommandTimeout
        Public Property CommandType As CommandType Implements IDbCommand.CommandType
        Public Property UpdatedRowSource As UpdateRowSource Implements IDbCommand.UpdatedRowSource
        Public ReadOnly Property Parameters As IDataParameterCollection Implements IDbCommand.Parameters
            Get
                Throw New NotSupportedException()
            End Get
        End Property
        Public Sub Prepare() Implements IDbCommand.Prepare
            Throw New NotSupportedException()
        End Sub
        Public Sub Cancel() Implements IDbCommand.Cancel
            Throw New NotSupportedException()
        End Sub
        Public Function CreateParameter() As IDbDataParameter Implements IDbCommand.CreateParameter
            Throw New NotSupportedException()
        End Function
    End Class
End Namespace
