''' <summary>
''' Classifies an exception as critical when it is an access violation, a Win32Exception, or any
''' ExternalException.
''' </summary>
Friend Module CrashHelper

  Public Function IsCriticalException(ByVal ex As System.Exception) As Boolean
    Return (TypeOf ex Is System.AccessViolationException) OrElse _
    (TypeOf ex Is System.ComponentModel.Win32Exception) OrElse _
    (TypeOf ex Is System.Runtime.InteropServices.ExternalException)
  End Function

End Module
