' Defines a named command owned by an ICommandManager, with availability, validity, a settable
' enabled flag and a state filter; title, image, validation and invocation each take a
' caller-supplied context object.
Imports MelbeVik.Framework

Namespace Framework
Public Interface ICommand

  ReadOnly Property Name As String

  ReadOnly Property Manager As ICommandManager

  ReadOnly Property IsAvailable As Boolean

  ReadOnly Property IsValid As Boolean

  Property IsEnabled As Boolean

  ReadOnly Property StateFilter As StateFilter

  Function GetTitle(ByVal context As Object) As String

  Function GetImage(ByVal context As Object) As ImageHandle

  Sub ValidateContext(ByVal context As Object)

  Sub Invoke(ByVal context As Object)

End Interface
End Namespace
