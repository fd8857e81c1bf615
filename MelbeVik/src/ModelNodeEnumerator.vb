' Steps through a TreeNodeCollection by index and wraps each node in a new ModelNode. The position
' starts before the first item, and MoveNext must return True before Current is read. It holds no
' resources, so Dispose only sets a flag.
Imports System
Imports System.Collections
Imports System.Windows.Forms

Public Class ModelNodeEnumerator
    Implements Generic.IEnumerator(Of ModelNode)

    Private mCurrent As Integer
    Private mNodeCollection As TreeNodeCollection

    Friend Sub New(ByVal nodecollection As TreeNodeCollection)
        mNodeCollection = nodecollection
        ' -1 places the position before the first node, so the first MoveNext moves to index 0.
        mCurrent = -1
    End Sub

    Public ReadOnly Property Current() As ModelNode Implements Generic.IEnumerator(Of ModelNode).Current
        Get
            ' Reading Current before the first MoveNext or after the end uses an index outside the
            ' collection, and the indexer throws.
            Return New ModelNode(mNodeCollection(mCurrent))
        End Get
    End Property
    Private ReadOnly Property IEnumerator_Current() As Object Implements IEnumerator.Current
        Get
            Return New ModelNode(mNodeCollection(mCurrent))
        End Get
    End Property

    Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
        mCurrent += 1
        ' The position is compared with the live Count on each call, so nodes removed during
        ' enumeration shorten the walk.
        If mCurrent >= mNodeCollection.Count Then Return False
        Return True
    End Function

    Public Sub Reset() Implements IEnumerator.Reset
        mCurrent = -1
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' No cleanup exists in either branch; the method only records that Dispose was called.
        If Not Me.disposedValue Then
            If disposing Then
            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
