''' <summary>
''' Lists the edit modes: none, adding, and editing or fixing captured items.
''' </summary>
Public Enum FeatsAndDimsEditState
  None
  Adding
  EditingCaptured
  FixingCaptured
End Enum
