Namespace Framework
''' <summary>
''' The add-in as its command framework sees it. StateChanged is raised when State changes, so
''' commands can check their availability again.
''' </summary>
Public Interface IApplication

  Event StateChanged As EventHandler

  ReadOnly Property Name As String

  ReadOnly Property Version As String

  ReadOnly Property State As System.Guid()

  ReadOnly Property TaskPane As SWTaskPane

  ReadOnly Property SolidWorks As Global.SolidWorks.Interop.sldworks.SldWorks

  ReadOnly Property SolidWorksVersionMajor As Integer

  ReadOnly Property SolidWorksVersionMinor As Integer

End Interface
End Namespace
