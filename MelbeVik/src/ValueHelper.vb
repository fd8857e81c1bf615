' Converts text into the most specific value it represents: a Double, a Boolean, or the original
' string.
Imports System.Globalization

Public NotInheritable Class ValueHelper
    Private Sub New()
    End Sub

    Public Shared Function GetValueWithRealType(ByVal value As String, Optional ByVal numberMustRoundTrip As Boolean = True) As Object
        If (value Is Nothing OrElse String.IsNullOrEmpty(value)) Then
            Return Nothing
        Else
            Dim resultNumber As Double = Nothing
            ' Numbers are tried before booleans, so "1" becomes 1.0 and not True.
            If (TryGetNumericValue(value, numberMustRoundTrip, resultNumber)) Then
                Return resultNumber
            Else
                ' Matches "True" and "False" ignoring case, so "TRUE" becomes the Boolean True.
                If (StringComparer.InvariantCultureIgnoreCase.Compare(value, Boolean.TrueString) = 0) Then
                    Return True
                Else
                    If (StringComparer.InvariantCultureIgnoreCase.Compare(value, Boolean.FalseString) = 0) Then
                        Return False
                    Else
                        Return value
                    End If
                End If
            End If
        End If
    End Function

    Private Shared Function TryGetNumericValue(ByVal value As String, ByVal numberMustRoundTrip As Boolean, ByRef result As [Double]) As Boolean
        ' Parsing uses the current culture, so group and decimal separators follow the machine
        ' settings.
        If (Double.TryParse(value, NumberStyles.Number, CultureInfo.CurrentCulture.NumberFormat, result) = False) Then
            Return False
        End If
        ' With round-tripping required, text that would print differently stays a string. For
        ' example, "1.50" parses to 1.5, but 1.5 prints as "1.5", so the input is returned
        ' unchanged as text.
        If (numberMustRoundTrip AndAlso result.ToString(CultureInfo.CurrentCulture.NumberFormat) <> value) Then
            Return False
        End If
        Return True
    End Function
End Class
