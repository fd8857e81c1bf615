''' <summary>
''' The engine's own process on a 64-bit host: serves an Engine at ipc://&lt;args(0)&gt;/Thunk and runs a
''' message loop until the process args(1) ends.
''' </summary>
Module Program
    Sub Main(args As String())
        Runtime.Remoting.Channels.ChannelServices.RegisterChannel(New Runtime.Remoting.Channels.Ipc.IpcChannel(args(0)), False)
        Runtime.Remoting.RemotingServices.Marshal(New Engine(), "Thunk")
        Dim parent = Process.GetProcessById(CInt(args(1)))
        Dim watch As New Timer With {.Interval = 500, .Enabled = True}
        AddHandler watch.Tick, Sub() If parent.HasExited Then Application.Exit()
        Application.Run()
    End Sub
End Module
