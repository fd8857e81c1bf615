' Builds a TreeNode tree that records a nested run of processes and their step results.
' WriteStartProcess opens a child under the current node and moves into it. WriteUpdateProcess
' adds leaf steps. WriteEndProcess marks the node with image index 0 for success or 1 for failure,
' climbs back to the parent and raises Updated. All of them share the single mCurrentNode cursor,
' so each start must be paired with an end.
Imports System
Imports System.Windows.Forms

Namespace Reporting
    Public Class XMLProcessReportWriter
        Inherits System.MarshalByRefObject

        ''' <summary>
        ''' Cursor for the process currently open. New steps and child processes attach here; it is
        ''' Nothing until the first WriteStartProcess.
        ''' </summary>
        Private mCurrentNode As TreeNode

        ' Events
        Public Event Updated As EventHandler(Of EventArgs)

        'Properties
        Public Property FinalNode() As TreeNode
            Get
                ' Reading FinalNode also moves the cursor itself up to the root, so any later
                ' writes attach to the root rather than to the node that was open before.
                While mCurrentNode IsNot Nothing AndAlso mCurrentNode.Parent IsNot Nothing
                    mCurrentNode = mCurrentNode.Parent
                End While
                Return mCurrentNode
            End Get
            Set(ByVal value As TreeNode)
                mCurrentNode = value
            End Set
        End Property

        Public ReadOnly Property CurrentNode() As TreeNode
            Get
                Return mCurrentNode
            End Get
        End Property

        'Methods
        Public Sub WriteUpdateProcess(ByVal stringUpdate As String, ByVal Succeeded As Boolean)
            Dim updateNode As New TreeNode
            updateNode.Text = stringUpdate
            If Succeeded = True Then
                updateNode.StateImageIndex = 0
                updateNode.ImageIndex = 0
                updateNode.SelectedImageIndex = 0
            Else
                updateNode.StateImageIndex = 1
                updateNode.ImageIndex = 1
                updateNode.SelectedImageIndex = 1
            End If
            ' Needs a process to have been started first, because a Nothing cursor makes this Add
            ' fail.
            mCurrentNode.Nodes.Add(updateNode)
        End Sub

        Public Sub WriteStartProcess(ByVal stringText As String, ByVal stringDescription As String)
            Dim newNode As New TreeNode
            newNode.Text = stringText
            ' The first process becomes the root and has no parent to attach to.
            If mCurrentNode IsNot Nothing Then
                mCurrentNode.Nodes.Add(newNode)
            End If
            mCurrentNode = newNode
        End Sub

        Public Sub WriteEndProcess(ByVal Succeeded As Boolean)
            If Succeeded = True Then
                mCurrentNode.StateImageIndex = 0
                mCurrentNode.ImageIndex = 0
                mCurrentNode.SelectedImageIndex = 0
            Else
                mCurrentNode.StateImageIndex = 1
                mCurrentNode.ImageIndex = 1
                mCurrentNode.SelectedImageIndex = 1
            End If

            ' The root has no parent, so ending the outermost process leaves the cursor on the
            ' root, where FinalNode can still find it.
            If Not (mCurrentNode.Parent Is Nothing) Then
                mCurrentNode = mCurrentNode.Parent
            End If
            RaiseEvent Updated(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace
