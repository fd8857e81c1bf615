''' <summary>
''' A small helper class used by command managers that
''' aids with drawing a vertical separator between buttons.
''' </summary>
Public Class SeparatorElement
    Inherits Composition.UIElement
    ''' <summary>
    ''' Separators never take part in tab order, so keyboard focus skips them.
    ''' </summary>
    Protected Overrides Function GetDefaultTabStop() As Boolean
        Return False
    End Function
    Protected Overrides Function CreateDefaultVisualOverride() As Composition.Visual
        Return New Composition.SW08SeparatorVisual(Me)
    End Function
End Class
