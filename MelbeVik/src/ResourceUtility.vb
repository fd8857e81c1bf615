Imports System.Reflection.Assembly
Imports System.IO
Imports System.Text

''' <summary>
''' Copies a resource embedded in the assembly that calls these methods out as a stream, a string or
''' a new file. GetCallingAssembly picks the assembly one frame up, so each method must be called
''' directly from the assembly that holds the resource.
''' </summary>
Friend Class ResourceUtility

    Public Sub New()
    End Sub

    Public Shared Function ManifestResourceToStream(ByVal fullResourceName As String) As Stream
        ' A missing resource name returns Nothing rather than throwing.
        Return GetCallingAssembly().GetManifestResourceStream(fullResourceName)
    End Function

    Public Shared Function ManifestResourceToString(ByVal fullResourceName As String) As String
        Dim manifestStream As Stream = GetCallingAssembly().GetManifestResourceStream(fullResourceName)
        ' Upper bound is Length - 1, so a 10-byte resource fills indices 0 to 9.
        Dim byteBuf(CInt(manifestStream.Length) - 1) As Byte
        manifestStream.Read(byteBuf, 0, byteBuf.Length)
        ' UTF-8 is only the fallback; a byte order mark selects its own encoding and is left out
        ' of the result.
        Dim resultString As String = New StreamReader(New MemoryStream(byteBuf), Encoding.UTF8, True).ReadToEnd()
        manifestStream.Close()
        Return resultString
    End Function

    Public Shared Sub ManifestResourceToFile( _
     ByVal fullResourceName As String, _
     ByVal destinationPath As String)
        Dim manifestStream As Stream = GetCallingAssembly().GetManifestResourceStream(fullResourceName)
        Dim manifestFile As FileStream = Nothing
        Try
            Dim byteBuf(CInt(manifestStream.Length) - 1) As Byte
            ' CreateNew throws if the destination already exists, before any bytes are read;
            ' Finally still closes the resource stream.
            manifestFile = New FileStream(destinationPath, FileMode.CreateNew)
            manifestStream.Read(byteBuf, 0, byteBuf.Length)
            manifestFile.Write(byteBuf, 0, byteBuf.Length)
            byteBuf = Nothing
        Finally
            If manifestStream IsNot Nothing Then manifestStream.Close()
            If manifestFile IsNot Nothing Then manifestFile.Close()
        End Try
    End Sub
End Class
