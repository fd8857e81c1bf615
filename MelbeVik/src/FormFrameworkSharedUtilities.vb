' Heading fonts are derived once from the system message box font, and two Label subclasses apply
' them in their constructors.
Imports System.Drawing
Imports System.Windows.Forms

Friend NotInheritable Class DWFonts
    
    Public Shared ReadOnly StandardFont As Font = SystemFonts.MessageBoxFont
    
    ''' <summary>
    ''' Shared initializers run in declaration order, so StandardFont must stay above the fonts
    ''' derived from it.
    ''' </summary>
    Public Shared ReadOnly HeadingFont As Font = New Font(StandardFont.FontFamily, StandardFont.Size, FontStyle.Bold)
    
    Public Shared ReadOnly BiggerHeadingFont As Font = New Font(HeadingFont.FontFamily, HeadingFont.Size + 1, HeadingFont.Style)
    
    Private Sub New()
        MyBase.New
    End Sub
End Class

Class DWHeadingLabel
    Inherits Label
    Public Sub New()
        MyBase.New
        Me.Font = DWFonts.HeadingFont
    End Sub
End Class

Class DWBigHeadingLabel
    Inherits Label
    Public Sub New()
        MyBase.New
        Me.Font = DWFonts.BiggerHeadingFont
    End Sub
End Class
