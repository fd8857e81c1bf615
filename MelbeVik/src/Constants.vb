''' <summary>
''' Holds Friend constants: a zero success code, one dotted identifier string, and GUID-formatted
''' strings for a type library, a class, an interface and an event set.
''' </summary>
Class Constants
  Friend Const S_OK As Integer = 0
  Friend Const ASSEMBLY_TYPELIB_ID As String = "F2649064-45AC-4ADA-BACC-B82A29F96A48"

  Friend Const SWINTEGRATION_PROG_ID As String = "QuadeFenXpress.SWIntegration.36"
  Friend Const SWINTEGRATION_CLASS_ID As String = "B0367917-76B6-4B14-AD25-011191725785"
  Friend Const SWINTEGRATION_INTERFACE_ID As String = "882C966B-B96B-4FBC-B10F-85C6F1B601E7"
  Friend Const SWINTEGRATION_EVENT_ID As String = "E3419574-F0BB-4EE8-A875-02CBFC94FB8A"

End Class
