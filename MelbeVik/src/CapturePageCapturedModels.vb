' Lists captured models in a tree whose nodes carry file paths as Tags; double-clicking a node
' asks the task pane to open that path in SolidWorks. Both Initialize and the task-pane
' initializer must run before the tree or filter box raise events, because the handlers use the
' fields they set.
Option Strict Off
Imports System.Windows.Forms
Imports Titan.Rules
Imports SwApp = SolidWorks.Interop.sldworks.SldWorks
Imports Infragistics.Win.UltraWinExplorerBar
Public Class CapturePageCapturedModels
    Implements IRequiresTaskPane

    Public Sub Initialize(imageList As ImageList)
        mCommonImageList = imageList
        ComponentTree.ImageList = imageList

        mFilterManager = New FilteredTreeViewManager(ComponentTree)
    End Sub

    Private mTaskPane As SWTaskPane
    Public Sub IRequiresTaskPane_Initialize(taskPane As SWTaskPane) Implements IRequiresTaskPane.Initialize
        mTaskPane = taskPane
    End Sub

    Private Sub ComponentTree_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles ComponentTree.NodeMouseDoubleClick
        ' Nodes without a Tag are ignored, and a Tag that is not a String makes DirectCast throw.
        If e.Node Is Nothing OrElse e.Node.Tag Is Nothing Then Exit Sub
        Dim path = DirectCast(e.Node.Tag, String)
        mTaskPane.OpenModelInSolidWorks(path)
    End Sub

    Private mCommonImageList As ImageList
    Private mFilterManager As FilteredTreeViewManager

    Private Sub FilterText_TextChanged(sender As Object, e As EventArgs) Handles FilterText.TextChanged
        ' Runs on every text change, so the filter text is updated as the user types.
        mFilterManager.FilterString = FilterText.Text
    End Sub

End Class
