Friend Class DataTypeUtility
    ''' <summary>
    ''' Only Shared members are used.
    ''' </summary>
    Private Sub New()
        ' Private constructor to avoid object instantiation
    End Sub

    ''' <summary>
    ''' Safely casts <paramref name="value"/> to [T], avoiding a runtime
    ''' <see cref="System.InvalidCastException " /> exception if the cast fails, and 
    ''' returning the the <paramref name="defaultValue"/> parameter instead.
    ''' </summary>
    ''' <typeparam name="T">The type to which should be <paramref name="value"/> 
    ''' cast.</typeparam>
    ''' <param name="value">The cast value.</param>
    ''' <param name="defaultValue">The default value to return if <paramref name="value"/> cannot  
    ''' be cast to [T].</param>
    ''' <remarks>Return value may be the cast <paramref name="value"/>, or the <paramref name="defaultValue"/>.</remarks>
    ''' <returns></returns>
    Public Shared Function SafeCast(Of T)( _
            ByVal value As Object, _
            ByVal defaultValue As T) _
 As T
        ' The test checks the runtime type without converting it. A boxed Integer is not a Long,
        ' so SafeCast(Of Long)(5, 0) returns 0. Nothing always yields defaultValue.
        If TypeOf value Is T Then
            Return CType(value, T)
        Else
            Return defaultValue
        End If
    End Function


    ''' <summary>
    ''' Safely casts <paramref name="value"/> to [T], avoiding a runtime
    ''' <see cref="System.InvalidCastException " /> exception if the cast fails, and 
    ''' returning the the <paramref name="defaultValue"/> parameter instead.
    ''' </summary>
    ''' <typeparam name="T">The <see cref="System.Enum"/> type to parse, for example, <see
    ''' cref="System.DayOfWeek"/>.</typeparam>
    ''' <param name="value">The string to be parsed.</param>
    ''' <param name="defaultValue">The default value to return if <paramref name="value"/> cannot  
    ''' be parsed to [T].</param>
    ''' <remarks>Return value may be the parsed <paramref name="value"/>, or the <paramref name="defaultValue"/>.</remarks>
    ''' <returns></returns>
    ''' <exception cref="ArgumentException">Thrown when [T] is not an Enum.</exception>
    Public Shared Function SafeParseEnum(Of T As Structure)( _
            ByVal value As Object, _
            ByVal defaultValue As T _
            ) As T
        ' T As Structure still admits value types that are not enums, hence the runtime check.
        If Not GetType(T).IsEnum Then Throw New ArgumentException("T") ' Test if T is an enum.

        If TypeOf value Is String Then
            ' Input that is not a String returns defaultValue, including an enum value or an
            ' integer.
            Return SafeParseEnum(DirectCast(value, String), defaultValue)
        Else
            Return defaultValue
        End If
    End Function

    Public Shared Function SafeParseEnum(Of T As Structure)( _
            ByVal value As String, _
            ByVal defaultValue As T _
            ) As T
        If Not GetType(T).IsEnum Then Throw New ArgumentException("T") ' Test if T is an enum.

        If value Is Nothing Then
            Return defaultValue
        Else
            Try
                ' Enum.Parse is case-sensitive and also accepts numeric text, so "42" parses even
                ' if no member has that value. Empty text or an unknown name throws and falls
                ' through to defaultValue.
                Return CType( _
                        [Enum].Parse(GetType(T), value), T)
            Catch ex As Exception
                Return defaultValue
            End Try
        End If
    End Function
End Class
