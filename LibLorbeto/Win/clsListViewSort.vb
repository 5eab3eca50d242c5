Namespace Global.LibLorbetoWin
''' <summary>
''' Sorts ListView rows by the text of one column, ignoring case. Rows with equal text are ordered
''' by their Name, numerically where Names are numbers ("2" before "10"), so the order stays fixed
''' from one fill to the next.
''' </summary>
Public Class clsListViewSort
    Implements IComparer

    Public Column As Integer = 0

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim A As ListViewItem = x
        Dim B As ListViewItem = y
        Dim r As Integer = String.Compare(CellText(A), CellText(B), StringComparison.CurrentCultureIgnoreCase)

        If r = 0 Then r = Val(A.Name).CompareTo(Val(B.Name))
        If r = 0 Then r = String.CompareOrdinal(A.Name, B.Name)
        Return r
    End Function

    Private Function CellText(Item As ListViewItem) As String
        If Column < Item.SubItems.Count Then Return Item.SubItems(Column).Text
        Return ""
    End Function
End Class
End Namespace
