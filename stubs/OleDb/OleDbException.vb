' Stands in for System.Data.OleDb.OleDbException (see OleDbConnection.vb): the error Jet gives,
' here carrying SQLite's, with Jet's code for a table that does not exist (DB_E_NOTABLE).
Namespace Global.System.Data.OleDb
    Public Class OleDbException
        Inherits Common.DbException

        Friend Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
            If message.Contains("no such table") Then HResult = &H80040E37
        End Sub
    End Class
End Namespace
