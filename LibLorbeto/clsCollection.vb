''' <summary>
''' A keyed collection that enumerates its items in the order they were added.
''' </summary>
Public Class clsCollection(Of T)
    Implements IEnumerable(Of T)

    Private colItems As New List(Of T)
    Private colKeys As New Dictionary(Of String, T)

    ''' <summary>
    ''' A key already in use throws, as Dictionary.Add does.
    ''' </summary>
    Public Sub Add(Item As T, Key As String)
        colKeys.Add(Key, Item)
        colItems.Add(Item)
    End Sub

    ''' <summary>
    ''' A missing key throws KeyNotFoundException.
    ''' </summary>
    Public Function ByKey(Key As String) As T
        Return colKeys(Key)
    End Function

    Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        Return colItems.GetEnumerator
    End Function

    Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
End Class
