''' <summary>
''' Modal dialog that lets the user pick a free appointment slot, either directly from the caller's
''' slot list or from a search over a date range, weekday and time window for one or more preparers.
''' ShowDialog stores the caller's list and preparer name, then the Load handler builds the time
''' combos, the preparer list and both list views, and fills the quick-view tab from the caller's
''' unoccupied slots. The Find button fills the second list from findNext.findNextAppt. Picking a
''' row in either list stores its hidden item number in ItemCountSelect and closes with OK.
''' ShowDialog then returns that number, and hands the search results back through its ByRef list
''' when the row came from the search tab.
''' </summary>
Public Class FrmFindAvailableAppt

    ''' <summary>
    ''' Slot list passed in by the caller; replaced by the search results when a search row is
    ''' chosen, and written back to the caller on OK.
    ''' </summary>
    Dim myItems As List(Of PreparerTimeSlots)
    ''' <summary>
    ''' Results of the latest Find, shown in lvwItemsFound.
    ''' </summary>
    Dim myItemsMainLV As List(Of PreparerTimeSlots) = New List(Of PreparerTimeSlots)
    Private iStart As Integer
    Private iRealStartCount As Integer
    Private iRealEndCount As Integer
    Private PrepName As String = ""
    ''' <summary>
    ''' Header of lvQuickView that currently carries the two-character sort marker; Nothing until
    ''' the first sort. It is kept apart from lvwItemsFound's header so each list toggles on its
    ''' own.
    ''' </summary>
    Private m_SortingColumn As ColumnHeader
    Private m_SortingColumn_ItemFound As ColumnHeader
    Private bOnLoad As Boolean
    Dim mainWindow As Form1
    ''' <summary>
    ''' Hidden item number of the chosen row, read from column ItemCountSelectColumn; index 4 is the
    ''' zero-width "Item Number" column in both list views.
    ''' </summary>
    Dim ItemCountSelect As Integer = 0
    Dim ItemCountSelectColumn As Integer = 4

    ''' <summary>
    ''' Parallel lists of the 96 quarter-hour times plus "none": one in 24-hour HH:mm form, one in
    ''' the culture's short time form, which is what the combo boxes show.
    ''' </summary>
    Dim mTimeIntervals As List(Of String) = New List(Of String)
    Dim mTimeIntervalsDisplay As List(Of String) = New List(Of String)

    ''' <summary>
    ''' pHnd must be the handle of a Form1, because Load reads its preparer combo and items file. On
    ''' OK the Integer ItemCountSelect is returned through the DialogResult type, so the caller
    ''' receives the chosen item number. On any other close it returns DialogResult.None, which is
    ''' 0, and the ByRef list is left as passed.
    ''' </summary>
    Public Overloads Function ShowDialog(ByRef items As List(Of PreparerTimeSlots), sPrepName As String, pHnd As IntPtr) As System.Windows.Forms.DialogResult
        Dim iResult As Integer = 0
        mainWindow = CType(Control.FromHandle(pHnd), Form1)

        bOnLoad = True

        myItems = items
        PrepName = sPrepName

        bOnLoad = False

        If MyBase.ShowDialog = Windows.Forms.DialogResult.OK Then
            iResult = ItemCountSelect

            ' Writes back myItems, which is the search result list if the row came from the Find
            ' tab and the caller's own list otherwise.
            items = myItems
            Return iResult
        Else
            Return Windows.Forms.DialogResult.None
        End If
    End Function


    ''' <summary>
    ''' Adds one quick-view row per unoccupied slot in the caller's list and skips occupied slots.
    ''' The five values passed line up with the five headers built in Load, ending with the item
    ''' count that lands in the hidden column.
    ''' </summary>
    Private Sub setTimeSlots()
        Dim oLvc As New ListViewComparer

        If myItems.Count > 0 Then
            For Each oItem As PreparerTimeSlots In myItems
                If oItem.Occupied = False Then

                    oLvc.ListViewMakeRow(lvQuickView, oItem.StartTime, _
                                         oItem.StartTime.ToShortTimeString, _
                                         oItem.Endtime.ToShortTimeString, _
                                         oItem.Preparer, _
                                         oItem.ItemCount)
                End If

            Next

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds lvwItemsFound from the last search, showing the date, the weekday name (dddd) and
    ''' the start time for each unoccupied slot, with the item count in the hidden last column.
    ''' </summary>
    Private Sub setTimeSlotsMain()
        Dim oLvc As New ListViewComparer

        lvwItemsFound.Items.Clear()

        If myItemsMainLV.Count > 0 Then
            For Each oItem As PreparerTimeSlots In myItemsMainLV
                If oItem.Occupied = False Then

                    oLvc.ListViewMakeRow(lvwItemsFound, oItem.StartTime, _
                                         oItem.StartTime.ToString("dddd"), _
                                         oItem.StartTime.ToShortTimeString, _
                                         oItem.Preparer, _
                                         oItem.ItemCount)

                End If
            Next
        Else

            ' The list was cleared above, so the message appears whenever the search returned an
            ' empty list. A non-empty result whose slots are all occupied leaves the list empty
            ' without a message.
            If lvwItemsFound.Items.Count <= 0 Then
                MsgBox("There are no available time slots for this search.", MsgBoxStyle.Exclamation, "MibeRex")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Escape closes with Cancel through the same path as the Exit button.
    ''' </summary>
    Private Sub FrmFindAvailableAppt_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode

            Case Keys.Escape
                btnExit_Click(sender, e)

        End Select
    End Sub


    Private Sub FrmFindAvailableAppt_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim oLvc As ListViewComparer = New ListViewComparer

        ' Steps from 00:00 to 23:45 inclusive in 15-minute steps, giving 96 entries per list; the
        ' date 1900-01-01 only carries the time.
        Dim dtStart As DateTime = New DateTime(1900, 1, 1, 0, 0, 0)
        Dim dtEnd As DateTime = New DateTime(1900, 1, 1, 23, 45, 0)
        Dim dtValue As DateTime = dtStart
        While dtValue <= dtEnd
            mTimeIntervals.Add(dtValue.ToString("HH:mm"))
            mTimeIntervalsDisplay.Add(dtValue.ToString("t"))
            dtValue = dtValue.AddMinutes(15)
        End While

        ' The trailing "none" entry means no bound; btnFind maps it to the start or end of the
        ' day.
        mTimeIntervals.Add("none")
        mTimeIntervalsDisplay.Add("none")

        cbIn1.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbOut1.Items.AddRange(mTimeIntervalsDisplay.ToArray)

        Dim lstPrepList As List(Of String) = New List(Of String)
        lstPrepList.Add("Any Preparer")

        ' A preparer is offered only if a file named after the trimmed name with a .dsh extension
        ' exists beside the main window's items file, e.g. " prep1 " needs prep1.dsh. "Any
        ' Preparer" is always listed first.
        For Each sPrep As Object In mainWindow.SelectedPrepCMB.Items
            Dim mUsrFileName As String = IO.Path.Combine(mainWindow.ItemsFile.DirectoryName, sPrep.ToString.Trim & ".dsh")

            If My.Computer.FileSystem.FileExists(mUsrFileName) Then
                lstPrepList.Add(sPrep.ToString)

            End If
        Next


        ' Default search end is tomorrow; any later change to BeginDateDTP resets this to the
        ' begin value.
        Me.EndDateDTP.Value = Today.AddDays(1)

        Me.PrepsLB.Items.AddRange(lstPrepList.Cast(Of String)().ToArray())

        Me.lblPrep.Text = Me.PrepName.ToUpper

        Me.lvwItemsFound.Items.Clear()
        oLvc.ListViewMakeColumnHeaders(lvwItemsFound, "Appointment Date", HorizontalAlignment.Left, _
                                                  "Day Of Week", HorizontalAlignment.Left, _
                                                  "Start Time", HorizontalAlignment.Left, _
                                                  "Preparer", HorizontalAlignment.Left, _
                                                  "Item Number", HorizontalAlignment.Left)
        ' Column 4 holds the item number that identifies the choice. Width 0 hides it, while the
        ' loop widens only columns 0 to 3 (Count - 2).
        Me.lvwItemsFound.Columns(ItemCountSelectColumn).Width = 0
        For i = 0 To Me.lvwItemsFound.Columns.Count - 2 Step 1
            Me.lvwItemsFound.Columns(i).Width = 129
        Next

        Me.lvQuickView.Items.Clear()
        oLvc.ListViewMakeColumnHeaders(lvQuickView, "Start Time", HorizontalAlignment.Left, _
                                                  "From", HorizontalAlignment.Left, _
                                                  "To", HorizontalAlignment.Left, _
                                                  "Preparer", HorizontalAlignment.Left, _
                                                  "Item Number", HorizontalAlignment.Left)
        Me.lvQuickView.Columns(ItemCountSelectColumn).Width = 0
        For i = 0 To Me.lvQuickView.Columns.Count - 2 Step 1
            Me.lvQuickView.Columns(i).Width = 128
        Next

        setTimeSlots()
        ' Initial sort is ascending on column 0, since no column has been sorted yet.
        SortlvwQuickView(0)
        bOnLoad = True

        ' Preselects the caller's preparer by exact text match on the lowercased name; if no entry
        ' matches, IndexOf gives -1 and nothing is selected.
        Me.PrepsLB.SelectedIndex = Me.PrepsLB.Items.IndexOf(PrepName.ToLower)

        bOnLoad = False
        Me.TabControl1.SelectedTab = Me.TabControl1.TabPages(0)
        TabControl1.TabPages(0).Focus()
    End Sub

    Private Sub TabPage1_Click(sender As System.Object, e As System.EventArgs) Handles TabPage1.Click

    End Sub

    Private Sub lvQuickView_ColumnClick(sender As System.Object, e As System.Windows.Forms.ColumnClickEventArgs) Handles lvQuickView.ColumnClick
        Call SortlvwQuickView(e.Column)
    End Sub

    ''' <summary>
    ''' Sorts the quick view by the clicked column. Clicking the column that is already ascending
    ''' switches it to descending; any other click, including on a descending column, sorts
    ''' ascending. The direction is read back from the header's "&gt; " prefix, so every marked
    ''' header must start with a two-character marker for Substring(2) to strip. Example: clicking
    ''' From gives "&gt; From", clicking it again gives "&lt; From", then clicking To restores
    ''' "From" and shows "&gt; To".
    ''' </summary>
    Private Sub SortlvwQuickView(iColumn As Integer)

        Dim new_sorting_column As ColumnHeader = _
            Me.lvQuickView.Columns(iColumn)

        ' Figure out the new sorting order. 
        Dim sort_order As System.Windows.Forms.SortOrder
        If m_SortingColumn Is Nothing Then
            ' New column. Sort ascending. 
            sort_order = Windows.Forms.SortOrder.Ascending
        Else
            ' See if this is the same column.
            If new_sorting_column.Equals(m_SortingColumn) Then
                ' Same column. Switch the sort order. 
                If m_SortingColumn.Text.StartsWith("> ") Then


                    sort_order = Windows.Forms.SortOrder.Descending

                Else
                    sort_order = Windows.Forms.SortOrder.Ascending
                End If
            Else
                ' New column. Sort ascending. 
                sort_order = Windows.Forms.SortOrder.Ascending
            End If

            ' Remove the old sort indicator. 
            m_SortingColumn.Text = _
                m_SortingColumn.Text.Substring(2)
        End If

        ' Display the new sort order.
        m_SortingColumn = new_sorting_column
        If sort_order = Windows.Forms.SortOrder.Ascending Then
            m_SortingColumn.Text = "> " & _
                m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " & _
                m_SortingColumn.Text
        End If

        ' Create a comparer.
        Me.lvQuickView.ListViewItemSorter = _
            New ListViewComparer(iColumn, sort_order)

        ' Sort.
        Me.lvQuickView.Sort()
    End Sub
    Private Sub lvwItemsFound_ColumnClick(sender As System.Object, e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwItemsFound.ColumnClick
        Call SortlvwItemsFound(e.Column)
    End Sub
    ''' <summary>
    ''' Same toggle as SortlvwQuickView, with its own header state. Because btnFind calls this with
    ''' column 0 after every search, a repeated search while column 0 is ascending sorts the new
    ''' results descending, and the next search ascending again.
    ''' </summary>
    Private Sub SortlvwItemsFound(iColumn As Integer)

        Dim new_sorting_column As ColumnHeader = _
                   Me.lvwItemsFound.Columns(iColumn)

        ' Figure out the new sorting order. 
        Dim sort_order As System.Windows.Forms.SortOrder
        If m_SortingColumn_ItemFound Is Nothing Then
            ' New column. Sort ascending. 
            sort_order = Windows.Forms.SortOrder.Ascending
        Else
            ' See if this is the same column.
            If new_sorting_column.Equals(m_SortingColumn_ItemFound) Then
                ' Same column. Switch the sort order. 
                If m_SortingColumn_ItemFound.Text.StartsWith("> ") Then


                    sort_order = Windows.Forms.SortOrder.Descending

                Else
                    sort_order = Windows.Forms.SortOrder.Ascending
                End If
            Else
                ' New column. Sort ascending. 
                sort_order = Windows.Forms.SortOrder.Ascending
            End If

            ' Remove the old sort indicator. 
            m_SortingColumn_ItemFound.Text = _
                m_SortingColumn_ItemFound.Text.Substring(2)
        End If

        ' Display the new sort order.
        m_SortingColumn_ItemFound = new_sorting_column
        If sort_order = Windows.Forms.SortOrder.Ascending Then
            m_SortingColumn_ItemFound.Text = "> " & _
                m_SortingColumn_ItemFound.Text
        Else
            m_SortingColumn_ItemFound.Text = "< " & _
                m_SortingColumn_ItemFound.Text
        End If

        ' Create a comparer.
        Me.lvwItemsFound.ListViewItemSorter = _
            New ListViewComparer(iColumn, sort_order)

        ' Sort.
        Me.lvwItemsFound.Sort()

    End Sub

    Private Sub btnExit_Click(sender As System.Object, e As System.EventArgs) Handles btnExit.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnFind_Click(sender As System.Object, e As System.EventArgs) Handles btnFind.Click
        ' The round trip through ToShortDateString drops the time of day, leaving midnight of the
        ' chosen dates.
        Dim dtBeginDate As Date = BeginDateDTP.Value.ToShortDateString
        Dim dtEndDate As Date = EndDateDTP.Value.ToShortDateString
        Dim bUseDayOfWeek As Boolean

        ' -1 when no weekday is chosen. It is passed as is, and ckDay decides whether weekday
        ' filtering is requested.
        Dim iDay As Integer = Me.cbDay.SelectedIndex

        Dim dtMinTimeStartFrom As DateTime
        Dim dtMinTimeStartTo As DateTime
        bUseDayOfWeek = False
        If Me.ckDay.Checked Then
            bUseDayOfWeek = True
        End If
        'Find Next Available Appointment

        If Me.cbIn1.SelectedItem IsNot Nothing Then
            ' The displayed short-time text is appended to a fixed date and parsed with CDate
            ' under the current culture. With no selection or "none", the window opens at
            ' 00:00:01.
            If Me.cbIn1.SelectedItem.tolower <> "none" Then
                dtMinTimeStartFrom = CDate("01/01/2014 " + (Me.cbIn1.SelectedItem))
            Else
                dtMinTimeStartFrom = CDate("01/01/2014 00:00:01")
            End If
        Else
            dtMinTimeStartFrom = CDate("01/01/2014 00:00:01")
        End If

        ' The upper bound defaults to 23:59:59 on the same fixed date, so with both combos unset
        ' the window spans the whole day.
        If Me.cbOut1.SelectedItem IsNot Nothing Then
            If Me.cbOut1.SelectedItem.tolower <> "none" Then
                dtMinTimeStartTo = CDate("01/01/2014 " + (Me.cbOut1.SelectedItem))
            Else
                dtMinTimeStartTo = CDate("01/01/2014 23:59:59")
            End If
        Else
            dtMinTimeStartTo = CDate("01/01/2014 23:59:59")
        End If
        If Me.PrepsLB.SelectedIndex = -1 Then
            MsgBox("Please select a preparer from 'Select Preparer' list.", vbInformation, "MibeRex")
        Else

            ' Every selected preparer goes into preparerList, while PrepName holds only the first
            ' selected item.
            Dim preparerList As List(Of String) = New List(Of String)
            For Each prep In Me.PrepsLB.SelectedItems
                preparerList.Add(prep.ToString())
            Next

            PrepName = Me.PrepsLB.SelectedItem

            Me.myItemsMainLV.Clear()
            myItemsMainLV = findNext.findNextAppt(False, False, bUseDayOfWeek, dtBeginDate, dtEndDate, dtMinTimeStartFrom, dtMinTimeStartTo, iDay, PrepName, preparerList)

            setTimeSlotsMain()
            SortlvwItemsFound(0)

        End If

    End Sub

    ''' <summary>
    ''' Each failed check shows a message and sets DialogResult to None, which keeps the modal
    ''' dialog open. With exactly one row selected, the hidden item number is parsed with Val, which
    ''' gives 0 for non-numeric text, and myItems is swapped for the search results so that
    ''' ShowDialog returns them. With more than one row selected, nothing happens.
    ''' </summary>
    Private Sub btnSelect_Click(sender As System.Object, e As System.EventArgs) Handles btnSelect.Click
        If Me.PrepsLB.SelectedItems.Count = 0 Then
            MsgBox("Please select a preparer.", vbExclamation, "MibeRex")
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf Me.lvwItemsFound.Items.Count = 0 Then
            MsgBox("Please select your search options and press the 'Find' button.", vbExclamation, "MibeRex")
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf Me.lvwItemsFound.SelectedItems.Count = 0 Then
            MsgBox("Please select an 'Appointment Date' from the list.", vbExclamation, "MibeRex")
            Me.DialogResult = Windows.Forms.DialogResult.None
        Else
            If Me.lvwItemsFound.SelectedItems.Count = 1 Then
                ItemCountSelect = Val(Me.lvwItemsFound.SelectedItems(0).SubItems(ItemCountSelectColumn).Text)
                myItems = myItemsMainLV

                Me.DialogResult = Windows.Forms.DialogResult.OK

                Me.Close()
            End If

        End If
    End Sub

    Private Sub cbPrep_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Quick-view choices close with OK but leave myItems as the caller's list, so ShowDialog hands
    ''' back the original list.
    ''' </summary>
    Private Sub lvQuickView_MouseDoubleClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lvQuickView.MouseDoubleClick
        If Me.lvQuickView.SelectedItems.Count = 1 Then
            ItemCountSelect = Val(Me.lvQuickView.SelectedItems(0).SubItems(ItemCountSelectColumn).Text)

            Me.DialogResult = Windows.Forms.DialogResult.OK

            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Same selection as a double-click, with a message when no row is selected.
    ''' </summary>
    Private Sub btnOkQuickList_Click(sender As System.Object, e As System.EventArgs) Handles btnOkQuickList.Click
        If Me.lvQuickView.SelectedItems.Count = 0 Then
            MsgBox("Please select a 'Start Time' from the list.", vbExclamation, "MibeRex")
            Me.DialogResult = Windows.Forms.DialogResult.None
        Else
            If Me.lvQuickView.SelectedItems.Count = 1 Then
                ItemCountSelect = Val(Me.lvQuickView.SelectedItems(0).SubItems(ItemCountSelectColumn).Text)

                Me.DialogResult = Windows.Forms.DialogResult.OK

                Me.Close()
            End If

        End If
    End Sub

    Private Sub btnExitQuickView_Click(sender As System.Object, e As System.EventArgs) Handles btnExitQuickView.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' A double-click on a search row skips btnSelect's preparer and empty-list checks but returns
    ''' the same way, with the search results.
    ''' </summary>
    Private Sub lvwItemsFound_MouseDoubleClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lvwItemsFound.MouseDoubleClick
        If Me.lvwItemsFound.SelectedItems.Count = 1 Then
            ItemCountSelect = Val(Me.lvwItemsFound.SelectedItems(0).SubItems(ItemCountSelectColumn).Text)
            myItems = myItemsMainLV

            Me.DialogResult = Windows.Forms.DialogResult.OK

            Me.Close()
        End If
    End Sub

    Private Sub Label5_Click(sender As System.Object, e As System.EventArgs) Handles Label5.Click

    End Sub

    ''' <summary>
    ''' Sets the end date equal to the begin date, including its time of day, whenever the begin
    ''' date changes. The user must move the end date afterwards to widen the range.
    ''' </summary>
    Private Sub BeginDateDTP_ValueChanged(sender As System.Object, e As System.EventArgs) Handles BeginDateDTP.ValueChanged
        Me.EndDateDTP.Value = CType(sender, DateTimePicker).Value
    End Sub

    Private Sub PrepsLB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PrepsLB.SelectedIndexChanged

    End Sub

    Private Sub lblPreparers_Click(sender As Object, e As EventArgs) Handles lblPreparers.Click

    End Sub
End Class
