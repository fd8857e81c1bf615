' Checks a group database against a table and column layout stored in an embedded XML resource,
' and in repair mode adds or alters whatever does not match. The shared Validate and Repair entry
' points each build a fresh internal validator, and the two differ only in the fix flag. Validate
' walks each Tables/Table node, and ValidateTable loads that table's schema into mSchema. The
' per-type field checks then query that same mSchema, so a table's schema must be loaded before
' its fields are checked. Problems are gathered in mBroken and reported in one exception, after
' which tildes in OutputData formulas are rewritten to double quotes.
Imports System.Xml
Imports System.Data
Imports System.Data.SqlClient

Friend Class GroupValidator


    ''' <summary>
    ''' Holds the state of a single run (fix flag, current schema, broken list), so each validation
    ''' uses a new instance.
    ''' </summary>
    Private Class GroupValidatorInternal
        ''' <summary>
        ''' LIKE never matches NULL, so every formula read by this query is a non-null string
        ''' containing at least one tilde.
        ''' </summary>
        Private Const SQL_CHECK_OD_TILDES_SQL As String = _
        "SELECT Formula FROM OutputData WHERE Formula LIKE '%~%'"
        ''' <summary>
        ''' {0} is the original formula and {1} the rewritten one; both are pasted in as SQL
        ''' literals, so callers must double their apostrophes first.
        ''' </summary>
        Private Const SQL_FIX_OD_TILDES As String = _
        "UPDATE OutputData SET Formula='{1}' WHERE Formula='{0}'"
        ' The provider's error for a table that does not exist.
        Private Const DB_E_NOTABLE As Integer = &H80040E37

        Private mConnection As IDbConnection
        ''' <summary>
        ''' True repairs the database in place; False only records each missing or mismatched table
        ''' or column in mBroken.
        ''' </summary>
        Private mFixData As Boolean
        ''' <summary>
        ''' Schema table of the table currently being checked; it is replaced by each ValidateTable
        ''' call and is Nothing when that table was not found.
        ''' </summary>
        Private mSchema As New DataTable
        Private mFixed As New List(Of String)
        ''' <summary>
        ''' Entries are either a table name or "Table.Field"; only validate mode adds to this list.
        ''' </summary>
        Private mBroken As New List(Of String)

        Friend Sub New(ByVal connection As IDbConnection, ByVal FixData As Boolean)
            mConnection = connection
            mFixData = FixData
        End Sub

        Public Sub Validate(ByVal checkVersion As Boolean)

            Dim schemaDoc As New XmlDocument
            Using reader As New XmlTextReader(ResourceUtility.ManifestResourceToStream("MelbeVik.GroupSchema.xml"))
                ' Without a resolver, the schema document cannot pull in external entities or DTDs
                ' while loading.
                reader.XmlResolver = Nothing
                schemaDoc.Load(reader)
            End Using

            checkVersion = False
            If checkVersion = True Then
                'Check Version
                Dim cmd As IDbCommand = mConnection.CreateCommand()
                cmd.CommandText = "SELECT * FROM [AssemblyType]"
                Using dr As IDataReader = cmd.ExecuteReader(CommandBehavior.KeyInfo Or CommandBehavior.SchemaOnly)
                    mSchema = dr.GetSchemaTable
                End Using
                If mSchema Is Nothing Then
                    Throw New DatabaseVersionException(mConnection.ConnectionString)
                End If
            End If

            For Each node As XmlNode In schemaDoc.DocumentElement.SelectNodes("Tables/Table")
                ValidateTable(node)
            Next

            ' Because mBroken is only filled when mFixData is False, Repair never throws here and
            ' always goes on to the tilde fix.
            If Not 0 = mBroken.Count Then
                Throw New DatabaseValidationException(mConnection.ConnectionString, mBroken.ToArray)
            End If

            ' This runs in both modes, so even a plain Validate rewrites OutputData formulas that
            ' contain tildes.
            FixOutputDataTildes()
        End Sub

        ''' <summary>
        ''' Reads each tilde-bearing formula and maps it to an UPDATE that turns every tilde into a
        ''' double quote; for example ~Width~ becomes "Width". The reader is fully drained and
        ''' closed before any UPDATE runs on the same connection. Keying the dictionary by the
        ''' original formula sends one UPDATE per distinct formula, however many rows share it.
        ''' </summary>
        Private Sub FixOutputDataTildes()
            Dim fixes As New Dictionary(Of String, String)

            Using cmd As IDbCommand = GetCommandHelper(SQL_CHECK_OD_TILDES_SQL)
                Using dr As IDataReader = cmd.ExecuteReader
                    While dr.Read()
                        Dim before As String
                        before = TryCast(dr(0), String)
                        ' Both literals double their apostrophes: a formula x~it's~ yields SET
                        ' Formula='x"it''s"' WHERE Formula='x~it''s~'.
                        fixes(before) = String.Format(SQL_FIX_OD_TILDES, before.Replace("'", "''"), before.Replace("~", """").Replace("'", "''"))
                    End While
                End Using
            End Using

            For Each sql As String In fixes.Values
                Using cmd As IDbCommand = GetCommandHelper(sql)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Sub

        ''' <summary>
        ''' Loads the named table's column metadata into mSchema, then checks each Field node
        ''' against it. In repair mode it also inserts any DefaultEntry rows that are not yet
        ''' present. A missing table is either created whole or recorded as broken.
        ''' </summary>
        Private Sub ValidateTable(ByVal tableNode As XmlNode)

            Dim TableName As String
            With tableNode
                TableName = .Attributes("Name").Value
                Dim cmd As IDbCommand = mConnection.CreateCommand()
                ' A schema-only read with KeyInfo returns column names, sizes and nullability
                ' without fetching any rows.
                cmd.CommandText = "SELECT * FROM [" & TableName & "]"
                Try
                    Using dr As IDataReader = cmd.ExecuteReader(CommandBehavior.KeyInfo Or CommandBehavior.SchemaOnly)
                        mSchema = dr.GetSchemaTable
                    End Using
                Catch ex As System.Data.SqlClient.SqlException When ex.Errors.Count = 1 AndAlso ex.Errors(0).Number = 208
                    mSchema = Nothing
                Catch ex As System.Data.OleDb.OleDbException When ex.ErrorCode = DB_E_NOTABLE
                    mSchema = Nothing
                End Try
                ' A table built by CreateTable already gets all its columns, so the field checks
                ' and the default entries are both skipped for it.
                If mSchema Is Nothing Then
                    If mFixData Then
                        CreateTable(TableName, tableNode)
                    Else
                        mBroken.Add(TableName)
                    End If
                    Exit Sub
                End If

                For Each node As XmlNode In .SelectNodes("Field")
                    ValidateFieldNode(TableName, node)
                Next

                '
                '   Default Entries
                '
                If mFixData Then
                    ' Default rows are only inserted in repair mode; each DefaultEntry becomes one
                    ' INSERT unless its unique value already exists.
                    For Each DENode As XmlNode In .SelectNodes("DefaultEntries/DefaultEntry")
                        Dim ThisFieldList As String = ""
                        Dim ThisValueList As String = ""
                        Dim SQL As String = ""

                        ' UniqueField names the field whose value shows whether this entry is
                        ' already in the table.
                        Dim FieldName As String = DENode.Attributes("UniqueField").Value

                        For Each DENVP As XmlNode In DENode.SelectNodes("Field")
                            With DENVP
                                If .Attributes("Name").Value = FieldName Then
                                    ' Values are pasted in raw, so each XML Value attribute must
                                    ' already be a SQL literal, such as quoted text or a bare
                                    ' number.
                                    Dim SQLNeeded As String = "SELECT COUNT(*) FROM [" & TableName & "] WHERE [" & FieldName & "]=" & DENVP.Attributes("Value").Value
                                    Using countCmd As IDbCommand = GetCommandHelper(SQLNeeded)
                                        ' Only a count of exactly 1 skips the entry, and any
                                        ' fields already appended are dropped with it.
                                        ' ExecuteScalar must return an Int32, or DirectCast
                                        ' throws.
                                        If 1 = DirectCast(countCmd.ExecuteScalar, Integer) Then
                                            GoTo NextEntry
                                        End If
                                    End Using
                                End If
                                ThisFieldList += ", [" & .Attributes("Name").Value & "]"
                                ThisValueList += ", " & .Attributes("Value").Value
                            End With
                        Next
                        ' Strips the leading ", ", so an entry needs at least one Field or
                        ' Substring(2) throws. For example, fields ID=1 and Label='X' give INSERT
                        ' INTO [T] ([ID], [Label]) VALUES (1, 'X').
                        ThisFieldList = ThisFieldList.Substring(2)
                        ThisValueList = ThisValueList.Substring(2)
                        SQL = "INSERT INTO [" & TableName & "] (" & ThisFieldList & ") VALUES (" & ThisValueList & ")"
                        Using insertCmd As IDbCommand = GetCommandHelper(SQL)
                            insertCmd.ExecuteNonQuery()
                        End Using
