' Wraps a tree node whose Tag is a ModelTreeView.NodeTag and copies that tag's fields into its own
' properties when it is constructed. Later changes to the tag or the node text are not reflected,
' because only Checked writes back to the tree node. Children and Parent build new wrappers on
' every call, so two wrappers of the same node are separate objects.
Imports System.Windows.Forms

Public Class ModelNode


    Private mItemType As ModelTreeView.ItemType
    Private mFilename As String
    Private mModelname As String
    Private mChecked As Boolean
    Private mChangeSuffix As String
    Private mIsProject As Boolean
    Private mSpreadsheet As String
    Private mActualTreeNode As TreeNode
    Private mText As String
    Private mParentNode As TreeNode
    Private mFullPath As String
    'Information for dictionary mapping
    Private mFieldType As XpressOutputTypes
    Private mFieldName As String
    Private mFormula As String

    ''' <summary>
    ''' Each call returns a new collection over the node's live Nodes, so children added later are
    ''' included.
    ''' </summary>
    Public ReadOnly Property Children() As ModelNodeCollection
        Get
            Return New ModelNodeCollection(mActualTreeNode.Nodes)
        End Get
    End Property


    Public ReadOnly Property Parent() As ModelNode
        Get
            If Not mActualTreeNode.Parent Is Nothing Then
                Return New ModelNode(mActualTreeNode.Parent)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property ItemType() As ModelTreeView.ItemType
        Get
            Return mItemType
        End Get
    End Property

    Public ReadOnly Property Filename() As String
        Get
            Return mFilename
        End Get
    End Property

    Public ReadOnly Property Modelname() As String
        Get
            Return mModelname
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the value copied at construction, so a check made directly on the
    ''' TreeNode afterwards is not seen here; the setter updates both the node and the copy.
    ''' </summary>
    Public Property Checked() As Boolean
        Get
            Return mChecked
        End Get

        Set(ByVal Value As Boolean)
            mActualTreeNode.Checked = Value
            mChecked = Value
        End Set
    End Property

    Public ReadOnly Property ChangeSuffix() As String
        Get
            Return mChangeSuffix
        End Get
    End Property

    Public ReadOnly Property IsProject() As Boolean
        Get
            Return mIsProject
        End Get
    End Property

    Public ReadOnly Property Spreadsheet() As String
        Get
            Return mSpreadsheet
        End Get
    End Property

    Public ReadOnly Property Text() As String
        Get
            Return mText
        End Get
    End Property

    Public ReadOnly Property Node() As TreeNode
        Get
            Return mActualTreeNode
        End Get
    End Property

    Public ReadOnly Property FullPath() As String
        Get
            Return mFullPath
        End Get
    End Property

    Public ReadOnly Property FieldType() As XpressOutputTypes
        Get
            Return mFieldType
        End Get
    End Property

    Public ReadOnly Property FieldName() As String
        Get
            Return mFieldName
        End Get
    End Property

    Public ReadOnly Property Formula() As String
        Get
            Return mFormula
        End Get
    End Property


    Friend Sub New(ByVal node As TreeNode)
        ' Tag is converted implicitly, so a node whose Tag is another type throws
        ' InvalidCastException, and one with no Tag fails when Tag.NodeType is read.
        Dim Tag As ModelTreeView.NodeTag = node.Tag

        mItemType = Tag.NodeType
        ' In VB, Nothing compares equal to "", so a missing AssemblyType also falls back to the
        ' node text.
        If Tag.AssemblyType = "" Then
            mModelname = node.Text
        Else
            mModelname = Tag.AssemblyType
        End If
        mFilename = Tag.FileName
        mIsProject = Tag.IsProject
        ' Spreadsheet and Filename both come from the tag's FileName and always hold the same
        ' value.
        mSpreadsheet = Tag.FileName
        mChecked = node.Checked
        mText = node.Text
        mChangeSuffix = Tag.ChangeSuffix
        mActualTreeNode = node
        mFullPath = Tag.FullPath
        mFieldType = Tag.FieldType
        mFieldName = Tag.FieldName
        mFormula = Tag.Formula
    End Sub

End Class
