Imports System
''' <summary>
''' An array with zero items.
''' </summary>
''' <typeparam name="T">The type of the array's items.</typeparam>
Public Class EmptyArray(Of T)
    ''' <summary>
    ''' The singleton instance of EmptyArray(Of T).
    ''' </summary>
    Public Shared ReadOnly Instance As T() = New T() {}
    ''' <summary>
    ''' No instances; use Instance, one shared zero-length array per element type.
    ''' </summary>
    Private Sub New()
    End Sub
End Class
