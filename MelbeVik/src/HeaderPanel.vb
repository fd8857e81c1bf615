''' <summary>
''' The strip across the top of a dialog or pane that holds its title; a plain panel.
''' </summary>
Public Class HeaderPanel
    Inherits Panel
End Class
