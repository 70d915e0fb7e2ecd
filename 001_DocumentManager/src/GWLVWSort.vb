''' <summary>
''' Orders ListViewItems by the text of one sub-item column, with column 999 comparing state image
''' indexes instead. Compare uses the first test that fits both texts: numeric if both are numbers,
''' then dates if both parse as dates, and otherwise a culture-sensitive String.Compare. Descending
''' order swaps the operands in each case rather than negating the result.
''' </summary>
Public Class GWLVWSort
    Implements System.Collections.IComparer

    ' Which column to sort on.
    Private m_ColumnNumber As Integer

    ' The sort order.
    Private m_SortOrder As SortOrder

    ' Constructor.
    Public Sub New(ByVal column_number As Integer, ByVal sort_order As SortOrder)
        m_ColumnNumber = column_number
        m_SortOrder = sort_order
    End Sub
    '''''' Compare the items in the appropriate column
    '''''' for objects x and y.
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

        ' Get the objects as ListViewItems.
        Dim item_x As ListViewItem = DirectCast(x, ListViewItem)
        Dim item_y As ListViewItem = DirectCast(y, ListViewItem)

        ' Get the corresponding sub-item values.
        Dim string_x As String
        ' An item with fewer sub-items than the column number sorts as an empty string, for
        ' example column 3 on an item with two sub-items. This also covers column 999.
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
        If m_SortOrder = SortOrder.Ascending Then
            ' Column 999 is tested before any text test, so its empty strings are never compared.
            If m_ColumnNumber = 999 Then
                Return item_x.StateImageIndex.CompareTo(item_y.StateImageIndex)
            ElseIf IsNumeric(string_x) And IsNumeric(string_y) Then
                Return Val(string_x).CompareTo(Val(string_y))
            Else
                If IsDate(string_x) And IsDate(string_y) Then
                    Dim date_x As DateTime = DateTime.Parse(string_x)
                    Dim date_y As DateTime = DateTime.Parse(string_y)
                    Return date_x.CompareTo(date_y)
                Else
                    Return String.Compare(string_x, string_y)
                End If
            End If
        Else
            ' The descending branches mirror the ascending ones with x and y swapped.
            If m_ColumnNumber = 999 Then
                Return item_y.StateImageIndex.CompareTo(item_x.StateImageIndex)
            ElseIf IsNumeric(string_x) And IsNumeric(string_y) Then
                Return Val(string_y).CompareTo(Val(string_x))
            Else
                If IsDate(string_x) And IsDate(string_y) Then
                    Dim date_x As DateTime = DateTime.Parse(string_y)
                    Dim date_y As DateTime = DateTime.Parse(string_x)
                    Return date_x.CompareTo(date_y)
                Else
                    Return String.Compare(string_y, string_x)
                End If
            End If
        End If
    End Function

End Class
