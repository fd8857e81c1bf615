' Numbers visual-style classes consecutively from 0 to 25, in alphabetical order of their names.
Namespace Windows.Themes
''' <summary>
''' Explicitly Integer-backed, so members convert to Integer without narrowing.
''' </summary>
Public Enum StyleClass As Integer
    Button = 0
    Clock = 1
    ComboBox = 2
    Edit = 3
    ExplorerBar = 4
    Globals = 5
    Header = 6
    ListView = 7
    Menu = 8
    MenuBand = 9
    Page = 10
    Progress = 11
    Rebar = 12
    Scrollbar = 13
    Spin = 14
    StartPanel = 15
    Status = 16
    Tab = 17
    TaskBand = 18
    TaskBar = 19
    Toolbar = 20
    ToolTip = 21
    TrackerBar = 22
    TrayNotify = 23
    TreeView = 24
    Window = 25
End Enum
End Namespace
