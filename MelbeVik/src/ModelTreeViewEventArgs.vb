''' <summary>
''' Event data that carries the model node an event concerns. The node is fixed at construction and
''' exposed only through a read-only property.
''' </summary>
Public Class ModelTreeViewEventArgs
    Inherits EventArgs


    Private mModelNode As ModelNode

    Public ReadOnly Property ModelNode() As ModelNode
        Get
            Return mModelNode
        End Get
    End Property

    Public Sub New(ByVal modelNode As ModelNode)

        '
        '   Set relevant information in this instance.
        '

        mModelNode = modelNode

    End Sub

End Class
