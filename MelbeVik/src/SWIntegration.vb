' A COM-visible SolidWorks add-in: SolidWorks calls ConnectToSW on load, which stores the
' application and cookie, hooks assembly resolution, sets the thread culture from the SolidWorks
' language, parses the revision and adds a menu entry for assembly, drawing, part and no-document
' contexts. Choosing that entry runs __SW_ShowTaskPaneTabCallback, which builds the task pane only
' the first time. DisconnectFromSW deletes a temp folder and removes the pane and the menu
' entries. The Engine property connects on first use, either to a helper process over IPC remoting
' or to an in-process instance. Everything else depends on mSWApplication and mSWCookie, which
' ConnectToSW sets first.
Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished

Imports SolidWorksTools
Imports SolidWorksTools.File

''' <summary>
''' ComClass takes the class, interface and event GUIDs in that order, and the ProgId is the name
''' registered for COM, so changing any of them changes the identity under which SolidWorks finds
''' the add-in.
''' </summary>
<ComClass("B0367917-76B6-4B14-AD25-011191725785", "882C966B-B96B-4FBC-B10F-85C6F1B601E7", "E3419574-F0BB-4EE8-A875-02CBFC94FB8A")> _
<ProgId("QuadeFenXpress.SWIntegration.36")> _
<ComVisible(True)> _
Public Class SWIntegration
    Implements ISwAddin, Framework.IApplication 'This ties Core logic from Visual Basic to the COM API focused on C#.

    Const SW_COMMAND_SHOW_TASK_PANE As Integer = 2127

    ''' <summary>
    ''' Exposed only through State, which returns a fresh array, so callers can't change the set;
    ''' being a set, it never holds a Guid twice.
    ''' </summary>
    Private mState As New HashSet(Of Guid)
    'In this class we will interact with SolidWorks in an automation-like fashion.
    Private mSWApplication As Global.SolidWorks.Interop.sldworks.SldWorks
    ''' <summary>
    ''' Stays Nothing when InitializePartner's cast fails, so any user of it must check first.
    ''' </summary>
    Private mSWPartner As Global.SolidWorks.Interop.swpartner.PtnrSldWorks
    ''' <summary>
    ''' Identifies this add-in to SolidWorks, and is passed back in SetAddinCallbackInfo,
    ''' GetCommandManager and AddMenuItem4.
    ''' </summary>
    Private mSWCookie As Integer
    ''' <summary>
    ''' Filled by InitializeSolidWorksVersionNumber from the first two dot-separated parts of
    ''' RevisionNumber; mSWIsDebug is True only when the minor part is negative.
    ''' </summary>
    Private mSWVersionMajor As Integer
    Private mSWVersionMinor As Integer
    Private mSWIsDebug As Boolean
    ''' <summary>
    ''' Turns embedded resource bitmaps into files whose paths SolidWorks can load; disposed and
    ''' cleared in UITeardown.
    ''' </summary>
    Private mSWBitmapHandler As BitmapHandler


    ''' <summary>
    ''' The three fields below are set only by TaskPaneUISetup, and a Nothing mTaskpaneView is how
    ''' the menu callback knows the pane still has to be built.
    ''' </summary>
    Private mSWCommandManager As CommandManager
    Private mTaskpaneView As TaskpaneView
    Private mTaskpaneNative As SWTaskPane

