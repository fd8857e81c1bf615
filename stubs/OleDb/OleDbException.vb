' Stands in for System.Data.OleDb.OleDbException (see OleDbConnection.vb): the error Jet gives,
' here carrying SQLite's.
Namespace Global.System.Data.OleDb
    Public Class OleDbException
        Inherits Common.DbException

        Friend Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class
End Namespace
