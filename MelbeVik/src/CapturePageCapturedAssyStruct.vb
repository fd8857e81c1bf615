' Hosts a component tree: its check events are passed on to listeners, the filter text box narrows
' its visible nodes through a filter manager, and double-clicking a node opens the model path
' stored in that node's tag through the task pane.
Imports SolidWorks.Interop.sldworks

Public Class CapturePageCapturedAssyStruct
    Implements IRequiresTaskPane

    Private mFilterManager As FilteredTreeViewManager

    Private mSolidWorksData As SolidWorksAssembly
    Private mDontReact As Boolean
    Private mCommonImageList As ImageList
    Private mTaskPane As SWTaskPane

    Public Sub New()
        InitializeComponent()
        ' The filter manager is bound to ComponentTree right after InitializeComponent creates it.
        mFilterManager = New FilteredTreeViewManager(ComponentTree)
    End Sub

    Public Sub Initialize(imageList As ImageList)
        mCommonImageList = imageList
        ComponentTree.ImageList = imageList
    End Sub

    ''' <summary>
    ''' This must run before any node is double-clicked, because the double-click handler uses
    ''' mTaskPane directly.
    ''' </summary>
    Public Sub IRequiresTaskPane_Initialize(taskPane As SWTaskPane) Implements IRequiresTaskPane.Initialize
        mTaskPane = taskPane
    End Sub

    Public Event AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
    Public Event BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)

    Private Sub ComponentTree_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ComponentTree.AfterCheck
        RaiseEvent AfterCheck(sender, e)
    End Sub

    Private Sub ComponentTree_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles ComponentTree.BeforeCheck
        RaiseEvent BeforeCheck(sender, e)
    End Sub

    Private Sub ComponentTree_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles ComponentTree.NodeMouseDoubleClick
        If e.Node IsNot Nothing AndAlso e.Node.Tag IsNot Nothing Then
            ' TryCast returns Nothing when the tag is not a string, and that Nothing is passed on
            ' as the path.
            Dim pathName As String = TryCast(e.Node.Tag, String)
            mTaskPane.OpenModelInSolidWorks(pathName)
        End If
    End Sub

    Private Sub FilterText_TextChanged(sender As Object, e As EventArgs) Handles FilterText.TextChanged
        ' Each text change hands the whole current text to the filter manager.
        mFilterManager.FilterString = FilterText.Text
    End Sub

    ''' <summary>
    ''' Lets other code in the assembly ask the filter manager to rebuild.
    ''' </summary>
    Friend Sub RebuildFilter()
        mFilterManager.Rebuild()
    End Sub
End Class
