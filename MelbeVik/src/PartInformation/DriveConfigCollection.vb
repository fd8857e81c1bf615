Option Strict On
Imports System
Namespace PartInformation
    ''' <summary>
    ''' A <see cref="System.Collections.ReadOnlyCollectionBase"/> specialized for storing DriveConfig.
    ''' </summary>
    <Serializable()>
    Public Class DriveConfigCollection : Inherits System.Collections.ReadOnlyCollectionBase

        ''' <summary>
        ''' Adds a <see cref="DriveConfig"/> to the collection
        ''' </summary>
        ''' <param name="DriveConfig">the <see cref="DriveConfig"/> to add to the collection</param>
        ''' <returns>the index of the newly added item in the list</returns>
        Public Function Add(ByVal DriveConfig As DriveConfig) As Integer
            ' The base class exposes no mutators, but this one is public. ArrayList accepts
            ' Nothing and duplicates, and the returned index is zero-based.
            Return Me.InnerList.Add(DriveConfig)
        End Function

        ''' <summary>
        ''' The <see cref="DriveConfig"/> at the specified index
        ''' </summary>
        ''' <param name="index">The index of the <see cref="DriveConfig"/></param>
        ''' <returns>The <see cref="DriveConfig"/> at the specified index</returns>
        Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As DriveConfig
            Get
                ' An index outside 0 to Count-1 throws ArgumentOutOfRangeException. The cast
                ' always succeeds because only Add fills the list.
                Return CType(Me.InnerList(index), DriveConfig)
            End Get
        End Property

    End Class
End Namespace
