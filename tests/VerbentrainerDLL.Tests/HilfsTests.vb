''' <summary>
''' Checks two helpers: NurEinLeer collapses runs of spaces and trims them away, and
''' ListViewItemComparer sorts rows by one column in either direction.
''' </summary>
Public Class HilfsTests
    <Fact>
    Public Sub NurEinLeerLässtZwischenWörternEinLeerzeichen()
        Assert.Equal("a b c", NurEinLeer("  a   b c  "))
        ' Tabs are kept as they are; only spaces collapse.
        Assert.Equal("a" & vbTab & vbTab & "b", NurEinLeer("a" & vbTab & vbTab & "b"))
        Assert.Equal("", NurEinLeer("   "))
    End Sub

    <Fact>
    Public Sub ListViewItemComparerSortiertNachSpalteInBeideRichtungen()
        Dim Liste As New ListView With {.View = View.Details}
        Liste.CreateControl()
        For Each Zeile As String() In {({"1", "b"}), ({"2", "c"}), ({"3", "a"})}
            Liste.Items.Add(New ListViewItem(Zeile))
        Next
        Liste.ListViewItemSorter = New ListViewItemComparer(1, SortOrder.Ascending)
        Liste.Sort()
        ' Column 1 holds b, c, a, so ascending order gives rows 3, 1, 2.
        Assert.Equal({"3", "1", "2"}, Liste.Items.Cast(Of ListViewItem).Select(Function(Item) Item.Text).ToArray())
        Liste.ListViewItemSorter = New ListViewItemComparer(1, SortOrder.Descending)
        Liste.Sort()
        Assert.Equal({"2", "1", "3"}, Liste.Items.Cast(Of ListViewItem).Select(Function(Item) Item.Text).ToArray())
    End Sub
End Class
