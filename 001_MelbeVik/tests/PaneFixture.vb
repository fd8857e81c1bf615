''' <summary>
''' The add-in as the host program starts it: the host stand-in with the sample models copied to a
''' temporary folder, SWIntegration.ConnectToSW, and the Tools menu entry that builds the task pane.
''' </summary>
Public Class PaneFixture
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    Public ReadOnly App As New SldWorksClass
    Public ReadOnly Addin As New SWIntegration

    ''' <summary>Opens the named sample models, the last one active, then shows the pane.</summary>
    Public Sub New(ParamArray models As String())
        Directory.CreateDirectory(Folder)
        For Each sample In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "samples"))
            File.Copy(sample, Path.Combine(Folder, Path.GetFileName(sample)))
        Next
        Addin.ConnectToSW(App, 1)
        For Each model In models
            Open(model)
        Next
        App.ClickMenuItem(App.GetMenuItems()(0))
    End Sub

    Public Function Open(model As String) As ModelDoc2
        Dim errors, warnings As Integer
        Return App.OpenDoc6(Path.Combine(Folder, model), 0, 1, "", errors, warnings)
    End Function

    Friend ReadOnly Property Pane As SWTaskPane
        Get
            Return Addin.TaskPane
        End Get
    End Property

    ''' <summary>A new project database in the folder, as Welcome's open dialog makes one from a new file name.</summary>
    Public Sub CreateDatabase()
        Pane.Engine.CreateGroup(Path.Combine(Folder, "Projects.mdb"))
        Pane.PopulateWelcome()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Addin.DisconnectFromSW()
        Directory.Delete(Folder, True)
    End Sub
End Class
