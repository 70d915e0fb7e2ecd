''' <summary>
''' Sorts a ListView on one column (dates, then numbers, then text) and builds its columns and rows.
''' </summary>
Public Class ListViewComparer
    Implements IComparer

    Private ReadOnly column As Integer
    Private ReadOnly order As SortOrder = SortOrder.Ascending

    Public Sub New()
    End Sub

    Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
        Me.column = column
        Me.order = order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim a = CellText(CType(x, ListViewItem)), b = CellText(CType(y, ListViewItem))
        Dim result As Integer
        Dim da, db As Date, na, nb As Double
        If Date.TryParse(a, da) AndAlso Date.TryParse(b, db) Then
            result = da.CompareTo(db)
        ElseIf Double.TryParse(a, na) AndAlso Double.TryParse(b, nb) Then
            result = na.CompareTo(nb)
        Else
            result = String.Compare(a, b, StringComparison.CurrentCultureIgnoreCase)
        End If
        Return If(order = SortOrder.Descending, -result, result)
    End Function

    Private Function CellText(ByVal item As ListViewItem) As String
        Return If(column < item.SubItems.Count, item.SubItems(column).Text, "")
    End Function

    ''' <summary>Clears the list and adds one column per (header text, alignment) pair.</summary>
    Public Sub ListViewMakeColumnHeaders(ByVal lvw As ListView, ByVal ParamArray headerInfo() As Object)
        lvw.Columns.Clear()
        For i As Integer = 0 To headerInfo.Length - 2 Step 2
            lvw.Columns.Add(CStr(headerInfo(i)), -2, CType(headerInfo(i + 1), HorizontalAlignment))
        Next
    End Sub

    ''' <summary>Adds a row: the first value is the item's text, the rest its subitems.</summary>
    Public Sub ListViewMakeRow(ByVal lvw As ListView, ByVal ParamArray values() As Object)
        Dim item As New ListViewItem(Convert.ToString(values(0)))
        For i As Integer = 1 To values.Length - 1
            item.SubItems.Add(Convert.ToString(values(i)))
        Next
        lvw.Items.Add(item)
    End Sub
End Class
