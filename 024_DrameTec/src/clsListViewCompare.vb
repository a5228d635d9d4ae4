''' <summary>
''' Orders ListView items by the text in one column. It compares the values as numbers when both
''' parse as numbers, otherwise as dates when both parse as dates, and otherwise as strings. The
''' column and the direction are fixed when the comparer is constructed. Descending order swaps the
''' operands instead of negating the result.
''' </summary>
Public Class clsListViewCompare
    Implements IComparer
    ' The column number to sort on.
    Private m_ColumnNumber As Integer

    ' The sort order.
    Private m_SortOrder As SortOrder

    ' Make a comparer.
    Public Sub New(ByVal column_number As Integer, _
        ByVal sort_order As SortOrder)
        m_ColumnNumber = column_number
        m_SortOrder = sort_order
    End Sub

    ' Compare the items in the appropriate column
    ' for objects x and y.
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
        Implements IComparer.Compare
        Dim item_x As ListViewItem = _
            DirectCast(x, ListViewItem)
        Dim item_y As ListViewItem = _
            DirectCast(y, ListViewItem)

        ' Get the sub-item values.
        Dim string_x As String
        ' An item with too few sub-items gets an empty string. An empty string is neither numeric
        ' nor a date, so it falls through to the string comparison and sorts before any non-empty
        ' text when ascending.
        If item_x.SubItems.Count <= m_ColumnNumber Then
            string_x = ""
        Else
            string_x = item_x.SubItems(m_ColumnNumber).Text
        End If

        Dim string_y As String
        If item_y.SubItems.Count <= m_ColumnNumber Then
            string_y = ""
        Else
            string_y = item_y.SubItems(m_ColumnNumber).Text
        End If

        ' Compare them.
        If (m_SortOrder = SortOrder.Ascending) Then
            ' For example, "9" and "10" compare as 9 < 10 here, whereas a string comparison would
            ' put "10" first.
            If IsNumeric(string_x) And IsNumeric(string_y) Then

                Return CDbl(string_x).CompareTo(CDbl(string_y))
            ElseIf IsDate(string_x) And IsDate(string_y) Then

                Return Date.Parse(string_x).CompareTo(Date.Parse(string_y))
            Else
                Return String.Compare(string_x, string_y)
            End If
        Else
            If IsNumeric(string_x) And IsNumeric(string_y) Then

                Return CDbl(string_y).CompareTo(CDbl(string_x))
            ElseIf IsDate(string_x) And IsDate(string_y) Then

                Return Date.Parse(string_y).CompareTo(Date.Parse(string_x))
            Else
                Return String.Compare(string_y, string_x)

            End If
        End If
    End Function
End Class
