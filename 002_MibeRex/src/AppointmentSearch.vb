' Lets the user search the main window's appointments by free text and a start date, lists
' matching items in a sortable list view, and opens or returns the chosen one. Typing in the
' search box runs a capped search, while the search button runs an uncapped one. Each match is
' written as a row whose hidden last column holds the record number. Alt+O stores that record
' number in recordReturned, and the open button and double-click use it to show the item's
' details.
Imports System.Windows.Forms
Imports System.Windows.Forms.Calendar

Public Class AppointmentSearch
    Dim mainWindow As Form1
    ''' <summary>
    ''' Stays -1 until a row's record number is read from the list by Alt+O, the open button or a
    ''' double-click.
    ''' </summary>
    Public recordReturned As Integer = -1
    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        Me.Close()
    End Sub

    Private Sub SearchBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchBTN.Click
        GoFind(True)
    End Sub

    ''' <summary>
    ''' When bAll is False the list stops early: c starts at 1 and rises before each check, so after
    ''' 24 rows c reaches 25 and the loop exits.
    ''' </summary>
    Private Sub GoFind(ByVal bAll As Boolean)
        'look through the calendar items to find those that meet the search criteria.
        Dim maxReturn As Integer = 25
        Dim c As Integer = 1
        ' A blank or all-space search term only empties the list and searches nothing.
        If Me.SearchTermTXT.Text.Trim = "" Then
            Me.lvwItemsFound.Items.Clear()
            Exit Sub
        End If

        lvwItemsFound.Items.Clear()
        For Each x As CalendarItem In mainWindow.items.FindAll(AddressOf SearchItem)
            Dim d As Date = x.StartDate
            ' Both dates go through a short-date string, which drops the time, so an appointment
            ' later on the same day as the picker's date still counts as on or after it.
            If CDate(d.ToShortDateString) >= CDate(AfterDTP.Value.ToShortDateString) Then
                If x.deleted = False Then
                    ' A private item is shown only when the logged user matches its preparer,
                    ' ignoring case.
                    If x.privateFlag And Not (mainWindow.loggedUser.ToLower = x.preparer.ToLower) Then
                        'skip
                    Else
                        c += 1
                        Dim l As ListViewItem
                        l = lvwItemsFound.Items.Add(CStr(x.StartDate))
                        l.SubItems.Add(x.AllNames)
                        l.SubItems.Add(x.sSN)
                        l.SubItems.Add(x.preparer)
                        l.SubItems.Add(x.StartDate.ToShortTimeString)
                        ' The record number goes in column 5, which is hidden, and the open
                        ' actions read it back from there.
                        l.SubItems.Add(x.recordNumber.ToString)
                        If c >= maxReturn And Not bAll Then
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Splits the term on single spaces and fails as soon as any word is not found in the item's
    ''' search text, ignoring case. With "ann smith", both "ann" and "smith" must appear. Empty
    ''' words from doubled spaces always match, because InStr finds an empty string at position 1.
    ''' </summary>
    Private Function SearchItem(ByVal ci As CalendarItem) As Boolean
        'each word must be found somewhere in the appointment
        Dim s As String = SearchTermTXT.Text
        Dim searchString As String = ci.ToSearchString
        Dim searchTerms() As String = s.Split(" "c)
        For Each s1 As String In searchTerms
            If InStr(ci.ToSearchString().ToLower, s1.ToLower) = 0 Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Sub New(ByVal hwnd As IntPtr)

        ' This call is required by the designer.
        InitializeComponent()

        ' Turns the caller's window handle back into its Form1, which supplies the items, the
        ' logged user and the handle passed on to ApptDetail.
        mainWindow = CType(Control.FromHandle(hwnd), Form1)
        ' Add any initialization after the InitializeComponent() call.
        Me.Text = "MibeRex - Scheduler Search"

    End Sub


    Private Sub AppointmentSearch_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub AppointmentSearch_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Ctrl+Esc closes the form. The Alt shortcuts search (S), close (C) and open the selection
        ' (O).
        If e.Control AndAlso e.KeyCode = Keys.Escape Then
            Me.Close()
            e.Handled = False
        End If
        If e.KeyCode = Keys.S And e.Alt Then
            SearchTermTXT.Focus()
            SearchBTN_Click(sender, e)
        End If
        If e.KeyCode = Keys.C And e.Alt Then
            Me.Close()
        End If
        If e.KeyCode = Keys.O And e.Alt Then
            If lvwItemsFound.SelectedItems.Count = 1 Then
                ' Val gives 0 for text that is not a number, so a damaged cell yields record 0
                ' rather than an error.
                Me.recordReturned = CInt(Val(lvwItemsFound.SelectedItems(0).SubItems(RecordNumberColumn).Text))
                Me.Close()
            Else
                MsgBox("Please select an appointment.", MsgBoxStyle.Exclamation, "Select an Appointment")
                lvwItemsFound.Focus()
            End If
        End If

    End Sub

    Private m_SortingColumn As ColumnHeader
    ''' <summary>
    ''' Must match the position of "Record Number" among the headers built in the Load handler.
    ''' </summary>
    Private RecordNumberColumn As Integer = 5

    Private Sub AppointmentSearch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    'set columns

        Dim lvwComparer As New ListViewComparer()

        Me.lvwItemsFound.Items.Clear()

        lvwComparer.ListViewMakeColumnHeaders(lvwItemsFound, _
          "Date", HorizontalAlignment.Left, _
          "Name", HorizontalAlignment.Left, _
          "ID Number", HorizontalAlignment.Left, _
          "Prep Name", HorizontalAlignment.Left, _
          "Start Time", HorizontalAlignment.Right, _
          "Record Number", HorizontalAlignment.Left)

        ' Column 5 is set to zero width first. The loop stops at Count-2, so it widens every other
        ' column and leaves the record column hidden.
        lvwItemsFound.Columns(5).Width = 0
        For c As Integer = 0 To lvwItemsFound.Columns.Count - 2
            lvwItemsFound.Columns(c).Width = 97
        Next

    End Sub

    Private Sub OpenBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenBTN.Click
        If lvwItemsFound.SelectedItems.Count = 1 Then
            recordReturned = CInt(Val(lvwItemsFound.SelectedItems(0).SubItems(RecordNumberColumn).Text))
            If recordReturned >= 0 Then
                ' The record number is used directly as an index into mainWindow.items.
                Dim ci As New ApptDetail(mainWindow.items(recordReturned), mainWindow.Handle)
                ci.ShowDialog()
            End If
        Else
            MsgBox("Please select an appointment.", MsgBoxStyle.Exclamation, "Select an Appointment")
            Me.lvwItemsFound.Focus()
        End If
    End Sub

    Private Sub lvwItemsFound_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwItemsFound.ColumnClick
        ' Get the new sorting column. 
        Dim new_sorting_column As ColumnHeader = lvwItemsFound.Columns(e.Column)

        ' Figure out the new sorting order. 
        Dim sort_order As System.Windows.Forms.SortOrder

        ' A column's header text begins with "> " while it is sorted ascending. Clicking that same
        ' column again switches to descending, and any other click sorts ascending.
        If m_SortingColumn Is Nothing Then
            sort_order = SortOrder.Ascending
        ElseIf new_sorting_column.Equals(m_SortingColumn) Then
            ' See if this is the same column.
            If m_SortingColumn.Text.StartsWith("> ") Then
                sort_order = SortOrder.Descending
            Else
                sort_order = SortOrder.Ascending
            End If
        Else
            sort_order = SortOrder.Ascending
        End If

        ' Remove the old sort indicator. 
        If m_SortingColumn IsNot Nothing Then
            ' Strips the two-character "> " or "< " marker before another marker is added, so
            ' markers do not pile up.
            m_SortingColumn.Text = _
                m_SortingColumn.Text.Substring(2)
        End If

        ' Display the new sort order. 
        m_SortingColumn = new_sorting_column
        If sort_order = SortOrder.Ascending Then
            m_SortingColumn.Text = "> " & m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " & m_SortingColumn.Text
        End If

        ' Create a comparer. 
        lvwItemsFound.ListViewItemSorter = _
            New ListViewComparer(e.Column, sort_order)

        ' Sort. 
        lvwItemsFound.Sort()
    End Sub

    Private Sub AfterDTP_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AfterDTP.ValueChanged

    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub

    Private Sub SearchTermTXT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SearchTermTXT.KeyPress

    End Sub

    Private Sub SearchTermTXT_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SearchTermTXT.KeyUp

    End Sub

    Private Sub lvwItemsFound_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwItemsFound.DoubleClick
        If lvwItemsFound.SelectedItems.Count = 1 Then
            recordReturned = CInt(Val(lvwItemsFound.SelectedItems(0).SubItems(RecordNumberColumn).Text))
            If recordReturned >= 0 Then
                Dim ci As New ApptDetail(mainWindow.items(recordReturned), mainWindow.Handle)
                ci.ShowDialog()
            End If
        End If
    End Sub

    Private Sub SearchTermTXT_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchTermTXT.TextChanged
        ' Each keystroke reruns the search in its capped form (at most 24 rows).
        GoFind(False)
    End Sub

    ''' <summary>
    ''' Sets any name part that is Nothing on the item itself to "", then joins the trimmed,
    ''' non-empty parts with spaces. For example, "Ann", "" and "Acme" give "Ann Acme". If only the
    ''' last name "Lee" is set, the result is " Lee", with a leading space.
    ''' </summary>
    Private Function SetCombinedName(ByVal ci As CalendarItem) As String
        SetCombinedName = ""
        If IsNothing(ci.firstName) Then ci.firstName = ""
        If IsNothing(ci.lastName) Then ci.lastName = ""
        If IsNothing(ci.companyName) Then ci.companyName = ""
        If ci.firstName.Trim <> "" Then SetCombinedName = CStr(ci.firstName.Trim.Trim)
        If ci.lastName.Trim <> "" Then SetCombinedName &= " " & CStr(ci.lastName.Trim)
        If ci.companyName.Trim <> "" Then SetCombinedName &= " " & CStr(ci.companyName.Trim)
    End Function

End Class
