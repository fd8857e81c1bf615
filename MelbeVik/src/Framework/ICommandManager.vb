' Defines the registry that creates commands and invokes them by name with a context object; each
' registration takes a state filter and returns an ICommand, with either a fixed title and image
' or a helper that derives them from context.
Imports MelbeVik.Framework

Namespace Framework
Public Interface ICommandManager

  ReadOnly Property Application As IApplication

  Function RegisterContextualCommand(ByVal commandName As String, ByVal stateFilter As StateFilter, ByVal contextHelper As ICommandContextHelper) As ICommand

  ''' <summary>
  ''' Same as the overload above, plus an initial enabled flag.
  ''' </summary>
  Function RegisterContextualCommand(ByVal commandName As String, ByVal stateFilter As StateFilter, ByVal contextHelper As ICommandContextHelper, ByVal enabled As Boolean) As ICommand

  ''' <summary>
  ''' Fixed-title registration with an explicit initial enabled flag.
  ''' </summary>
  Function RegisterCommand(ByVal commandName As String, ByVal stateFilter As StateFilter, ByVal commandTitle As String, ByVal commandImage As ImageHandle, ByVal enabled As Boolean) As ICommand

  Function RegisterCommand(ByVal commandName As String, ByVal stateFilter As StateFilter, ByVal commandTitle As String, ByVal commandImage As ImageHandle) As ICommand

  Function InvokeCommand(ByVal commandName As String, ByVal commandContext As Object) As Boolean

End Interface
End Namespace
