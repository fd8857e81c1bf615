''' <summary>
''' Event data that carries the list view item an event concerns. The item is set once in the
''' constructor and can only be read afterwards.
''' </summary>
Public Class ModelListViewEventArgs
    Inherits EventArgs

    Private mListItem As ListViewItem

    Public ReadOnly Property ListItem() As ListViewItem
        Get
            Return mListItem
        End Get
    End Property

    Public Sub New(ByVal listItem As ListViewItem)

        '
        '   Set relevant information in this instance.
        '

        mListItem = listItem

    End Sub
End Class
