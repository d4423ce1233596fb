' Sorts ListView rows by comparing, as text, the subitem at one column index; descending order is
' produced by reversing the comparison.
Imports System.Windows.Forms
Imports System.Collections

Public Class ListViewItemComparer
    Implements IComparer
    Private tmp As Object, col As Integer, Richtung As SortOrder
    Public Sub New()
        col = 0
        Richtung = SortOrder.None
    End Sub
    Public Sub New(ByVal column As Integer, ByVal Rich As SortOrder)
        col = column
        Me.Richtung = Rich
    End Sub
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        If Richtung = SortOrder.Descending Then
            ' Swapping the arguments inverts the result, so None and Ascending both sort
            ' ascending.
            tmp = x : x = y : y = tmp
        End If
        Dim returnVal As Integer
        Try
            ' A failed cast or a missing subitem index is swallowed, leaving 0, so such items
            ' count as equal.
            returnVal = (String.Compare(CType(x, ListViewItem).SubItems(col).Text, CType(y, ListViewItem).SubItems(col).Text))
        Catch
        End Try
        Return returnVal
    End Function
End Class
