' Stand-in for the framework's System.Runtime.InteropServices.Marshal.ReleaseComObject, which throws
' for the CAD host stand-in's objects (they are managed, not COM): compiled into MelbeVik, it takes
' the framework type's place there, and has nothing to release.
Namespace Global.System.Runtime.InteropServices
    Public Class Marshal
        Public Shared Function ReleaseComObject(ByVal o As Object) As Integer
            Return 0
        End Function
    End Class
End Namespace
