''' <summary>
''' Pairs a SolidWorks selection type with the selected object. Both are set only by the constructor
''' and read through read-only properties, and SolidWorksHelper.GetSelectedItems returns arrays of
''' them.
''' </summary>
Public Class SelectedSolidWorksObject
  Private _Type As SolidWorks.Interop.swconst.swSelectType_e
  Private _Object As Object

  Public Sub New(type As SolidWorks.Interop.swconst.swSelectType_e, obj As Object)
    _Type = type
    _Object = obj
  End Sub

  Public ReadOnly Property Type As SolidWorks.Interop.swconst.swSelectType_e
    Get
      Return _Type
    End Get
  End Property

  Public ReadOnly Property [Object] As Object
    Get
      Return _Object
    End Get
  End Property
End Class
