' Stands in for System.Data.OleDb.OleDbDataReader (see OleDbConnection.vb): reads SQLite's rows,
' with integers as Int32, as Jet gives them.
Namespace Global.System.Data.OleDb
    Public Class OleDbDataReader
        Implements IDataReader

        Private mReader As Mono.Data.Sqlite.SqliteDataReader

        Friend Sub New(ByVal reader As Mono.Data.Sqlite.SqliteDataReader)
            mReader = reader
        End Sub

        ''' <summary>
        ''' SQLite gives whole numbers as Int64 (COUNT(*), autoincrement keys); Jet gives Int32.
        ''' </summary>
        Friend Shared Function AsJet(ByVal value As Object) As Object
            ' CInt throws OverflowException for a Long outside the Int32 range, so a key or count
            ' above 2147483647 fails here instead of being returned.
            If TypeOf value Is Long Then Return CInt(value)
            Return value
        End Function

        ''' <summary>
        ''' ColumnName, AllowDBNull and ColumnSize as Jet gives them: n for varchar (n), more than
        ''' 255 for memo.
        ''' </summary>
        Public Function GetSchemaTable() As DataTable Implements IDataReader.GetSchemaTable
            Return mReader.GetSchemaTable()
        End Function

        Public Function Read() As Boolean Implements IDataReader.Read
            Return mReader.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As Object Implements IDataRecord.Item
            Get
                Return AsJet(mReader(name))
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal i As Integer) As Object Implements IDataRecord.Item
            Get
                Return AsJet(mReader(i))
            End Get
        End Property

        Public Sub Close() Implements IDataReader.Close
            mReader.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mReader.Dispose()
        End Sub

        ' Not used by the add-in.
        Public ReadOnly Property Depth As Integer Implements IDataReader.Depth
            Get
                ' Depth and every member after it throw NotSupportedException in this stub,
                ' whereas the real OleDbDataReader answers them. Of the reader's members, only
                ' Read, the Item properties, GetSchemaTable, Close and Dispose work.
                Throw New NotSupportedException()
            End Get
        End Property
        Public ReadOnly Property IsClosed As Boolean Implements IDataReader.IsClosed
            Get
                Throw New NotSupportedException()
            End Get
        End Property
        Public ReadOnly Property RecordsAffected As Integer Implements IDataReader.RecordsAffected
            Get
                Throw New NotSupportedException()
            End Get
        End Property
        ''' <summary>
        ''' The real class returns the row's column count, but here any code that loops over the
        ''' columns by FieldCount or GetValue stops with NotSupportedException.
        ''' </summary>
        Public ReadOnly Property FieldCount As Integer Implements IDataRecord.FieldCount
            Get
                Throw New NotSupportedException()
            End Get
        End Property
        Public Function NextResult() As Boolean Implements IDataReader.NextResult
            Throw New NotSupportedException()
        End Function
        Public Function GetBoolean(ByVal i As Integer) As Boolean Implements IDataRecord.GetBoolean
            Throw New NotSupportedException()
        End Function
        Public Function GetByte(ByVal i As Integer) As Byte Implements IDataRecord.GetByte
            Throw New NotSupportedException()
        End Function
        Public Function GetBytes(ByVal i As Integer, ByVal fieldOffset As Long, ByVal buffer() As Byte, ByVal bufferoffset As Integer, ByVal length As Integer) As Long Implements IDataRecord.GetBytes
            Throw New NotSupportedException()
        End Function
        Public Function GetChar(ByVal i As Integer) As Char Implements IDataRecord.GetChar
            Throw New NotSupportedException()
        End Function
        Public Function GetChars(ByVal i As Integer, ByVal fieldoffset As Long, ByVal buffer() As Char, ByVal bufferoffset As Integer, ByVal length As Integer) As Long Implements IDataRecord.GetChars
            Throw New NotSupportedException()
        End Function
        Public Function GetData(ByVal i As Integer) As IDataReader Implements IDataRecord.GetData
            Throw New NotSupportedException()
        End Function
        Public Function GetDataTypeName(ByVal i As Integer) As String Implements IDataRecord.GetDataTypeName
            Throw New NotSupportedException()
        End Function
        Public Function GetDateTime(ByVal i As Integer) As Date Implements IDataRecord.GetDateTime
            Throw New NotSupportedException()
        End Function
        Public Function GetDecimal(ByVal i As Integer) As Decimal Implements IDataRecord.GetDecimal
            Throw New NotSupportedException()
        End Function
        Public Function GetDouble(ByVal i As Integer) As Double Implements IDataRecord.GetDouble
            Throw New NotSupportedException()
        End Function
        Public Function GetFieldType(ByVal i As Integer) As Type Implements IDataRecord.GetFieldType
            Throw New NotSupportedException()
        End Function
        Public Function GetFloat(ByVal i As Integer) As Single Implements IDataRecord.GetFloat
            Throw New NotSupportedException()
        End Function
        Public Function GetGuid(ByVal i As Integer) As Guid Implements IDataRecord.GetGuid
            Throw New NotSupportedException()
        End Function
        Public Function GetInt16(ByVal i As Integer) As Short Implements IDataRecord.GetInt16
            Throw New NotSupportedException()
        End Function
        Public Function GetInt32(ByVal i As Integer) As Integer Implements IDataRecord.GetInt32
            Throw New NotSupportedException()
        End Function
        Public Function GetInt64(ByVal i As Integer) As Long Implements IDataRecord.GetInt64
            Throw New NotSupportedException()
        End Function
        Public Function GetName(ByVal i As Integer) As String Implements IDataRecord.GetName
            Throw New NotSupportedException()
        End Function
        Public Function GetOrdinal(ByVal name As String) As Integer Implements IDataRecord.GetOrdinal
            Throw New NotSupportedException()
        End Function
        Public Function GetString(ByVal i As Integer) As String Implements IDataRecord.GetString
            Throw New NotSupportedException()
        End Function
        Public Function GetValue(ByVal i As Integer) As Object Implements IDataRecord.GetValue
            Throw New NotSupportedException()
        End Function
        Public Function GetValues(ByVal values() As Object) As Integer Implements IDataRecord.GetValues
            Throw New NotSupportedException()
        End Function
        Public Function IsDBNull(ByVal i As Integer) As Boolean Implements IDataRecord.IsDBNull
            Throw New NotSupportedException()
        End Function
    End Class
End Namespace
