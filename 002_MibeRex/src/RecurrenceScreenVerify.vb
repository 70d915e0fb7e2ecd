' Shows a dialog listing the recurrence dates of a calendar appointment, one row per date with its
' weekday, start time and preparer, so the user can confirm them. The ShowDialog overload must be
' called first, because it stores the dates and preparer that the Load handler reads to build the
' rows. Clicking a column header sorts the list by that column and marks the header with a
' direction prefix. The prefix on the header is the only record of the current sort direction.
Imports System.Windows.Forms.Calendar


Public Class RecurrenceScreenVerify

    Dim CalItem As CalendarItem
    Dim PrepName As String = ""
    Dim StartDate As Date
    ''' <summary>
    ''' Header currently carrying the "&gt; " or "&lt; " prefix; Nothing until the first column
    ''' click.
    ''' </summary>
    Dim m_SortingColumn As ColumnHeader
    Dim recurDates As List(Of Date)

    ''' <summary>
    ''' Returns OK only when the user confirms, copying StartDate back through the ByRef parameter;
    ''' any other close returns None rather than Cancel.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal calI As CalendarItem, ByVal sPrepName As String, ByRef sStartDate As Date, ByVal ViewOnly As Boolean, ByVal recurDatesIn As List(Of Date)) As System.Windows.Forms.DialogResult
        CalItem = calI
        PrepName = sPrepName
        StartDate = sStartDate
        recurDates = recurDatesIn

        ' In view-only mode only one button remains, so any close still reports OK through OKBTN.
        If ViewOnly Then
            OKBTN.Text = "Ok"
            CancelBTN.Visible = False
        End If


        If Me.ShowDialog = Windows.Forms.DialogResult.OK Then
            sStartDate = StartDate
            Return System.Windows.Forms.DialogResult.OK
        End If
        Return System.Windows.Forms.DialogResult.None
    End Function

    Private Sub RecurrenceScreenVerify_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lvMaker As New ListViewComparer
        lvQuickView.Items.Clear()
        lvMaker.ListViewMakeColumnHeaders(lvQuickView, "Appointment Date", HorizontalAlignment.Left, "Day Of Week", HorizontalAlignment.Left, "Start Time", HorizontalAlignment.Left, "Preparer", HorizontalAlignment.Left)
        For i As Integer = 0 To lvQuickView.Columns.Count - 1 Step 1
            lvQuickView.Columns(i).Width = 105
        Next

        ' Rows are added in chronological order, whatever order the caller's list uses.
        For Each tempDate In From t In recurDates Order By t Ascending
            lvMaker.ListViewMakeRow(lvQuickView, tempDate.ToShortDateString(), tempDate.ToString("dddd"), tempDate.ToShortTimeString(), PrepName)
        Next
    End Sub

    Private Sub lvQuickView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvQuickView.ColumnClick
        Dim new_sorting_column As ColumnHeader = lvQuickView.Columns(e.Column)

        Dim sort_order As System.Windows.Forms.SortOrder
        ' The first click sorts ascending, and there is no old prefix to strip.
        If m_SortingColumn Is Nothing Then
            sort_order = Windows.Forms.SortOrder.Ascending
        Else
            ' See if this is the same column.
            If new_sorting_column.Equals(m_SortingColumn) Then
                ' Same column. Switch the sort order.
                If m_SortingColumn.Text.StartsWith("> ") Then
                    ' A header showing "> " was ascending, so a second click flips it: "> Start
                    ' Time" becomes "< Start Time".
                    sort_order = Windows.Forms.SortOrder.Descending
                Else
                    sort_order = Windows.Forms.SortOrder.Ascending
                End If
            Else
                ' New column. Sort ascending.
                sort_order = Windows.Forms.SortOrder.Ascending
            End If

            ' Remove the old sort indicator.
            m_SortingColumn.Text = m_SortingColumn.Text.Substring(2)
        End If

        ' Display the new sort order.
        m_SortingColumn = new_sorting_column
        ' The two-character prefix written here is what the next click strips with Substring(2).
        If sort_order = Windows.Forms.SortOrder.Ascending Then
            m_SortingColumn.Text = "> " & m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " & m_SortingColumn.Text
        End If

        ' Create a comparer.
        lvQuickView.ListViewItemSorter = New ListViewComparer(e.Column, sort_order)

        ' Sort.
        lvQuickView.Sort()

    End Sub

    Private Sub OKBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBTN.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
