' Extends IServiceProvider with typed generic lookup and registration of service objects by type.
Namespace Framework
Public Interface IServiceManager
  Inherits IServiceProvider

  Overloads Function GetService(Of T)() As T

  Function RegisterService(ByVal serviceType As Type, ByVal serviceObj As Object) As Boolean

End Interface
End Namespace
