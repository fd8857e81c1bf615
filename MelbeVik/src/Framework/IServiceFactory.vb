' Declares a type-to-object service creator as both a delegate and an interface.
Namespace Framework
Public Delegate Function CreateServiceObjectHandler(ByVal [type] As Type) As Object

Public Interface IServiceFactory

  Function CreateService(ByVal [type] As Type) As Object

End Interface
End Namespace
