' Orders ListView items by the text of one sub-item column, ascending or descending, through the
' non-generic IComparer interface.
Imports System.Collections

Namespace ObneBex
Public Class ListViewItemComparer
    Implements IComparer

    Private col As Integer
    Private sort As Integer

    Public Sub New()
        col = 0
        sort = 0
    End Sub

    Public Sub New(column As Integer, sortflg As Integer)
        col = column
        sort = sortflg
    End Sub

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare

        ' A sort flag of zero keeps the culture-sensitive String.Compare order; any other value
        ' negates it, reversing the order.
        If sort = 0 Then

            Return [String].Compare(DirectCast(x, ListViewItem).SubItems(col).Text, DirectCast(y, ListViewItem).SubItems(col).Text)

        Else

            Return -[String].Compare(DirectCast(x, ListViewItem).SubItems(col).Text, DirectCast(y, ListViewItem).SubItems(col).Text)

        End If


    End Function

End Class
End Namespace
