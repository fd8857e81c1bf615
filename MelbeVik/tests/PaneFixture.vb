' The add-in keeps process-wide state (Settings.CurrentInstance, open message boxes): the pane tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The add-in as the host program starts it: the host stand-in with the sample models copied to a
''' temporary folder, SWIntegration.ConnectToSW, and the Tools menu entry that builds the task pane.
''' </summary>
Public Class PaneFixture
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    Public ReadOnly App As New SldWorksClass
    Public ReadOnly Addin As New SWIntegration
    ' Welcome's dialog keeps the last database in the settings; a test leaves them as it found them.
    Private ReadOnly mLastDatabase As String = Settings.CurrentInstance.General.LastDatabase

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
        Return App.OpenDoc6(Path.Combine(Folder, model), 0, swOpenDocOptions_e.swOpenDocOptions_Silent, "", errors, warnings)
    End Function

    Friend ReadOnly Property Pane As SWTaskPane
        Get
            Return Addin.TaskPane
        End Get
    End Property

    ''' <summary>The page of the wizard's current step.</summary>
    Friend Function Current(Of T As Control)() As T
        Return DirectCast(Pane.Wizard.GetCurrentGroup().GetCurrentStep().GetStepUntyped(False), T)
    End Function

    ''' <summary>A new project database in the folder, as Welcome's open dialog makes one from a new file name.</summary>
    Public Sub CreateDatabase()
        Pane.Engine.CreateGroup(Path.Combine(Folder, "Projects.mdb"))
        Pane.PopulateWelcome()
    End Sub

    ''' <summary>
    ''' Clicks the button of the given text (without its &amp;) on the next dialog of this thread that
    ''' has one (a message box, a file dialog), from a timer, as the user would. The list returned gets
    ''' the message shown (Mono's message box keeps it in msgbox_text), or the dialog's title.
    ''' </summary>
    Public Shared Function Answer(button As String) As List(Of String)
        Dim shown As New List(Of String)
        Dim timer As New Timer With {.Interval = 20}
        AddHandler timer.Tick,
            Sub()
                For Each box As Form In Application.OpenForms
                    If box.InvokeRequired Then Continue For
                    For Each c As Control In box.Controls
                        If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = button Then
                            timer.Dispose()
                            shown.Add(If(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(box), box.Text))
                            DirectCast(c, Button).PerformClick()
                            Return
                        End If
                    Next
                Next
            End Sub
        timer.Start()
        Return shown
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Addin.DisconnectFromSW()
        Settings.CurrentInstance.General.LastDatabase = mLastDatabase
        Directory.Delete(Folder, True)
    End Sub
End Class
