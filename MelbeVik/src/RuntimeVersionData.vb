
''' <summary>
''' Version numbers as string constants; VersionFull spells out major, service pack major and minor,
''' and revision joined by dots, and the private constructor blocks instances.
''' </summary>
Friend NotInheritable Class RuntimeVersionData
    Public Const VersionSolidWorksYear As String = "2026"
    Public Const VersionMajor As String = "36"
    Public Const VersionServicePackMajor As String = "0"
    Public Const VersionServicePackMinor As String = "0"
    Public Const VersionRevision As String = "17"
    Public Const VersionFull As String = "36.0.0.17"
    
    Public Const EditionSuffix As String = ""
    
    Private Sub New()
        MyBase.New
    End Sub
End Class
