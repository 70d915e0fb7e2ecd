' Drives a preparer schedule editor form. It keeps the form in sf, builds the list of quarter-hour
' time choices, sets up two grids (a fixed seven-day regular schedule and an open list of dated
' detail schedules), loads them from the logged-in preparer's .dsh file and writes them back.
' Setup must run first so PrepScheduleFile is set. The load handler then fills the time lists,
' adds columns and weekday rows, and only then calls ReadSchedule, which writes into those rows.
' On OK, SaveSchedule turns each grid row into a PrepSchedule record, checks it with
' ValidateEntry, and writes the records through FileHelpers only if every row passes.
Imports System.Windows.Forms
Imports DocumentFormat.OpenXml.Drawing.Diagrams
Imports FileHelpers

Module PrepScheduleSetup
    ''' <summary>
    ''' Quarter-hour times in 24-hour "HH:mm" form plus "none", filled in step with
    ''' mTimeIntervalsDisplay; only the display list is bound to grid columns.
    ''' </summary>
    Private mTimeIntervals As New List(Of String)
    ''' <summary>
    ''' The same times in the current culture's short-time format. This list is the item source of
    ''' every time column, so any cell value written by code must be text found in this list.
    ''' </summary>
    Private mTimeIntervalsDisplay As New List(Of String)
    ''' <summary>
    ''' The open schedule form. Every grid, label and Close call in this module goes through it, so
    ''' it must be assigned before the load handler runs.
    ''' </summary>
    Public sf As FrmScheduleSetup
    ''' <summary>
    ''' Full path of the schedule file that ReadSchedule reads and SaveSchedule overwrites; it is
    ''' unset until Setup runs.
    ''' </summary>
    Dim PrepScheduleFile As String

    ''' <summary>
    ''' Sets the path of the logged-in preparer's schedule file.
    ''' </summary>
    Public Sub Setup(ByVal pHnd As IntPtr)
        ' The path is schedDir joined directly to the user name with a .dsh extension, so schedDir
        ' must already end in a separator; a user "abc" gives schedDir & "abc.dsh".
        PrepScheduleFile = findNext.mainWindow.schedDir & findNext.mainWindow.loggedUser & ".dsh"

    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub SelectedPrepCMB_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Order matters here: the time lists must be filled before the grids bind them, and the grids
    ''' need their columns and weekday rows before ReadSchedule writes saved times into them.
    ''' </summary>
    Private Sub FrmScheduleSetupLoad(sender As Object, e As EventArgs)

        ' Only the time of day is used; the fixed 1900-01-01 date is a base so the loop runs from
        ' 00:00 through 23:45.
        Dim startTime = New DateTime(1900, 1, 1, 0, 0, 0)
        Dim endTime = New DateTime(1900, 1, 1, 23, 45, 0)
        Dim curTime = startTime
        ' The lists live at module level, so clearing them first keeps them from doubling if the
        ' form is loaded again.
        mTimeIntervals.Clear()
        mTimeIntervalsDisplay.Clear()
        ' Steps of 15 minutes from 00:00 to 23:45 inclusive give 96 entries; with "none" added,
        ' each list holds 97.
        While curTime <= endTime
            mTimeIntervals.Add(curTime.ToString("HH:mm"))
            mTimeIntervalsDisplay.Add(curTime.ToString("t"))
            curTime = curTime.AddMinutes(15)
        End While
        ' The "none" item lets a user clear a chosen time; SaveSchedule turns it back into
        ' Nothing.
        mTimeIntervals.Add("none")
        mTimeIntervalsDisplay.Add("none")

        InitDataGridStandard()
        InitDataGridDetail()
        ReadSchedule()

        sf.lblPrepSelected.Text = "Schedule for Preparer: " & findNext.mainWindow.loggedUser.ToUpper()

    End Sub

    ''' <summary>
    ''' Builds the regular schedule grid: a read-only day column plus four in/out combo column
    ''' pairs, and exactly seven rows, Monday through Sunday. ReadSchedule maps day number Day to
    ''' row Day - 1, so Monday must stay first.
    ''' </summary>
    Public Sub InitDataGridStandard()


        Dim colWidthTimes As Integer = 78

        Dim colDayOfWeek As New DataGridViewTextBoxColumn
        Dim colInTime1 As New DataGridViewComboBoxColumn(), colOutTime1 As New DataGridViewComboBoxColumn()
        Dim colInTime2 As New DataGridViewComboBoxColumn(), colOutTime2 As New DataGridViewComboBoxColumn()
        Dim colInTime3 As New DataGridViewComboBoxColumn(), colOutTime3 As New DataGridViewComboBoxColumn()
        Dim colInTime4 As New DataGridViewComboBoxColumn(), colOutTime4 As New DataGridViewComboBoxColumn()

        ' All eight time columns share one list instance as their item source.
        colInTime1.DataSource = mTimeIntervalsDisplay : colOutTime1.DataSource = mTimeIntervalsDisplay
        colInTime2.DataSource = mTimeIntervalsDisplay : colOutTime2.DataSource = mTimeIntervalsDisplay
        colInTime3.DataSource = mTimeIntervalsDisplay : colOutTime3.DataSource = mTimeIntervalsDisplay
        colInTime4.DataSource = mTimeIntervalsDisplay : colOutTime4.DataSource = mTimeIntervalsDisplay

        With sf.dgPrepStandard
            .Columns.Add(colDayOfWeek)
            .Columns.Add(colInTime1) : .Columns.Add(colOutTime1)
            .Columns.Add(colInTime2) : .Columns.Add(colOutTime2)
            .Columns.Add(colInTime3) : .Columns.Add(colOutTime3)
            .Columns.Add(colInTime4) : .Columns.Add(colOutTime4)

            .DefaultCellStyle.SelectionBackColor = Color.Yellow
            .DefaultCellStyle.SelectionForeColor = Color.Blue
            .RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty

            ' Positions 1-8 are fixed pairs, with the in time at the odd index and the out time at
            ' the next one. SaveSchedule, ValidateEntry and ReadSchedule all address cells by
            ' these indexes, not by name.
            .Columns(0).Name = "Day Of Week"
            .Columns(1).Name = "In Time(1)"
            .Columns(2).Name = "Out Time(1)"
            .Columns(3).Name = "In Time(2)"
            .Columns(4).Name = "Out Time(2)"
            .Columns(5).Name = "In Time(3)"
            .Columns(6).Name = "Out Time(3)"
            .Columns(7).Name = "In Time(4)"
            .Columns(8).Name = "Out Time(4)"

            .Columns(0).Width = 99
            .Columns(1).Width = colWidthTimes
            .Columns(2).Width = colWidthTimes
            .Columns(3).Width = colWidthTimes
            .Columns(4).Width = colWidthTimes
            .Columns(5).Width = colWidthTimes
            .Columns(6).Width = colWidthTimes
            .Columns(7).Width = colWidthTimes
            .Columns(8).Width = colWidthTimes

            ' Day names are set by code rather than chosen, so the first column is locked.
            .Columns(0).ReadOnly = True

            ' 20131024 add the day of week here
            Dim rowIndex As Integer
            .RowHeadersWidth = 20

            ' Each row is inserted at the current end and then filled through index RowCount - 1,
            ' so the rows land in the order written below.
            .Rows.Insert(.RowCount)
            rowIndex = .RowCount - 1
            .Rows(rowIndex).Cells(0).Value = "Monday"
            .Update()
            .Rows.Insert(.RowCount)
            rowIndex = .RowCount - 1
            .Rows(rowIndex).Cells(0).Value = "Tuesday"
            .Update()
            .Rows.Insert(.RowCount)
            rowIndex = .RowCount - 1
            .Rows(rowIndex).Cells(0).Value = "Wednesday"
            .Update()
            .Rows.Insert(.RowCount)
            rowIndex = .RowCount - 1
            .Rows(rowIndex).Cells(0).Value = "Thursday"
            .Update()
            .Rows.Insert(.RowCount)
            rowIndex = .RowCount - 1
            .Rows(rowIndex).Cells(0).Value = "Friday"
            .Update()
            .Rows.Insert(.RowCount)
            rowIndex = .RowCount - 1
            .Rows(rowIndex).Cells(0).Value = "Saturday"
            .Update()
            .Rows.Insert(.RowCount)
            rowIndex = .RowCount - 1
            .Rows(rowIndex).Cells(0).Value = "Sunday"
            .Update()

        End With



    End Sub

    ''' <summary>
    ''' Builds the detail grid with the same eight time columns but a CalendarColumn for the date
    ''' and no rows. Rows come from ReadSchedule or AddClick.
    ''' </summary>
    Public Sub InitDataGridDetail()


        Dim colWidthTimes As Integer = 73

        Dim colDate As New CalendarColumn()
        Dim colInTime1 As New DataGridViewComboBoxColumn(), colOutTime1 As New DataGridViewComboBoxColumn()
        Dim colInTime2 As New DataGridViewComboBoxColumn(), colOutTime2 As New DataGridViewComboBoxColumn()
        Dim colInTime3 As New DataGridViewComboBoxColumn(), colOutTime3 As New DataGridViewComboBoxColumn()
        Dim colInTime4 As New DataGridViewComboBoxColumn(), colOutTime4 As New DataGridViewComboBoxColumn()


        colInTime1.DataSource = mTimeIntervalsDisplay : colOutTime1.DataSource = mTimeIntervalsDisplay
        colInTime2.DataSource = mTimeIntervalsDisplay : colOutTime2.DataSource = mTimeIntervalsDisplay
        colInTime3.DataSource = mTimeIntervalsDisplay : colOutTime3.DataSource = mTimeIntervalsDisplay
        colInTime4.DataSource = mTimeIntervalsDisplay : colOutTime4.DataSource = mTimeIntervalsDisplay

        With sf.dgPrepDetail
            .Columns.Add(colDate)
            .Columns.Add(colInTime1) : .Columns.Add(colOutTime1)
            .Columns.Add(colInTime2) : .Columns.Add(colOutTime2)
            .Columns.Add(colInTime3) : .Columns.Add(colOutTime3)
            .Columns.Add(colInTime4) : .Columns.Add(colOutTime4)

            .DefaultCellStyle.SelectionBackColor = Color.Yellow
            .DefaultCellStyle.SelectionForeColor = Color.Blue
            .RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty

            .Columns(0).Name = "Date "
            .Columns(1).Name = "In Time(1)"
            .Columns(2).Name = "Out Time(1)"
            .Columns(3).Name = "In Time(2)"
            .Columns(4).Name = "Out Time(2)"
            .Columns(5).Name = "In Time(3)"
            .Columns(6).Name = "Out Time(3)"
            .Columns(7).Name = "In Time(4)"
            .Columns(8).Name = "Out Time(4)"

            .Columns(0).Width = 108
            .Columns(1).Width = colWidthTimes
            .Columns(2).Width = colWidthTimes
            .Columns(3).Width = colWidthTimes
            .Columns(4).Width = colWidthTimes
            .Columns(5).Width = colWidthTimes
            .Columns(6).Width = colWidthTimes
            .Columns(7).Width = colWidthTimes
            .Columns(8).Width = colWidthTimes
            .RowHeadersWidth = 20

        End With

    End Sub

    ''' <summary>
    ''' Appends a detail row stamped with the current date and time, then selects it and moves the
    ''' current cell to its date so the user can edit it at once.
    ''' </summary>
    Private Sub AddClick(sender As Object, e As EventArgs)

        Dim rowIndex As Integer
        With sf.dgPrepDetail
            .Rows.Insert(.RowCount)
            rowIndex = .RowCount - 1
            .Rows(rowIndex).Cells(0).Value = DateTime.Now()
            .Update()
            .Rows(rowIndex).Selected = True
            .CurrentCell = .Rows(rowIndex).Cells(0)
        End With


    End Sub

    ''' <summary>
    ''' Asks for confirmation once for each selected detail row and removes the row on Yes; with
    ''' nothing selected it only shows a notice.
    ''' </summary>
    Private Sub DeleteClick(sender As Object, e As EventArgs)


        Dim grRow As DataGridViewRow = New DataGridViewRow
        Dim rowIndex As Integer
        Dim selectedRowCount As Integer = sf.dgPrepDetail.Rows.GetRowCount(DataGridViewElementStates.Selected)

        If selectedRowCount > 0 Then
            Dim sMsg As New System.Text.StringBuilder
            Dim sDate, sOccurs As String

            ' Runs from the last selected entry back to the first, so removing SelectedRows(i)
            ' leaves entries 0 to i-1 in place for the later turns.
            For i As Integer = selectedRowCount - 1 To 0 Step -1
                sMsg.Clear()
                sMsg.Append("Delete This Detail Schedule Day: ")
                ' Both this value and the bracketed value below come from column 0, so the message
                ' shows the date cell twice.
                sDate = sf.dgPrepDetail.Rows(sf.dgPrepDetail.SelectedRows(i).Index).Cells(0).Value
                sMsg.Append(sDate)
                sMsg.Append(Environment.NewLine)
                sMsg.Append(" (")

                sOccurs = sf.dgPrepDetail.Rows(sf.dgPrepDetail.SelectedRows(i).Index).Cells(0).Value
                sMsg.Append(sOccurs)
                sMsg.Append(" )")

                Dim response As Integer = MessageBox.Show(sMsg.ToString(), "Delete a Date", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning)

                ' Answering No ends the whole loop. Rows not yet asked about are kept, and rows
                ' already removed stay removed.
                If response = vbCancel OrElse response = vbNo Then
                    Exit Sub
                ElseIf response = vbYes Then
                    rowIndex = sf.dgPrepDetail.SelectedRows(i).Index
                    grRow = sf.dgPrepDetail.Rows(rowIndex)
                    sf.dgPrepDetail.Rows.Remove(grRow)
                End If
            Next

        Else
            MessageBox.Show("Please select a row (Date) to delete!", "Belritec Preparer Schedule", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

        End If

    End Sub

    ''' <summary>
    ''' The form closes only when SaveSchedule returns True; after a validation failure it stays
    ''' open with the failing row highlighted.
    ''' </summary>
    Private Sub OkClick(sender As Object, e As EventArgs)
        If SaveSchedule() Then
            sf.Close()
        End If

    End Sub

    ''' <summary>
    ''' Turns every row of both grids into a PrepSchedule record, regular rows first and then detail
    ''' rows, and writes the whole list at once. The first row that fails ValidateEntry shows its
    ''' message and returns False before anything is written.
    ''' </summary>
    Private Function SaveSchedule() As Boolean

        Dim bRet As Boolean = True
        Dim vFile As New FileHelperEngine(GetType(PrepSchedule))
        Dim schedSetting As PrepSchedule
        Dim vSettings As New List(Of PrepSchedule)()
        Dim sErrorMessage As String = ""

        ' In the regular grid, column 0 holds the weekday name, and that name goes into theDate.
        For paraNum As Integer = 0 To sf.dgPrepStandard.RowCount - 1
            Dim dgridRow As DataGridViewRow = sf.dgPrepStandard.Rows(paraNum)
            schedSetting = New PrepSchedule()
            For itemNum As Integer = 0 To sf.dgPrepStandard.ColumnCount - 1
                ' The cell's Object value is converted to String here; in the detail grid this
                ' turns the date cell into text.
                Dim s As String = sf.dgPrepStandard.Rows(paraNum).Cells(itemNum).Value
                If Not s Is Nothing Then
                    ' "none" is compared without regard to case and written back to the cell as
                    ' Nothing. ValidateEntry reads the row's cells, not the record, so a "none"
                    ' left in place would count as an entered time.
                    If s.ToLower = "none" Then
                        s = Nothing
                        sf.dgPrepStandard.Rows(paraNum).Cells(itemNum).Value = s
                    End If
                End If
                ' Each cell index maps straight to a record field: 0 is the date, then the in/out
                ' pairs are 1-2, 3-4, 5-6 and 7-8.
                Select Case itemNum
                    Case 0 : schedSetting.theDate = s
                    Case 1 : schedSetting.in1 = s
                    Case 2 : schedSetting.out1 = s
                    Case 3 : schedSetting.in2 = s
                    Case 4 : schedSetting.out2 = s
                    Case 5 : schedSetting.in3 = s
                    Case 6 : schedSetting.out3 = s
                    Case 7 : schedSetting.in4 = s
                    Case 8 : schedSetting.out4 = s
                End Select
            Next
            'validate the setting before adding it to list.

            If ValidateEntry(sErrorMessage, dgridRow, 1, schedSetting) Then
                vSettings.Add(schedSetting)
            Else
                MessageBox.Show(sErrorMessage, "Belritec Schedule Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False

            End If

        Next
        ' The detail grid uses the same mapping, but column 0 holds the date and validation uses
        ' grid code 2.
        For paraNum As Integer = 0 To sf.dgPrepDetail.RowCount - 1
            Dim dgridRow As DataGridViewRow = sf.dgPrepDetail.Rows(paraNum)

            schedSetting = New PrepSchedule()
            For itemNum As Integer = 0 To sf.dgPrepDetail.ColumnCount - 1
                Dim s As String = sf.dgPrepDetail.Rows(paraNum).Cells(itemNum).Value
                If Not s Is Nothing Then
                    If s.ToLower = "none" Then
                        s = Nothing
                        sf.dgPrepDetail.Rows(paraNum).Cells(itemNum).Value = s
                    End If
                End If
                Select Case itemNum
                    Case 0 : schedSetting.theDate = s
                    Case 1 : schedSetting.in1 = s
                    Case 2 : schedSetting.out1 = s
                    Case 3 : schedSetting.in2 = s
                    Case 4 : schedSetting.out2 = s
                    Case 5 : schedSetting.in3 = s
                    Case 6 : schedSetting.out3 = s
                    Case 7 : schedSetting.in4 = s
                    Case 8 : schedSetting.out4 = s
                End Select
            Next
            'validate the setting before adding it to list.

            If ValidateEntry(sErrorMessage, dgridRow, 2, schedSetting) Then
                vSettings.Add(schedSetting)
            Else
                MessageBox.Show(sErrorMessage, "Belritec Schedule Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

        Next


        ' FileHelperEngine writes one line per record, in list order, replacing the file's
        ' contents.
        vFile.WriteFile(PrepScheduleFile, vSettings.ToArray())

        Return (bRet)
    End Function


    ''' <summary>
    ''' Checks one grid row: iGrid 1 means the regular grid and 2 the detail grid, which also picks
    ''' the ending of each message. For each in/out pair, both sides blank is allowed and one side
    ''' alone fails, naming the missing side. For example, In(2) "9:00 AM" with Out(2) empty gives
    ''' "Please enter valid out(2) time on the Regular Schedule." On failure the row is selected and
    ''' sErrorMessage is left for the caller to show.
    ''' </summary>
    Private Function ValidateEntry(ByRef sErrorMessage As String, ByRef row As DataGridViewRow, ByVal iGrid As Integer, ByRef schedSettingItem As PrepSchedule) As Boolean

        Dim sDate, sStartTime, sEndTime As String
        Dim bRet As Boolean = True
        Dim dtStart As DateTime = "01/01/1900 "
        Dim sGrid As String = " on the Regular Schedule."
        ' Clearing the grid's selection first means that, after a failure, only the failing row is
        ' highlighted.
        If iGrid = 1 Then
            sf.dgPrepStandard.ClearSelection()
        End If

        If iGrid = 2 Then
            sf.dgPrepDetail.ClearSelection()
            sGrid = " on the Detail Schedule."
            sDate = row.Cells(0).Value
            ' A detail row needs a date that IsDate accepts; on failure its date cell is selected
            ' as well.
            If Not IsDate(sDate) Then
                sErrorMessage = "Please enter valid date" & sGrid
                row.Selected = True
                row.Cells(0).Selected = True
                bRet = False
                Return bRet
            End If

        End If
        sStartTime = row.Cells(1).Value
        sEndTime = row.Cells(2).Value

        If iGrid = 2 Then
            ' A detail row with no first pair is accepted at once: the caller's record gets in1
            ' and out1 of "00:00" and pairs 2-4 are not checked. This test runs before the
            ' blank-trimming step, so only a real Nothing counts here, not whitespace.
            If sStartTime Is Nothing And sEndTime Is Nothing Then

                schedSettingItem.in1 = "00:00"
                schedSettingItem.out1 = "00:00"
                Return True

            End If
        End If

        ' Text that is only whitespace is treated the same as no value.
        If Not sStartTime Is Nothing Then
            If sStartTime.Trim = "" Then sStartTime = Nothing
        End If
        If Not sEndTime Is Nothing Then
            If sEndTime.Trim = "" Then sEndTime = Nothing
        End If

        ' This is the pair 1 rule; the blocks below repeat it for cells 3-4, 5-6 and 7-8 with
        ' matching pair numbers in the messages.
        If sStartTime Is Nothing And sEndTime Is Nothing Then
            'do nothing
        ElseIf sStartTime Is Nothing And Not sEndTime Is Nothing Then
            sErrorMessage = "Please enter valid in(1) time" & sGrid
            row.Selected = True
            bRet = False
            Return bRet

        ElseIf Not sStartTime Is Nothing And sEndTime Is Nothing Then
            sErrorMessage = "Please enter valid out(1) time" & sGrid
            row.Selected = True
            bRet = False
            Return bRet

        End If

        sStartTime = row.Cells(3).Value
        sEndTime = row.Cells(4).Value
        If Not sStartTime Is Nothing Then
            If sStartTime.Trim = "" Then sStartTime = Nothing
        End If
        If Not sEndTime Is Nothing Then
            If sEndTime.Trim = "" Then sEndTime = Nothing
        End If

        If sStartTime Is Nothing And sEndTime Is Nothing Then
            'do nothing
        ElseIf sStartTime Is Nothing And Not sEndTime Is Nothing Then
            sErrorMessage = "Please enter valid in(2) time" & sGrid
            row.Selected = True
            bRet = False
            Return bRet

        ElseIf Not sStartTime Is Nothing And sEndTime Is Nothing Then
            sErrorMessage = "Please enter valid out(2) time" & sGrid
            row.Selected = True
            bRet = False
            Return bRet

        End If

        sStartTime = row.Cells(5).Value
        sEndTime = row.Cells(6).Value
        If Not sStartTime Is Nothing Then
            If sStartTime.Trim = "" Then sStartTime = Nothing
        End If
        If Not sEndTime Is Nothing Then
            If sEndTime.Trim = "" Then sEndTime = Nothing
        End If


        If sStartTime Is Nothing And sEndTime Is Nothing Then
            'do nothing
        ElseIf sStartTime Is Nothing And Not sEndTime Is Nothing Then
            sErrorMessage = "Please enter valid in(3) time" & sGrid
            row.Selected = True
            bRet = False
            Return bRet

        ElseIf Not sStartTime Is Nothing And sEndTime Is Nothing Then
            sErrorMessage = "Please enter valid out(3) time" & sGrid
            row.Selected = True
            bRet = False
            Return bRet

        End If
        sStartTime = row.Cells(7).Value
        sEndTime = row.Cells(8).Value
        If Not sStartTime Is Nothing Then
            If sStartTime.Trim = "" Then sStartTime = Nothing
        End If
        If Not sEndTime Is Nothing Then
            If sEndTime.Trim = "" Then sEndTime = Nothing
        End If

        If sStartTime Is Nothing And sEndTime Is Nothing Then
            'do nothing
        ElseIf sStartTime Is Nothing And Not sEndTime Is Nothing Then
            sErrorMessage = "Please enter valid in(4) time" & sGrid
            row.Selected = True
            bRet = False
            Return bRet

        ElseIf Not sStartTime Is Nothing And sEndTime Is Nothing Then
            sErrorMessage = "Please enter valid out(4) time" & sGrid
            row.Selected = True
            bRet = False
            Return bRet

        End If


        ' Reaching this point means each of the four pairs is either complete or fully empty.
        Return bRet

    End Function
    ''' <summary>
    ''' Loads the saved file through PrepScheduleWork, which splits the records into regular weekday
    ''' entries and dated detail entries. Each entry is one in/out pair with its pair number InNum.
    ''' If the read returns False, the grids stay as initialized: weekday rows with no times and no
    ''' detail rows.
    ''' </summary>
    Private Sub ReadSchedule()

        Dim preper As New PrepScheduleWork()
        Dim schedules(0) As PrepSchedule
        Dim sPrepScheduleFile As String = PrepScheduleFile

        Dim rowNum As Integer = 0
        ' Starts as a 1900-01-01 marker so the first detail entry opens a new row.
        Dim detailDtTm As DateTime = "01/01/1900"
        Dim regularDays As List(Of PrepDayAvailable) = Nothing
        Dim detailDateDays As List(Of PrepDayAvailable) = Nothing

        If preper.ReadPrepScheduleSettings(schedules, sPrepScheduleFile, False, False) Then
            If schedules.Count > -1 Then

                regularDays = preper.GetRegularSchedule(schedules)
                detailDateDays = preper.GetSpecialSchedule(schedules)

            End If

            For Each regularDay As PrepDayAvailable In regularDays

                ' InNum n picks column pair 2n-1 and 2n, so InNum 3 fills cells 5 and 6; any other
                ' InNum is ignored.
                Select Case regularDay.InNum
                    Case 1
                        ' Day 1 is Monday at row 0, matching the row order built in
                        ' InitDataGridStandard. Times are formatted with "t" so they match items
                        ' in mTimeIntervalsDisplay.
                        sf.dgPrepStandard.Rows(regularDay.Day - 1).Cells(1).Value = regularDay.InTime.ToString("t")
                        sf.dgPrepStandard.Rows(regularDay.Day - 1).Cells(2).Value = regularDay.OutTime.ToString("t")
                    Case 2
                        sf.dgPrepStandard.Rows(regularDay.Day - 1).Cells(3).Value = regularDay.InTime.ToString("t")
                        sf.dgPrepStandard.Rows(regularDay.Day - 1).Cells(4).Value = regularDay.OutTime.ToString("t")

                    Case 3
                        sf.dgPrepStandard.Rows(regularDay.Day - 1).Cells(5).Value = regularDay.InTime.ToString("t")
                        sf.dgPrepStandard.Rows(regularDay.Day - 1).Cells(6).Value = regularDay.OutTime.ToString("t")

                    Case 4
                        sf.dgPrepStandard.Rows(regularDay.Day - 1).Cells(7).Value = regularDay.InTime.ToString("t")
                        sf.dgPrepStandard.Rows(regularDay.Day - 1).Cells(8).Value = regularDay.OutTime.ToString("t")


                End Select


            Next

            ' Consecutive entries with the same DetailDate share one grid row, and a new row is
            ' appended only when the date differs from the previous entry. For example, date A
            ' pair 1, date A pair 2 and date B pair 1 give two rows. Entries of one date must
            ' therefore arrive together, or they are split over several rows.
            For Each detailDayObj In detailDateDays

                If detailDtTm <> detailDayObj.DetailDate Then
                    sf.dgPrepDetail.Rows.Insert(sf.dgPrepDetail.RowCount)
                    rowNum = sf.dgPrepDetail.RowCount - 1
                    sf.dgPrepDetail.Rows(rowNum).Cells(0).Value = detailDayObj.DetailDate
                    sf.dgPrepDetail.Update()
                End If


                Select Case detailDayObj.InNum
                    Case 1
                        sf.dgPrepDetail.Rows(rowNum).Cells(1).Value = detailDayObj.InTime.ToString("t")
                        sf.dgPrepDetail.Rows(rowNum).Cells(2).Value = detailDayObj.OutTime.ToString("t")
                    Case 2
                        sf.dgPrepDetail.Rows(rowNum).Cells(3).Value = detailDayObj.InTime.ToString("t")
                        sf.dgPrepDetail.Rows(rowNum).Cells(4).Value = detailDayObj.OutTime.ToString("t")

                    Case 3
                        sf.dgPrepDetail.Rows(rowNum).Cells(5).Value = detailDayObj.InTime.ToString("t")
                        sf.dgPrepDetail.Rows(rowNum).Cells(6).Value = detailDayObj.OutTime.ToString("t")

                    Case 4
                        sf.dgPrepDetail.Rows(rowNum).Cells(7).Value = detailDayObj.InTime.ToString("t")
                        sf.dgPrepDetail.Rows(rowNum).Cells(8).Value = detailDayObj.OutTime.ToString("t")

                End Select

                ' Remembered for the comparison on the next entry, so a change of date starts a
                ' new row.
                detailDtTm = detailDayObj.DetailDate

            Next

        End If
    End Sub

End Module
