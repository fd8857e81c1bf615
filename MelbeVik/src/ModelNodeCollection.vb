' Presents a tree node collection as an enumerable of ModelNode wrappers. Each enumeration walks
' the live TreeNodeCollection, creating a new ModelNode per item, and Count reads the underlying
' collection directly.
Imports System
Imports System.Collections
Imports System.Windows.Forms

Public Class ModelNodeCollection
    Implements Generic.IEnumerable(Of ModelNode)

    Private mTreeNodes As TreeNodeCollection


    Friend Sub New(ByVal treeCollection As TreeNodeCollection)
        mTreeNodes = treeCollection
    End Sub

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of ModelNode) Implements System.Collections.Generic.IEnumerable(Of ModelNode).GetEnumerator
        Return New ModelNodeEnumerator(mTreeNodes)
    End Function

    ''' <summary>
    ''' The non-generic interface gets the same enumerator type as the generic one.
    ''' </summary>
    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return New ModelNodeEnumerator(mTreeNodes)
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Count = mTreeNodes.Count
        End Get
    End Property

End Class