NextEntry:
                    Next
                End If
            End With
        End Sub

        ''' <summary>
        ''' Dispatches on the lower-cased Type attribute, and unknown types are ignored. A missing
        ''' or unparsable Nillable attribute counts as nullable, and a Size that is not an integer
        ''' lets a FormatException escape.
        ''' </summary>
        Private Sub ValidateFieldNode(ByVal tableName As String, ByVal fieldNode As XmlNode)
            Dim FieldName As String = fieldNode.Attributes("Name").Value
            Select Case fieldNode.Attributes("Type").Value.ToLower
                Case "text"
                    Dim size As Integer = Integer.Parse(fieldNode.Attributes("Size").Value)
                    Dim allowNull As Boolean
                    If fieldNode.Attributes.GetNamedItem("Nillable") Is Nothing Then
                        allowNull = True
                    Else
                        Try
                            allowNull = Boolean.Parse(fieldNode.Attributes("Nillable").Value)
                        Catch
                            allowNull = True
                        End Try
                    End If
                    ValidateTextField(tableName, FieldName, size, allowNull)
                Case "long"
                    ValidateNumberField(tableName, FieldName)
                Case "filename"
                    Dim allowNull As Boolean
                    If fieldNode.Attributes.GetNamedItem("Nillable") Is Nothing Then
                        allowNull = True
                    Else
                        Try
                            allowNull = Boolean.Parse(fieldNode.Attributes("Nillable").Value)
                        Catch
                            allowNull = True
                        End Try
                    End If
                    ValidateFileField(tableName, FieldName, allowNull)
                Case "bool"
                    ValidateBoolField(tableName, FieldName)
                Case "autonumber"
                    ValidateAutoField(tableName, FieldName)
                Case "date"
                    ValidateDateField(tableName, FieldName)
            End Select
        End Sub

        ''' <summary>
        ''' Builds one CREATE TABLE statement from the table's Field nodes using the Definition*
        ''' helpers. Only the text, long, filename, bool and autonumber types add a column, and each
        ''' column is followed by ", ".
        ''' </summary>
        Private Sub CreateTable(ByVal TableName As String, ByVal TableNode As XmlNode)
            Dim FieldList As XmlNodeList = TableNode.SelectNodes("Field")
            Dim FieldString As String = ""
            Dim FieldName As String
            For Each FieldNode As XmlNode In FieldList
                FieldName = FieldNode.Attributes("Name").Value
                Select Case FieldNode.Attributes("Type").Value.ToLower
                    Case "text"
                        Dim size As Integer = Integer.Parse(FieldNode.Attributes("Size").Value)
                        Dim allowNull As Boolean
                        If FieldNode.Attributes.GetNamedItem("Nillable") Is Nothing Then
                            allowNull = True
                        Else
                            Try
                                allowNull = Boolean.Parse(FieldNode.Attributes("Nillable").Value)
                            Catch
                                allowNull = True
                            End Try
                        End If
                        FieldString += DefinitionTextField(FieldName, size, allowNull) & ", "
                    Case "long"
                        FieldString += DefinitionNumberField(FieldName) & ", "
                    Case "filename"
                        Dim allowNull As Boolean
                        If FieldNode.Attributes.GetNamedItem("Nillable") Is Nothing Then
                            allowNull = True
                        Else
                            Try
                                allowNull = Boolean.Parse(FieldNode.Attributes("Nillable").Value)
                            Catch
                                allowNull = True
                            End Try
                        End If
                        FieldString += DefinitionFileField(FieldName, allowNull) & ", "
                    Case "bool"
                        FieldString += DefinitionBoolField(FieldName) & ", "
                    Case "autonumber"
                        FieldString += DefinitionAutoField(FieldName) & ", "
                End Select
            Next
            ' Removes the trailing ", "; if no Field produced a column, the string is empty and
            ' Substring throws.
            FieldString = FieldString.Substring(0, FieldString.Length - 2)

            Dim SQL As String = "CREATE TABLE [" & TableName & "] (" & FieldString & ")"
            Dim cmd As IDbCommand = GetCommandHelper(SQL)
            cmd.ExecuteNonQuery()
            cmd.Dispose()

        End Sub

        ''' <summary>
        ''' A missing column is added. An existing one is altered when its nullability differs or it
        ''' is narrower than maxLength, while a wider column passes: a size of 100 satisfies
        ''' maxLength 50 but not 200.
        ''' </summary>
        Private Sub ValidateTextField(ByVal tableName As String, ByVal fieldName As String, ByVal maxLength As Integer, ByVal allowNull As Boolean)
            Dim SQL As String
            ' The field name sits inside a quoted DataTable filter literal, so its apostrophes are
            ' doubled.
            Dim fieldRows() As DataRow = mSchema.Select(String.Format("`ColumnName`='{0}'", fieldName.Replace("'", "''")))
            If fieldRows.Length = 0 Then
                If mFixData Then
                    SQL = DefinitionAdd(tableName, DefinitionTextField(fieldName, maxLength, allowNull))
                    Using cmd As IDbCommand = GetCommandHelper(SQL)
                        cmd.ExecuteNonQuery()
                    End Using
                Else
                    mBroken.Add(tableName + "." + fieldName)
                    Exit Sub
                End If
            ElseIf DirectCast(fieldRows(0)("AllowDBNull"), Boolean) <> allowNull OrElse _
             DirectCast(fieldRows(0)("ColumnSize"), Int32) < maxLength Then
                If mFixData Then
                    SQL = DefinitionAlter(tableName, DefinitionTextField(fieldName, maxLength, allowNull))
                    Using cmd As IDbCommand = GetCommandHelper(SQL)
                        cmd.ExecuteNonQuery()
                    End Using
                Else
                    mBroken.Add(tableName + "." + fieldName)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Works like the text check, except that the column size must be exactly 255, the width
        ''' DefinitionFileField creates.
        ''' </summary>
        Private Sub ValidateFileField(ByVal tableName As String, ByVal fieldName As String, ByVal allowNull As Boolean)
            Dim fieldRows() As DataRow = mSchema.Select(String.Format("`ColumnName`='{0}'", fieldName.Replace("'", "''")))
            If fieldRows.Length = 0 Then
                If mFixData Then
                    Dim SQL As String = DefinitionAdd(tableName, DefinitionFileField(fieldName, allowNull))
                    Dim cmd As IDbCommand = GetCommandHelper(SQL)
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                Else
                    mBroken.Add(tableName + "." + fieldName)
                    Exit Sub
                End If
            ElseIf DirectCast(fieldRows(0)("AllowDBNull"), Boolean) <> allowNull OrElse _
             DirectCast(fieldRows(0)("ColumnSize"), Int32) <> 255 Then
                If mFixData Then
                    Dim SQL As String = DefinitionAlter(tableName, DefinitionFileField(fieldName, allowNull))
                    Dim cmd As IDbCommand = GetCommandHelper(SQL)
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                Else
                    mBroken.Add(tableName + "." + fieldName)
                    Exit Sub
                End If
            End If
        End Sub

        ''' <summary>
        ''' The number, autonumber, bool and date checks only test that the column exists; its type
        ''' and nullability are never compared.
        ''' </summary>
        Private Sub ValidateNumberField(ByVal tableName As String, ByVal fieldName As String)
            Dim fieldRows() As DataRow = mSchema.Select(String.Format("`ColumnName`='{0}'", fieldName.Replace("'", "''")))
            If fieldRows.Length = 0 Then
                If mFixData Then
                    Dim SQL As String = DefinitionAdd(tableName, DefinitionNumberField(fieldName))
                    Dim cmd As IDbCommand = GetCommandHelper(SQL)
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                Else
                    mBroken.Add(tableName + "." + fieldName)
                End If
            End If
        End Sub

        Private Sub ValidateAutoField(ByVal tableName As String, ByVal fieldName As String)
            Dim fieldRows() As DataRow = mSchema.Select(String.Format("`ColumnName`='{0}'", fieldName.Replace("'", "''")))
            If fieldRows.Length = 0 Then
                If mFixData Then
                    Dim SQL As String = DefinitionAdd(tableName, DefinitionAutoField(fieldName))
                    Dim cmd As IDbCommand = GetCommandHelper(SQL)
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                Else
                    mBroken.Add(tableName + "." + fieldName)
                End If
            End If
        End Sub

        Private Sub ValidateBoolField(ByVal tableName As String, ByVal fieldName As String)
            Dim fieldRows() As DataRow = mSchema.Select(String.Format("`ColumnName`='{0}'", fieldName.Replace("'", "''")))
            If fieldRows.Length = 0 Then
                If mFixData Then
                    Dim SQL As String = DefinitionAdd(tableName, DefinitionBoolField(fieldName))
                    Dim cmd As IDbCommand = GetCommandHelper(SQL)
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                Else
                    mBroken.Add(tableName + "." + fieldName)
                End If
            End If
        End Sub

        Private Sub ValidateDateField(ByVal tableName As String, ByVal fieldName As String)
            Dim fieldRows() As DataRow = mSchema.Select(String.Format("`ColumnName`='{0}'", fieldName.Replace("'", "''")))
            If fieldRows.Length = 0 Then
                If mFixData Then
                    Dim SQL As String = DefinitionAdd(tableName, DefinitionDateField(fieldName))
                    Dim cmd As IDbCommand = GetCommandHelper(SQL)
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                Else
                    mBroken.Add(tableName + "." + fieldName)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Wraps a column definition from a Definition*Field helper in ALTER TABLE ... ADD;
        ''' DefinitionAlter below does the same with ALTER COLUMN.
        ''' </summary>
        Public Function DefinitionAdd(ByVal TableName As String, ByVal ColumnDefinition As String) As String
            Return "ALTER TABLE [" & TableName & "] ADD " & ColumnDefinition
        End Function

        Public Function DefinitionAlter(ByVal TableName As String, ByVal ColumnDefinition As String) As String
            Return "ALTER TABLE [" & TableName & "] ALTER COLUMN " & ColumnDefinition
        End Function

        ''' <summary>
        ''' Lengths below 256 become varchar(n) and longer ones memo, with the same nullability; 255
        ''' gives varchar (255), while 256 gives memo.
        ''' </summary>
        Public Function DefinitionTextField(ByVal Name As String, ByVal Length As Integer, ByVal Nillable As Boolean) As String
            If Length < 256 Then
                If Nillable Then
                    Return "[" & Name & "] varchar (" & Length & ") NULL"
                Else
                    Return "[" & Name & "] varchar (" & Length & ") NOT NULL"
                End If
            Else
                If Nillable Then
                    Return "[" & Name & "] memo NULL"
                Else
                    Return "[" & Name & "] memo NOT NULL"
                End If
            End If
        End Function

        ''' <summary>
        ''' The width is fixed at 255 to match the exact-size test in ValidateFileField.
        ''' </summary>
        Public Function DefinitionFileField(ByVal Name As String, ByVal Nillable As Boolean) As String
            If Nillable = True Then
                Return "[" & Name & "] varchar (255) NULL"
            End If
            Return "[" & Name & "] varchar (255) NOT NULL"
        End Function

        Public Function DefinitionNumberField(ByVal Name As String) As String
            Return "[" & Name & "] int"
        End Function

        Public Function DefinitionAutoField(ByVal Name As String) As String
            Return "[" & Name & "] autoincrement"
        End Function

        Public Function DefinitionBoolField(ByVal Name As String) As String
            Return "[" & Name & "] bit"
        End Function

        Public Function DefinitionDateField(ByVal Name As String) As String
            Return "[" & Name & "] DateTime"
        End Function

        ''' <summary>
        ''' Only creates the command and sets its text; the caller owns it and must dispose it.
        ''' </summary>
        Private Function GetCommandHelper(ByVal commandText As String) As IDbCommand
            Dim cmd As IDbCommand = mConnection.CreateCommand()
            cmd.CommandText = commandText
            Return cmd
        End Function

    End Class

    Public Sub New()

    End Sub

    Public Shared Sub Validate(ByVal connection As IDbConnection, ByVal checkVersion As Boolean)
        ' Check only: it throws DatabaseValidationException listing every missing or mismatched
        ' table and column, and changes no schema.
        Dim validator As New GroupValidatorInternal(connection, False)
        validator.Validate(checkVersion)
    End Sub

    Public Shared Sub Repair(ByVal connection As IDbConnection, ByVal checkVersion As Boolean)
        ' Repairs the schema in place, so provider errors from the CREATE, ALTER or INSERT
        ' statements reach the caller directly.
        Dim validator As New GroupValidatorInternal(connection, True)
        validator.Validate(checkVersion)
    End Sub
End Class
