''' <summary>
''' The engine in its own process, QuadeFenXpressDT "&lt;uid&gt; &lt;hostPid&gt;", reached at
''' ipc://&lt;uid&gt;/Thunk as SWIntegration.ConnectEngine64 does (ensureSecurity False, the form Mono takes).
''' </summary>
Public Class EngineProcessTests
    <Fact>
    Public Sub HelperServesTheEngineUntilItsHostEnds()
        ' Registering a second channel with the same name throws, so the channel is registered
        ' only if this process has none yet.
        If ChannelServices.GetChannel("ipc") Is Nothing Then
            ChannelServices.RegisterChannel(New IpcChannel(), False)
        End If
        ' The sleep process plays the host whose process id the helper watches. Killing it at 227
        ' is what should end the helper.
        Dim host = Process.Start("sleep", "60")
        Dim uid = Guid.NewGuid.ToString("D")
        Dim helper = Process.Start("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "QuadeFenXpressDT.exe") & """ " & uid & " " & host.Id)
        Dim dbPath = Path.Combine(Path.GetTempPath(), uid & ".mdb")
        Try
            Dim engine = DirectCast(RemotingServices.Connect(GetType(Engine), "ipc://" & uid & "/Thunk"), Engine)
            ' This retries up to 100 times, 200 ms apart, while the helper is still opening its
            ' port. The When filter lets the hundredth failure propagate.
            For attempt = 1 To 100
                Try
                    engine.CreateGroup(dbPath)
                    Exit For
                Catch ex As RemotingException When attempt < 100
                    Threading.Thread.Sleep(200)
                End Try
            Next
            Assert.NotNull(engine.Group)
            Dim calc = engine.CalculationEngine
            calc.SetValue("Width", "20", False)
            ' With Width set to 20, 20*2+2 gives "42".
            Assert.Equal("42", calc.Calculate("=Width*2+2", True, "invalid"))

            host.Kill()
            Assert.True(helper.WaitForExit(20000))
        Finally
            ' Leftover processes are killed and the database file is deleted even when an
            ' assertion fails.
            If Not helper.HasExited Then helper.Kill()
            If Not host.HasExited Then host.Kill()
            File.Delete(dbPath)
        End Try
    End Sub
End Class