#Region "ISwAddin Support"
    Public Function ConnectToSW(ByVal ThisSW As Object, ByVal Cookie As Integer) As Boolean Implements ISwAddin.ConnectToSW
        Try
            'Initialize WinForms look and style, used by the SldWorksTools library that we use.
            System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(False)
        Catch InvEx As InvalidOperationException
            'We've already initializes this settings once; just go along with it.
        End Try

        ' The order of steps matters: SetAddinCallbackInfo and the bitmap handler must exist
        ' before MenuUISetup adds an entry whose callback is named by string and whose icon is a
        ' file.
        Try
            'Hook the Assembly resolution event for a few assmblies used in the project. Loading those assemblies involves the execution of native code
            'in the SDK -- and if that code is executed while the SW process is performing its own assembly resolution, than you'll end up in a
            'deadlock that even the CrashHandler is useless to isolate.
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf AppDomain_AssemblyResolve

            'Save references, start the native SWTaskPane.
            mSWApplication = DirectCast(ThisSW, Global.SolidWorks.Interop.sldworks.SldWorks)
            mSWCookie = Cookie
            ' Registers Me as the object whose public methods SolidWorks calls by name, such as
            ' __SW_ShowTaskPaneTabCallback.
            mSWApplication.SetAddinCallbackInfo(0, Me, Cookie)

            'Initialize developer partner features.
            InitializePartner()

            'Initialize our language to be displayed inside SolidWorks
            InitializeLanguage()
            ' Throws if the revision has fewer than two parts or a part isn't an integer; the
            ' Catch below then makes loading fail.
            InitializeSolidWorksVersionNumber()

            'Initialize our little expediter for bitmap files.
            mSWBitmapHandler = New BitmapHandler()

            'Setup the menu for the taskpane region.
            MenuUISetup()
            Return True
        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)

            OnException(ex)
            Return False
        End Try
    End Function

    Public Function DisconnectFromSW() As Boolean Implements ISwAddin.DisconnectFromSW
        Try
            'Remove temporary files
            Try
                ' Failures while deleting this folder are swallowed so the UI and menu teardown
                ' below still run.
                Dim tempdir = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "DWX\RT")
                If System.IO.Directory.Exists(tempdir) Then
                    System.IO.Directory.Delete(tempdir, True)
                End If
            Catch
            End Try

            'Tear down the UI for the taskpane region.
            UITeardown()
            ' Must rebuild the same menu path as MenuUISetup, or RemoveMenu finds nothing to
            ' remove.
            MenuUITeardown()
            Return True
        Catch ex As Exception When Not CrashHelper.IsCriticalException(ex)
            OnException(ex)
            Return False
        End Try
    End Function

#End Region

