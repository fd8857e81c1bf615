' Supplies context-dependent validation, title and image for commands registered as contextual.
Namespace Framework
Public Interface ICommandContextHelper

  Sub ValidateContext(ByVal context As Object)

  Function GetTitle(ByVal context As Object) As String

  Function GetImage(ByVal context As Object) As ImageHandle

End Interface
End Namespace
