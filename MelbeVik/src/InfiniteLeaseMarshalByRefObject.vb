''' <summary>
''' Base for remoted objects; returning Nothing from InitializeLifetimeService gives them an
''' infinite lease.
''' </summary>
Public Class InfiniteLeaseMarshalByRefObject
    Inherits MarshalByRefObject

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class
