Imports System.Reflection.Assembly
Imports System.IO
Imports System.Text

Friend Class ResourceUtility

    Public Sub New()
    End Sub

    Public Shared Function ManifestResourceToStream(ByVal fullResourceName As String) As Stream
        Return GetCallingAssembly().GetManifestResourceStream(fullResourceName)
    End Function

    Public Shared Function ManifestResourceToString(ByVal fullResourceName As String) As String
        Dim manifestStream As Stream = GetCallingAssembly().GetManifestResourceStream(fullResourceName)
        Dim byteBuf(CInt(manifestStream.Length) - 1) As Byte
        manifestStream.Read(byteBuf, 0, byteBuf.Length)
        Dim resultString As String = Encoding.UTF8.GetString(byteBuf)
        manifestStream.Close()
        Return resultString
    End Function

    Public Shared Sub ManifestResourceToFile( _
     ByVal fullResourceName As String, _
     ByVal destinationPath As String)
        Dim manifestStream As Stream = GetCallingAssembly().GetManifestResourceStream(fullResourceName)
        Dim byteBuf(CInt(manifestStream.Length) - 1) As Byte
        Dim manifestFile As New FileStream(destinationPath, FileMode.CreateNew)
        manifestStream.Read(byteBuf, 0, byteBuf.Length)
        manifestFile.Write(byteBuf, 0, byteBuf.Length)
        manifestStream.Close()
        manifestFile.Close()
        byteBuf = Nothing
    End Sub
End Class
