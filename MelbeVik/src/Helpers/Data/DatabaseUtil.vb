' Builds literal SQL text for INSERT, UPDATE and WHERE statements from typed values, and turns
' database field values back into CLR values. DatabaseUtil's Shared helpers format single values
' (quotes doubled, Booleans as 1/0, dates as OLE Automation numbers) and map DBNull to fixed
' defaults. InsertQuery, UpdateQuery and WhereClause each collect fragments in a StringBuilder,
' with a separator at the start of every fragment that is stripped when the statement is rendered.
' UpdateQuery owns a WhereClause and appends its rendered text after the SET list. Each class
' quotes identifiers with its own configurable brackets, which are read when a value is added, so
' bracket settings must be made before values are added.
Imports System.Globalization

Namespace Helpers.Data
    ''' <summary>
    ''' Contains methods to provide basic database (SQL) data manipulation and string manipulation.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class DatabaseUtil
        ''' <summary>
        ''' Private constructor; every member is Shared, so the class is never instantiated.
        ''' </summary>
        Private Sub New()

        End Sub

        ''' <summary>
        ''' Converts the given integer to a string representation.
        ''' </summary>
        ''' <param name="int">The integer to convert.</param>
        ''' <returns>A string representing the given integer, suitable for use in SQL.</returns>
        ''' <remarks></remarks>
        Public Shared Function SqlInt(ByVal [int] As Integer) As String
            ' Invariant culture keeps the negative sign the same whatever the thread culture is.
            Return [int].ToString(System.Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Safely encodes a string for inserting into the database.
        ''' </summary>
        ''' <param name="String">The string to safely encode.</param>
        ''' <returns>The safely encoded string.</returns>
        ''' <remarks>
        ''' Replaces Nothing with a blank string (SQL databases usually disallow NULL
        ''' strings) and encodes single-quotes to double-quotes so as not to interfere
        ''' with SQL statement encapsulation.
        ''' </remarks>
        Public Shared Function SqlSafe(ByVal [String] As String) As String
            ' In VB a string compared with Nothing is equal for both Nothing and "", so both
            ' become "" and Replace never runs on a null reference. The result is not wrapped in
            ' quotes; the caller adds them, e.g. "it's" comes back as "it''s".
            If [String] = Nothing Then [String] = ""  ' Encode nothing to blank strings.
            ' Double up single quotes for encapsulation.
            Return [String].Replace("'", "''")
        End Function

        ''' <summary>
        ''' Converts the given Boolean to SQL.
        ''' </summary>
        ''' <param name="Boolean">The Boolean.</param>
        ''' <returns>A string representation of the Boolean.</returns>
        ''' <remarks>
        ''' The resulting '1' or '0' can be used directly in SQL queries.
        ''' </remarks>
        Public Shared Function SqlBool(ByVal [Boolean] As Boolean) As String
            ' Digits are returned without quotes, so they can be placed directly in a bit or
            ' integer comparison.
            If [Boolean] Then
                Return "1"
            Else
                Return "0"
            End If
        End Function

        ''' <summary>
        ''' Converts the given date to a SQL-friendly format.
        ''' </summary>
        ''' <param name="Date">The date to convert.</param>
        ''' <returns>The date as a SQL-friendly string.</returns>
        ''' <remarks></remarks>
        Public Shared Function SqlDate(ByVal [Date] As DateTime) As String
            ' ToOADate gives the day count as a Double with the time of day in the fraction, so
            ' six in the evening adds .75. The invariant number format forces "." as the decimal
            ' separator in every culture.
            Return [Date].ToOADate().ToString(System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
        End Function

        ''' <summary>
        ''' Safely decodes a database string into a VB.NET (CLR) string.
        ''' </summary>
        ''' <param name="DbString">The database string to decode.</param>
        ''' <returns>The decoded string.</returns>
        ''' <remarks>
        ''' Converts DbNull to an empty string
        ''' </remarks>
        Public Shared Function DStr(ByVal DbString As Object) As String
            ' Only DBNull maps to empty. A Nothing argument is not DBNull and comes back as
            ' Nothing. Non-string values go through VB's CType conversion, so an Integer 5 becomes
            ' "5".
            If IsDBNull(DbString) Then
                Return String.Empty
            Else
                Return CType(DbString, String)
            End If
        End Function

        ''' <summary>
        ''' Safely decodes a database string into a VB.NET (CLR) Integer.
        ''' </summary>
        ''' <param name="DbString">The database integer to decode.</param>
        ''' <returns>The decoded integer.</returns>
        ''' <remarks>
        ''' Converts DbNull to -1
        ''' </remarks>
        Public Shared Function DInt(ByVal DbString As Object) As Integer
            ' -1 stands for DBNull, so a stored -1 can't be told apart from a null field.
            If IsDBNull(DbString) Then
                Return -1
            Else
                ' Relies on VB's implicit conversion from Object, so numeric strings and other
                ' numeric types are converted to Integer rather than rejected. A value that can't
                ' be converted throws InvalidCastException.
                Return DbString
            End If
        End Function

        ''' <summary>
        ''' Safely decodes a database value into a VB.NET (CLR) Boolean.
        ''' </summary>
        ''' <param name="DbString">The database Boolean to decode.</param>
        ''' <returns>The decoded Boolean.</returns>
        ''' <remarks>
        ''' Converts DbNull to False
        ''' </remarks>
        Public Shared Function DBool(ByVal DbString As Object) As Boolean
            ' A null field reads the same as a stored false.
            If IsDBNull(DbString) Then
                Return False
            Else
                ' CType turns numbers into Booleans (non-zero is True) and accepts the strings
                ' "True" and "False". Other values throw.
                Return CType(DbString, Boolean)
            End If
        End Function

        ''' <summary>
        ''' Safely decodes a database float into a VB.NET (CLR) Double.
        ''' </summary>
        ''' <param name="DbString">The database float to decode.</param>
        ''' <returns>The decoded float.</returns>
        ''' <remarks>
        ''' Converts DbNull to -1
        ''' </remarks>
        Public Shared Function DDbl(ByVal DbString As Object) As Double
            ' As in DInt, -1 doubles as the null marker, and any other value is converted
            ' implicitly from Object.
            If IsDBNull(DbString) Then
                Return -1
            Else
                Return DbString
            End If
        End Function


    End Class


    ''' <summary>
    ''' Keeps column names and literal values in two parallel builders, each entry preceded by a
    ''' comma, so the nth column matches the nth value. ToString strips the leading comma of each
    ''' list.
    ''' </summary>
    Friend Class InsertQuery
        ''' <summary>
        ''' Values list, e.g. ",1,'a'".
        ''' </summary>
        Private iobjDeclaration As New System.Text.StringBuilder
        ''' <summary>
        ''' Column list, e.g. ",[A],[B]".
        ''' </summary>
        Private iobjDefinition As New Text.StringBuilder
        ''' <summary>
        ''' Text placed before this query's own columns by ToString, set through
        ''' ExistingInsertBeforeString. The next field plays the same role for the values list.
        ''' </summary>
        Dim MyExistingInsertBeforeString As String
        Dim MyExistingInsertAfterString As String
        ''' <summary>
        ''' Brackets are read at each AddValue call, so set OpenBracket and CloseBracket before
        ''' adding values. Later changes affect only entries added afterwards and the table name.
        ''' </summary>
        Private strOpenBracket As String = "["

        Public WriteOnly Property OpenBracket() As String
            Set(ByVal value As String)
                Me.strOpenBracket = value
            End Set
        End Property
        Private strCloseBracket As String = "]"

        Public WriteOnly Property CloseBracket() As String
            Set(ByVal value As String)
                Me.strCloseBracket = value
            End Set
        End Property


        Public Sub New()

        End Sub

        Public Sub AddValue(ByVal Name As String, ByVal Value As Double)
            ' Invariant culture keeps "." as the decimal separator, so 1.5 stays "1.5".
            AddValue(Name, Value.ToString(System.Globalization.CultureInfo.InvariantCulture), GetType(System.Double))
        End Sub

        Public Sub AddValue(ByVal Name As String, ByVal Value As String)
            AddValue(Name, Value, GetType(System.String))
        End Sub

        Public Sub AddValue(ByVal Name As String, ByVal Value As Integer)
            AddValue(Name, Value.ToString, GetType(System.Int32))
        End Sub

        Public Sub AddValue(ByVal Name As String, ByVal Value As Boolean)
            If Value Then
                ' Booleans go in unquoted as 1 or 0.
                AddValue(Name, "1", GetType(System.Boolean))
            Else
                AddValue(Name, "0", GetType(System.Boolean))
            End If
        End Sub

        Public Sub AddValue(ByVal Name As String, ByVal Value As DateTime)
            ' The same OLE Automation number that DatabaseUtil.SqlDate produces, left unquoted.
            AddValue(Name, Value.ToOADate.ToString(System.Globalization.CultureInfo.InvariantCulture), GetType(System.DateTime))
        End Sub

        Public Sub AddValue(ByVal Name As String, ByVal Value As Short)
            AddValue(Name, Value.ToString(), GetType(System.Int16))
        End Sub

        Public Sub AddValue(ByVal Name As String, ByVal Value As Long)
            AddValue(Name, Value.ToString(), GetType(System.Int64))
        End Sub

        ''' <summary>
        ''' Strings are quote-escaped and wrapped in single quotes. DateTime, the numeric types and
        ''' Boolean are appended as given, without quotes. Any other type throws
        ''' ArgumentOutOfRangeException before anything is appended, so the two lists stay aligned.
        ''' </summary>
        Public Sub AddValue(ByVal Name As String, ByVal Value As String, ByVal SqlType As Type)
            If SqlType Is GetType(String) Then
                'Double up any single-quotes to encapsulate them into the surrounding single-quotes of this value.
                If Value Is Nothing Then Value = ""
                ' Doubling keeps an embedded quote from ending the literal: "it's" becomes
                ' 'it''s'.
                Value = Value.Replace("'", "''")
                ' Enclose the strings in single quotes for the SQL statement.
                Me.iobjDefinition.AppendFormat("," + Me.strOpenBracket + "{0}" + Me.strCloseBracket, Name)
                Me.iobjDeclaration.AppendFormat(",'{0}'", Value)
            ElseIf SqlType Is GetType(DateTime) Then
                Me.iobjDefinition.AppendFormat("," + Me.strOpenBracket + "{0}" + Me.strCloseBracket, Name)
                ' The DateTime overload passes numeric text here; text passed directly with this
                ' type is inserted verbatim.
                Me.iobjDeclaration.AppendFormat(",{0}", Value)
            ElseIf (SqlType Is GetType(Double)) OrElse _
                    (SqlType Is GetType(Int16)) OrElse _
                    (SqlType Is GetType(Integer)) OrElse _
                    (SqlType Is GetType(Long)) OrElse _
                    (SqlType Is GetType(Boolean)) Then
                Me.iobjDefinition.AppendFormat("," + Me.strOpenBracket + "{0}" + Me.strCloseBracket, Name)
                Me.iobjDeclaration.AppendFormat(",{0}", Value)
            Else
                Throw New ArgumentOutOfRangeException("SqlType")
            End If
        End Sub

        ''' <summary>
        ''' Example: AddValue("A", 1) then AddValue("B", "it's") renders for table T as "INSERT INTO
        ''' [T] ([A],[B]) VALUES (1,'it''s') ", including a trailing space.
        ''' </summary>
        Public Overloads Function ToString(ByVal Table As String) As String
            Dim Result As New System.Text.StringBuilder
            ' SQL statement's main part.
            Result.AppendFormat("INSERT INTO " + Me.strOpenBracket + "{0}" + Me.strCloseBracket + " ", Table.Replace("'", "''"))

            ' Column names
            Dim BeforeString As String = MyExistingInsertBeforeString
            ' The prefix from ExistingInsertBeforeString gets ", " only when this query has its
            ' own columns to follow. An unset prefix is Nothing, which VB compares equal to "", so
            ' no separator is added and the concatenation treats it as empty.
            If BeforeString <> "" AndAlso iobjDefinition.Length > 0 Then
                BeforeString &= ", "
            End If
            ' Remove extra comma at the start of the statement.
            Result.AppendFormat("({0}) ", BeforeString & If(iobjDefinition.Length > 0, iobjDefinition.ToString(1, iobjDefinition.Length - 1), ""))
            ' Values
            Dim AfterString As String = MyExistingInsertAfterString
            ' Same rule for the values prefix, which must list its values in the same order as the
            ' column prefix.
            If AfterString <> "" AndAlso iobjDeclaration.Length > 0 Then
                AfterString &= ", "
            End If

            ' Remove extra comma at the start of the statement.
            Result.AppendFormat("VALUES ({0}) ", AfterString & If(iobjDeclaration.Length > 0, iobjDeclaration.ToString(1, iobjDeclaration.Length - 1), ""))

            Return Result.ToString()
        End Function

        ''' <summary>
        ''' Get returns this query's own column list without the leading comma and with a trailing
        ''' space, e.g. "[A],[B] ", or "" when empty. Set stores a separate prefix used by ToString,
        ''' so reading does not return what was set.
        ''' </summary>
        Public Property ExistingInsertBeforeString() As String
            Get
                Dim ExistingInsertString = New Text.StringBuilder
                If iobjDefinition.Length < 1 Then Return ""
                ExistingInsertString.AppendFormat("{0} ", iobjDefinition.ToString(1, iobjDefinition.Length - 1))
                Return ExistingInsertString.ToString
            End Get
            Set(ByVal Value As String)
                MyExistingInsertBeforeString = Value
            End Set
        End Property

        ''' <summary>
        ''' Values counterpart of ExistingInsertBeforeString: Get returns e.g. "1,'it''s' ", and Set
        ''' stores the values prefix.
        ''' </summary>
        Public Property ExistingInsertAfterString() As String
            Get
                Dim ExistingInsertString = New Text.StringBuilder
                If iobjDeclaration.Length < 1 Then Return ""
                ExistingInsertString.AppendFormat("{0} ", iobjDeclaration.ToString(1, iobjDeclaration.Length - 1))
                Return ExistingInsertString.ToString
            End Get
            Set(ByVal Value As String)
                MyExistingInsertAfterString = Value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Collects ", [Name]=value" assignments and renders them after SET, followed by the owned
    ''' WhereClause.
    ''' </summary>
    Friend Class UpdateQuery
        Private iobjDeclaration As New System.Text.StringBuilder
        ''' <summary>
        ''' Created once per query. Conditions added through Where are kept and rendered by
        ''' ToString(Table).
        ''' </summary>
        Private mobjWhere As New WhereClause
        ''' <summary>
        ''' Assignment text placed before this query's own assignments in the SET list.
        ''' </summary>
        Dim MyExistingUpdateString As String
        Private strOpenBracket As String = "["

        Public WriteOnly Property OpenBracket() As String
            Set(ByVal value As String)
                Me.strOpenBracket = value
            End Set
        End Property

        Private strCloseBracket As String = "]"

        Public WriteOnly Property CloseBracket() As String
            Set(ByVal value As String)
                Me.strCloseBracket = value
            End Set
        End Property

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Returns the same instance every time, so AddCondition calls on it accumulate. Its
        ''' brackets are set separately from this query's brackets.
        ''' </summary>
        Public ReadOnly Property Where() As WhereClause
            Get
                Return Me.mobjWhere
            End Get
        End Property

        Public Sub AddValue(ByVal Name As String, ByVal Value As Double)
            AddValue(Name, Value.ToString(System.Globalization.CultureInfo.InvariantCulture), GetType(Double))
        End Sub

        Public Sub AddValue(ByVal Name As String, ByVal Value As String)
            AddValue(Name, Value, GetType(String))
        End Sub

        Public Sub AddValue(ByVal Name As String, ByVal Value As Integer)
            AddValue(Name, Value.ToString(System.Globalization.CultureInfo.InvariantCulture), GetType(Int32))
        End Sub

        Public Sub AddValue(ByVal Name As String, ByVal Value As Boolean)
            If Value Then
                AddValue(Name, "1", GetType(Boolean))
            Else
                AddValue(Name, "0", GetType(Boolean))
            End If
        End Sub

        Public Sub AddValue(ByVal Name As String, ByVal Value As DateTime)
            ' Reuses SqlDate, so dates match the text used by WhereClause.
            AddValue(Name, DatabaseUtil.SqlDate(Value), GetType(System.DateTime))
        End Sub

        Public Sub AddValue(ByVal Name As String, ByVal Value As Short)
            AddValue(Name, Value.ToString(System.Globalization.CultureInfo.InvariantCulture), GetType(Int16))
        End Sub

        Public Sub AddValue(ByVal Name As String, ByVal Value As Long)
            AddValue(Name, Value.ToString(System.Globalization.CultureInfo.InvariantCulture), GetType(Int64))
        End Sub

        ''' <summary>
        ''' Quotes are doubled for every type, not only strings. Only the String branch wraps the
        ''' value in quotes. An unknown type throws without appending anything.
        ''' </summary>
        Public Sub AddValue(ByVal Name As String, ByVal Value As String, ByVal SqlType As Type)
            If Value IsNot Nothing Then Value = Value.Replace("'", "''")
            If SqlType Is GetType(String) Then
                'Double up any single-quotes to encapsulate them into the surrounding single-quotes of this value.
                If Value Is Nothing Then Value = ""
                Me.iobjDeclaration.AppendFormat(", " + Me.strOpenBracket + "{0}" + Me.strCloseBracket + "='{1}'", Name, Value)
            ElseIf SqlType Is GetType(DateTime) Then
                Me.iobjDeclaration.AppendFormat(", " + Me.strOpenBracket + "{0}" + Me.strCloseBracket + "={1}", Name, Value)
            ElseIf (SqlType Is GetType(Double)) OrElse _
                    (SqlType Is GetType(Int16)) OrElse _
                    (SqlType Is GetType(Integer)) OrElse _
                    (SqlType Is GetType(Long)) Then
                Me.iobjDeclaration.AppendFormat(", " + Me.strOpenBracket + "{0}" + Me.strCloseBracket + "={1}", Name, Value)
            ElseIf (SqlType Is GetType(Boolean)) Then
                ' Boolean values arrive here as "1" or "0" from the Boolean overload.
                Me.iobjDeclaration.AppendFormat(", " + Me.strOpenBracket + "{0}" + Me.strCloseBracket + "={1}", Name, Value.ToString)
            Else
                Throw New ArgumentOutOfRangeException("SqlType")
            End If
        End Sub

        Public Overloads Function ToString(ByVal Table As String) As String
            ' Renders with the query's own Where clause.
            Return Me.ToString(Table, Me.Where)
        End Function

        ''' <summary>
        ''' Example: AddValue("Name", "it's") and Where.AddCondition("Id", 5) render for table
        ''' People as "UPDATE [People] SET  [Name]='it''s' WHERE  [Id]=5". The doubled spaces appear
        ''' because only the first separator character is stripped.
        ''' </summary>
        Public Overloads Function ToString(ByVal Table As String, ByVal WhereClause As WhereClause, Optional ByVal Additional As String = "") As String
            Dim Result As New System.Text.StringBuilder


            Result.AppendFormat("UPDATE " + Me.strOpenBracket + "{0}" + Me.strCloseBracket + " ", Table.Replace("'", "''"))
            ' With no assignments of its own, the SET list is just the stored prefix. If that is
            ' unset too, the result ends in "SET " with nothing after it.
            If iobjDeclaration.Length = 0 Then
                Result.AppendFormat("SET {0}", MyExistingUpdateString)
            Else
                Dim UpdateString As String = MyExistingUpdateString
                ' The prefix gets ", " only when it is non-empty; Nothing compares equal to "".
                If UpdateString <> "" Then
                    UpdateString &= ", "
                End If

                Result.AppendFormat("SET {0}", UpdateString & iobjDeclaration.ToString(1, iobjDeclaration.Length - 1))
            End If

            ' A Nothing clause adds no WHERE. An empty clause still adds a trailing space, because
            ' its ToString returns "".
            If WhereClause IsNot Nothing Then
                Result.AppendFormat(" {0}", WhereClause.ToString)
            End If

            Return Result.ToString
        End Function

        ''' <summary>
        ''' Get returns this query's own assignments without the leading comma and with a trailing
        ''' space, e.g. " [Name]='it''s' ". Set stores a separate prefix for ToString.
        ''' </summary>
        Public Property ExistingUpdateString() As String
            Get
                Dim Result = New System.Text.StringBuilder
                If iobjDeclaration.Length < 1 Then Return ""
                Result.AppendFormat("{0} ", iobjDeclaration.ToString(1, iobjDeclaration.Length - 1))
                Return Result.ToString
            End Get
            Set(ByVal Value As String)
                MyExistingUpdateString = Value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Collects " AND [Name]=value" conditions. Rendering drops the first four characters, " AND",
    ''' so the conditions are joined by AND with nothing before the first one.
    ''' </summary>
    Friend Class WhereClause
        Private iobjDeclaration As New System.Text.StringBuilder
        Private strOpenBracket As String = "["

        Public WriteOnly Property OpenBracket() As String
            Set(ByVal value As String)
                Me.strOpenBracket = value
            End Set
        End Property

        Private strCloseBracket As String = "]"

        Public WriteOnly Property CloseBracket() As String
            Set(ByVal value As String)
                Me.strCloseBracket = value
            End Set
        End Property

        Public Sub New()

        End Sub

        Public Sub AddCondition(ByVal Name As String, ByVal Value As String)
            AddCondition(Name, Value, GetType(System.String))
        End Sub

        Public Sub AddCondition(ByVal Name As String, ByVal Value As Integer)
            AddCondition(Name, Value.ToString, GetType(Int32))
        End Sub

        Public Sub AddCondition(ByVal Name As String, ByVal Value As Boolean)
            If Value Then
                AddCondition(Name, "1", GetType(Boolean))
            Else
                AddCondition(Name, "0", GetType(Boolean))
            End If
        End Sub

        Public Sub AddCondition(ByVal Name As String, ByVal Value As DateTime)
            AddCondition(Name, DatabaseUtil.SqlDate(Value), GetType(System.DateTime))
        End Sub

        Public Sub AddCondition(ByVal Name As String, ByVal Value As Short)
            AddCondition(Name, Value.ToString, GetType(Int16))
        End Sub

        Public Sub AddCondition(ByVal Name As String, ByVal Value As Long)
            AddCondition(Name, Value.ToString, GetType(Int64))
        End Sub

        Public Sub AddCondition(ByVal Name As String, ByVal Value As String, ByVal SqlType As Type)
            ' Quotes are doubled before the type check, so this applies whatever SqlType is.
            If Value IsNot Nothing Then Value = Value.Replace("'", "''")
            If SqlType Is GetType(String) Then
                'Double up any single-quotes to encapsulate them into the surrounding single-quotes of this value.
                If Value Is Nothing Then Value = ""
                ' Only string values are wrapped in single quotes; the other types are compared
                ' unquoted.
                Me.iobjDeclaration.AppendFormat(" AND " + Me.strOpenBracket + "{0}" + Me.strCloseBracket + "='{1}'", Name, Value)
            ElseIf SqlType Is GetType(DateTime) Then
                Me.iobjDeclaration.AppendFormat(" AND " + Me.strOpenBracket + "{0}" + Me.strCloseBracket + "={1}", Name, Value)
            ElseIf (SqlType Is GetType(Double)) OrElse _
                    (SqlType Is GetType(Int16)) OrElse _
                    (SqlType Is GetType(Integer)) OrElse _
                    (SqlType Is GetType(Long)) Then
                Me.iobjDeclaration.AppendFormat(" AND " + Me.strOpenBracket + "{0}" + Me.strCloseBracket + "={1}", Name, Value)
            ElseIf (SqlType Is GetType(Boolean)) Then
                Me.iobjDeclaration.AppendFormat(" AND " + Me.strOpenBracket + "{0}" + Me.strCloseBracket + "={1}", Name, Value)
            Else
                ' Unknown types throw before anything is appended, leaving earlier conditions
                ' intact.
                Throw New ArgumentOutOfRangeException("SqlType")
            End If
        End Sub

        ''' <summary>
        ''' Shadows, not Overrides: ToString called through an Object reference runs Object.ToString
        ''' instead. Example: AddCondition("Id", 5) then AddCondition("Name", "x") gives "WHERE
        ''' [Id]=5 AND [Name]='x'". An empty clause returns "".
        ''' </summary>
        Public Shadows Function ToString() As String
            Dim Result As New System.Text.StringBuilder
            If iobjDeclaration.Length = 0 Then
                Return String.Empty
            Else
                Result.AppendFormat("WHERE {0}", iobjDeclaration.ToString(4, iobjDeclaration.Length - 4))
                Return Result.ToString()
            End If
        End Function

        ''' <summary>
        ''' The same conditions without the WHERE keyword, starting with two spaces, e.g. "
        ''' [Id]=5". The caller supplies any joining keyword.
        ''' </summary>
        Public Function ToAppendString() As String
            Dim Result As New System.Text.StringBuilder
            If iobjDeclaration.Length = 0 Then
                Return String.Empty
            Else
                Result.AppendFormat(" {0}", iobjDeclaration.ToString(4, iobjDeclaration.Length - 4))
                Return Result.ToString()
            End If
        End Function

    End Class

End Namespace
