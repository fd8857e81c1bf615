''' <summary>
''' The strip across the bottom of a dialog that holds its buttons; a plain panel.
''' </summary>
Public Class FooterPanel
    Inherits Panel
End Class
