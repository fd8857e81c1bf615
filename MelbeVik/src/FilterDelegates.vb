' Declares filter predicates that test a list-view item or tree node against a filter string.
Option Strict On
Option Explicit On

Imports System.Windows.Forms

Friend Delegate Function ListFilterDelegate(ByVal filterString As String, ByVal filterItem As ListViewItem) As Boolean

Friend Delegate Function TreeFilterDelegate(ByVal filterString As String, ByVal filterItem As TreeNode) As Boolean