#Region "Initialization"
    Private Sub InitializePartner()
        Try
            ' DirectCast on the COM object asks it for the partner interface; a failure is only
            ' traced, leaving mSWPartner Nothing.
            mSWPartner = DirectCast(mSWApplication, Global.SolidWorks.Interop.swpartner.PtnrSldWorks)
        Catch ex As Exception
            Trace.WriteLine("Unable to obtain PtnrSldWorks: " & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Matches the SolidWorks language name case-insensitively and sets both culture and UI culture
    ''' of the calling thread; a name not in the list leaves the current cultures unchanged. For
    ''' example "Chinese" gives zh-TW while "chinese-simplified" gives zh-CN.
    ''' </summary>
    Private Sub InitializeLanguage()
        'Use same language as SW
        Dim selectedLanguage = mSWApplication.GetCurrentLanguage()
        If "english".Equals(selectedLanguage, StringComparison.OrdinalIgnoreCase) Then
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("en-US")
        ElseIf "chinese".Equals(selectedLanguage, StringComparison.OrdinalIgnoreCase) Then
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("zh-TW")
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("zh-TW")
        ElseIf "chinese-simplified".Equals(selectedLanguage, StringComparison.OrdinalIgnoreCase) Then
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("zh-CN")
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("zh-CN")
        ElseIf "french".Equals(selectedLanguage, StringComparison.OrdinalIgnoreCase) Then
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("fr-FR")
        ElseIf "german".Equals(selectedLanguage, StringComparison.OrdinalIgnoreCase) Then
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("de-DE")
        ElseIf "italian".Equals(selectedLanguage, StringComparison.OrdinalIgnoreCase) Then
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("it-IT")
        ElseIf "japanese".Equals(selectedLanguage, StringComparison.OrdinalIgnoreCase) Then
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ja-JP")
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("ja-JP")
        ElseIf "polish".Equals(selectedLanguage, StringComparison.OrdinalIgnoreCase) Then
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pl-PL")
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("pl-PL")
        ElseIf "russian".Equals(selectedLanguage, StringComparison.OrdinalIgnoreCase) Then
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ru-RU")
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("ru-RU")
        ElseIf "spanish".Equals(selectedLanguage, StringComparison.OrdinalIgnoreCase) Then
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-ES")
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("es-ES")
        ElseIf "korean".Equals(selectedLanguage, StringComparison.OrdinalIgnoreCase) Then
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ko-KR")
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("ko-KR")
        ElseIf "czech".Equals(selectedLanguage, StringComparison.OrdinalIgnoreCase) Then
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("cs-CZ")
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("cs-CZ")
        ElseIf "portuguese-brazilian".Equals(selectedLanguage, StringComparison.OrdinalIgnoreCase) Then
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("pt-BR")
        ElseIf "turkish".Equals(selectedLanguage, StringComparison.OrdinalIgnoreCase) Then
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("tr-TR")
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("tr-TR")
        End If
    End Sub

    Private Sub InitializeSolidWorksVersionNumber()
        ' For a revision string such as "30.2.0" this gives major 30, minor 2 and mSWIsDebug
        ' False; any third part is ignored.
        Dim revisionParts As String() = mSWApplication.RevisionNumber().Split(New Char() {"."c})
        mSWVersionMajor = Integer.Parse(revisionParts(0))
        mSWVersionMinor = Integer.Parse(revisionParts(1))
        mSWIsDebug = mSWVersionMinor < 0
    End Sub
#End Region

#Region "UI Callbacks"
    Private Sub TaskPaneUISetup()
        'Create a task pane icon for the tab within the task pane.
        'NOTE -- "SolidWorks Tools" is not always added as a reference automatically. Please add this yourself if you run into missing type problems here.
        mSWBitmapHandler = New BitmapHandler 'A terse helper utility.
        Dim runningAssembly = GetType(SWIntegration).Assembly
        ' Declares six slots, indexes 0 to 5, one per icon size from 20 to 128 pixels.
        Dim iconPath(5) As String
        iconPath(0) = mSWBitmapHandler.CreateFileFromResourceBitmap("MelbeVik.TaskPaneIcon-20.png", runningAssembly)
        iconPath(1) = mSWBitmapHandler.CreateFileFromResourceBitmap("MelbeVik.TaskPaneIcon-32.png", runningAssembly)
        iconPath(2) = mSWBitmapHandler.CreateFileFromResourceBitmap("MelbeVik.TaskPaneIcon-40.png", runningAssembly)
        iconPath(3) = mSWBitmapHandler.CreateFileFromResourceBitmap("MelbeVik.TaskPaneIcon-64.png", runningAssembly)
        iconPath(4) = mSWBitmapHandler.CreateFileFromResourceBitmap("MelbeVik.TaskPaneIcon-96.png", runningAssembly)
        iconPath(5) = mSWBitmapHandler.CreateFileFromResourceBitmap("MelbeVik.TaskPaneIcon-128.png", runningAssembly)
        mSWCommandManager = mSWApplication.GetCommandManager(mSWCookie)
        mTaskpaneNative = New SWTaskPane()
        mTaskpaneNative.CreateControl()
        ' The path array is passed as Object for the COM call; a missing title resource falls back
        ' to an empty string.
        mTaskpaneView = mSWApplication.CreateTaskpaneView3(
            DirectCast(iconPath, Object),
            If(IntegrationResources.CaptureTaskPaneTitle, ""))

        ' The window handle is passed at the width of the current process, as a 64-bit value only
        ' in a 64-bit process.
        If Environment.Is64BitProcess Then
            mTaskpaneView.DisplayWindowFromHandlex64(mTaskpaneNative.Handle.ToInt64())
        Else
            mTaskpaneView.DisplayWindowFromHandle(mTaskpaneNative.Handle.ToInt32())
        End If
        ' Connect runs after the pane window is hosted, handing the native control this add-in and
        ' the view.
        mTaskpaneNative.Connect(Me, mTaskpaneView)
        mTaskpaneNative.Invalidate()
    End Sub

    ''' <summary>
    ''' Each part is null-checked and set to Nothing, so a second call does nothing and a later
    ''' callback can rebuild the pane.
    ''' </summary>
    Friend Sub UITeardown()
        If mTaskpaneView IsNot Nothing Then
            mTaskpaneView.DeleteView()
            ' Releases the COM reference after DeleteView has removed the pane from SolidWorks.
            Marshal.ReleaseComObject(mTaskpaneView)
            mTaskpaneView = Nothing
        End If

        If mTaskpaneNative IsNot Nothing Then
            mTaskpaneNative.Disconnect()
            mTaskpaneNative.Dispose()
            mTaskpaneNative = Nothing
        End If

        If mSWBitmapHandler IsNot Nothing Then
            Try
                mSWBitmapHandler.Dispose()
            Catch
                'Do not handle; additional tempfile will be cleared by OS.
            Finally
                mSWBitmapHandler = Nothing
            End Try
        End If
    End Sub
#End Region

#Region "UI Management"
    'Add a top level menu item for the add-in and a sub menu item for the taskpane, and then shows the task pane when is chosen.
    Private Sub MenuUISetup()
        Dim toolsName As String = mSWApplication.GetLocalizedMenuName(4)
        Dim menuName As String = IntegrationResources.ToolsMenuName
        ' Joins the add-in's menu name and the localized parent menu name in the item@parent form
        ' AddMenuItem4 uses to place the entry.
        Dim longMenuName As String = menuName & "" & "@" & toolsName
        Dim runningAssembly = GetType(SWIntegration).Assembly
        Dim menuItemIconPath As String = mSWBitmapHandler.CreateFileFromResourceBitmap("MelbeVik.MenuItemIcon.bmp", runningAssembly)
        ' One entry per document context, so the command is there with an assembly, drawing or
        ' part open and with no document open.
        For Each swType In New swDocumentTypes_e() {swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocDRAWING, swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocNONE}
            mSWApplication.AddMenuItem4(CInt(swType), mSWCookie, longMenuName, 3, "__SW_ShowTaskPaneTabCallback", Nothing, Nothing, menuItemIconPath)
        Next
    End Sub

    Friend Sub MenuUITeardown()
        Dim toolsName As String = mSWApplication.GetLocalizedMenuName(4)
        Dim menuName As String = IntegrationResources.ToolsMenuName
        Dim longMenuName As String = menuName & "" & "@" & toolsName
        For Each swType In New swDocumentTypes_e() {swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocDRAWING, swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocNONE}
            mSWApplication.RemoveMenu(CInt(swType), longMenuName, "__SW_ShowTaskPaneTabCallback")
        Next
    End Sub

    ''' <summary>
    ''' Public because SolidWorks calls it by the name given to AddMenuItem4; the null check stops
    ''' repeated clicks from creating a second pane.
    ''' </summary>
    Public Sub __SW_ShowTaskPaneTabCallback()
        If mTaskpaneView Is Nothing Then
            TaskPaneUISetup()
        End If
    End Sub
#End Region

#Region "IApplication Implementation"
    Public Event StateChanged As EventHandler Implements Framework.IApplication.StateChanged
    Public ReadOnly Property Name As String Implements Framework.IApplication.Name
        Get
            Return IntegrationResources.ApplicationName
        End Get
    End Property

    Public ReadOnly Property Version As String Implements Framework.IApplication.Version
        Get
            ' Reports the version of the assembly that holds this class.
            Return GetType(SWIntegration).Assembly.GetName().Version.ToString()
        End Get
    End Property

    Public ReadOnly Property State() As System.Guid() Implements Framework.IApplication.State
        Get
            Return mState.ToArray()
        End Get
    End Property

    Public ReadOnly Property TaskPane() As SWTaskPane Implements Framework.IApplication.TaskPane
        Get
            Return mTaskpaneNative
        End Get
    End Property

    Public ReadOnly Property SolidWorks() As SldWorks Implements Framework.IApplication.SolidWorks
        Get
            Return mSWApplication
        End Get
    End Property

    Private ReadOnly Property Cookie As Integer
        Get
            Return mSWCookie
        End Get
    End Property
    Public ReadOnly Property SolidWorksVersionMajor As Integer Implements Framework.IApplication.SolidWorksVersionMajor
        Get
            Return mSWVersionMajor
        End Get
    End Property

    Public ReadOnly Property SolidWorksVersionMinor As Integer Implements Framework.IApplication.SolidWorksVersionMinor
        Get
            Return mSWVersionMinor
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Backing field for Engine; reading it directly skips the connection made on first access.
    ''' </summary>
    Dim mEngineDontAccessDirectly As Engine
    ''' <summary>
    ''' The first read connects through ConnectEngine and stores the result; later reads return the
    ''' same instance.
    ''' </summary>
    Friend ReadOnly Property Engine As Engine
        Get
            If mEngineDontAccessDirectly Is Nothing Then
                mEngineDontAccessDirectly = ConnectEngine()
            End If
            Return mEngineDontAccessDirectly
        End Get
    End Property

    Private Function ConnectEngine() As Engine
        ' IntPtr.Size is 8 only in a 64-bit process. There the engine runs in a helper process; a
        ' 32-bit process, and Mono, whose processes can't wait for the helper's input idle, create it in-process.
        If IntPtr.Size = 8 AndAlso Type.GetType("Mono.Runtime") Is Nothing Then
            Return ConnectEngine64()
        Else
            Return ConnectEngine32()
        End If
    End Function
    Private Function ConnectEngine64() As Engine
        ' The channel is registered once per AppDomain, since registering a second channel under
        ' the same name throws.
        If Runtime.Remoting.Channels.ChannelServices.GetChannel("ipc") Is Nothing Then
            Runtime.Remoting.Channels.ChannelServices.RegisterChannel(New Runtime.Remoting.Channels.Ipc.IpcChannel(), True)
        End If
        Dim processID = mSWApplication.GetProcessID()
        ' A new GUID serves as the IPC port name the helper listens on; it and the SolidWorks
        ' process id are its two arguments.
        Dim uid = Guid.NewGuid.ToString("D")
        Dim helperProcess = Process.Start(IO.Path.Combine(IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "QuadeFenXpressDT.exe"), uid & " " & processID.ToString)
        ' Waits up to 60000 ms, that is 60 seconds, for the helper to become idle; a timeout
        ' throws to whoever read Engine.
        If Not helperProcess.WaitForInputIdle(60000) Then
            Throw New TimeoutException()
        End If
        Threading.Thread.Sleep(500)
        Return DirectCast(Runtime.Remoting.RemotingServices.Connect(GetType(Engine), "ipc://" & uid & "/Thunk"), Engine)
    End Function
    Private Function ConnectEngine32() As Engine
        Return New Engine()
    End Function
    Friend Sub OnException(ex As Exception)

    End Sub


    ''' <summary>
    ''' Tries index 1, 2, 3 and so on until the name doesn't exist: if the -1 file for the current
    ''' second already exists, the -2 name is returned. The timestamp is read again on each pass and
    ''' uses a 12-hour clock, and the folder is not created here.
    ''' </summary>
    Private Function GetExceptionReportPath(source As String, ex As Exception) As String
        Dim Pending = IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "QuadeFen\Health\Pending\")

        Dim index = 1
        Dim path As String
        Do
            path = IO.Path.Combine(Pending, String.Format("SolidWorksIntegrationProblem-{0:yyyyMMdd-hhmmss}-{1}.xml", DateTime.Now, index))
            If Not IO.File.Exists(path) Then
                Return path
            End If
            index += 1
        Loop
    End Function

    ''' <summary>
    ''' Handles every failed assembly load in the AppDomain, not only the add-in's own.
    ''' </summary>
    Private Function AppDomain_AssemblyResolve(sender As Object, e As ResolveEventArgs) As Assembly
        Dim codeBasePath = IO.Path.GetDirectoryName(New Uri(GetType(SWIntegration).Assembly.CodeBase).LocalPath)
        ' Keeps the simple name before the first comma, so "Name, Version=..." becomes "Name", and
        ' looks for Name.dll beside this add-in's assembly.
        Dim assemblyName = e.Name.Split(","c)(0)
        Dim filePath = IO.Path.Combine(codeBasePath, assemblyName & ".dll")

        If IO.File.Exists(filePath) Then
            Return Assembly.LoadFrom(filePath)
        Else
            ' Returning Nothing lets the normal load failure go ahead.
            Return Nothing
        End If
    End Function
End Class
