Imports System.Text
Imports System.IO
Imports FileHelpers
Imports System.Data

''' <summary>
''' Builds the appointment export for the calendar on mainForm1. Daily, Prepers and the 7-day or
''' preparer-mode Weekly view become a time-slot grid; Monthly and the other Weekly layouts become a
''' flat list sorted by start.
''' </summary>
Module exportExcel
    ''' <summary>
    ''' Must be set before any routine here runs, because every one of them reads the form and its
    ''' calendar without a null check.
    ''' </summary>
    Public mainForm1 As Form1

    ''' <summary>
    ''' bForExcel True writes an .xlsx; False writes an HTML page and opens it with the default
    ''' handler for .html files.
    ''' </summary>
    Public Sub ExportExcel(ByVal bForExcel As Boolean)
        Dim sError As StringBuilder = New StringBuilder()
        Dim sFinalMessage As StringBuilder = New StringBuilder()

        Dim sViewStart As String
        Dim sViewEnd As String

        Dim sHeader As StringBuilder = New StringBuilder()

        sViewStart = mainForm1.Calendar1.ViewStart
        sViewEnd = mainForm1.Calendar1.ViewEnd

        ' Test Export
        Dim ourfileName As String
        Dim tempFolder As String
        Dim htmlFileName As String
        Dim bPassword As Boolean = False  ' does the export file require a password

        ' Prep header line
        Select Case mainForm1.Calendar1.calendarView
            ' If Daily View
            Case Calendar.Calendar.CalendarViewMode.Daily
                sError.Append("There are no appointments on the DAILY view to export.")
                sError.Append(vbCrLf)
                sError.Append("Please try again.")

                ' The preparer check runs before the empty-items check further down, so a missing
                ' preparer is reported even when there are no items.
                If mainForm1.SelectedPrepCMB.SelectedIndex = -1 Then
                    sFinalMessage.Append("There are no appointments on the DAILY view to export.")
                    sFinalMessage.Append(vbCrLf)
                    sFinalMessage.Append("Please select a Preparer from the Preparer dropdown box.")
                    MessageBox.Show(sFinalMessage.ToString(), "Northbay Export Appointments", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                sHeader.Append("DAILY View for Preparer:")
                sHeader.Append(mainForm1.SelectedPrepCMB.SelectedItem.ToString().ToUpper())
                sHeader.Append(" - For period: ")
                sHeader.Append(sViewStart)
                sHeader.Append(" to ")
                sHeader.Append(sViewEnd)

            Case Calendar.Calendar.CalendarViewMode.Weekly
                ' This test must stay in step with the one in the table-building Select below. It
                ' decides both the WEEKLY or MONTHLY wording and whether the grid or the flat list
                ' is built.
                If mainForm1.Calendar1.Days.Count = 7 Or mainForm1.Calendar1.PreparerMode = Calendar.Calendar.CalendarPreparerMode.Preparer Then
                    sError.Append("There are no appointments on the WEEKLY view to export.")
                    sError.Append(vbCrLf)
                    sError.Append("Please try again.")
                    sFinalMessage.Append("There are no appointments on the WEEKLY view to export.")
                    sHeader.Append("WEEKLY View for Preparer:")
                Else
                    sError.Append("There are no appointments on the MONTHLY view to export.")
                    sError.Append(vbCrLf)
                    sError.Append("Please try again.")
                    sFinalMessage.Append("There are no appointments on the MONTHLY view to export.")
                    sHeader.Append("MONTHLY View for Preparer:")
                End If

                If mainForm1.SelectedPrepCMB.SelectedIndex = -1 Then
                    sFinalMessage.Append(vbCrLf)
                    sFinalMessage.Append("Please select a Preparer from the Preparer dropdown box.")
                    MessageBox.Show(sFinalMessage.ToString(), "Northbay Export Appointments", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                sHeader.Append(mainForm1.SelectedPrepCMB.SelectedItem.ToString().ToUpper())
                sHeader.Append(" - For period: ")
                sHeader.Append(sViewStart)
                sHeader.Append(" to ")
                sHeader.Append(sViewEnd)

            Case Calendar.Calendar.CalendarViewMode.Prepers
                sError.Append("There are no appointments on the PREPARER view to export.")
                sError.Append(vbCrLf)
                sError.Append("Please try again.")

                ' If no checked preparers in the listbox do NOT export
                If mainForm1.PrepsLB.CheckedItems.Count = 0 Then
                    sFinalMessage.Append("There are no appointments on the PREPARER view to export.")
                    sFinalMessage.Append(vbCrLf)
                    sFinalMessage.Append("Please select a Preparer(s) from the 'Selected For Preparer View' box.")

                    MessageBox.Show(sFinalMessage.ToString(), "Northbay Export Appointments", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                sHeader.Append("PREPARER View:")
                sHeader.Append(mainForm1.SelectedPrepCMB.SelectedText)
                sHeader.Append(" - For period ")
                sHeader.Append(sViewStart)
                sHeader.Append(" to ")
                sHeader.Append(sViewEnd)

            Case Calendar.Calendar.CalendarViewMode.Monthly
                sError.Append("There are no appointments on the MONTHLY view to export.")
                sError.Append(vbCrLf)
                sError.Append("Please try again.")
                sFinalMessage.Append("There are no appointments on the MONTHLY view to export.")
                sHeader.Append("MONTHLY View for Preparer:")

                If mainForm1.SelectedPrepCMB.SelectedIndex = -1 Then
                    sFinalMessage.Append(vbCrLf)
                    sFinalMessage.Append("Please select a Preparer from the Preparer dropdown box.")
                    MessageBox.Show(sFinalMessage.ToString(), "Northbay Export Appointments", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                sHeader.Append(mainForm1.SelectedPrepCMB.SelectedItem.ToString().ToUpper())
                sHeader.Append(" - For period: ")
                sHeader.Append(sViewStart)
                sHeader.Append(" to ")
                sHeader.Append(sViewEnd)

        End Select

        ' sError was filled by the view-specific Case above, so the message names the view being
        ' exported.
        If mainForm1.Calendar1.Items.Count = 0 Then
            MessageBox.Show(sError.ToString(), "Northbay Export Appointments", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim startTimeSelected As DateTime
            Dim endTimeSelected As DateTime
            Dim tempWord As String
            Dim ourStartDate As String
            Dim ourEndDate As String

            ' The chosen time range is read back from startTimeSelected and endTimeSelected.
            ' Cancel ends the export with no file written, and the form is disposed on both paths.
            Dim dResult As DialogResult = FrmSelectTimes.ShowDialog(startTimeSelected, endTimeSelected, mainForm1.Handle)
            If dResult = DialogResult.Cancel Then
                FrmSelectTimes.Dispose()
                Exit Sub
            End If

            FrmSelectTimes.Dispose()

            ' The header is rebuilt so it shows the chosen times rather than the full ViewStart to
            ' ViewEnd range.
            sHeader.Clear()

            ' Change the Start Date to the right selected date instead of ViewStart
            Select Case mainForm1.Calendar1.calendarView
                ' If Daily View
                Case Calendar.Calendar.CalendarViewMode.Daily
                    ' Daily and Prepers use the ViewStart date at both ends. Weekly and Monthly
                    ' run from ViewStart's date to ViewEnd's date, each joined with the chosen
                    ' time of day.
                    ourStartDate = mainForm1.Calendar1.ViewStart.ToShortDateString() & " " & startTimeSelected.ToShortTimeString()
                    ourEndDate = mainForm1.Calendar1.ViewStart.ToShortDateString() & " " & endTimeSelected.ToShortTimeString()

                    sHeader.Append("DAILY View for Preparer:")
                    sHeader.Append(mainForm1.SelectedPrepCMB.SelectedItem.ToString().ToUpper())
                    sHeader.Append(" - For period: ")
                    sHeader.Append(ourStartDate)
                    sHeader.Append(" to ")
                    sHeader.Append(ourEndDate)
                Case Calendar.Calendar.CalendarViewMode.Weekly
                    ourStartDate = mainForm1.Calendar1.ViewStart.ToShortDateString() & " " & startTimeSelected.ToShortTimeString()
                    ourEndDate = mainForm1.Calendar1.ViewEnd.ToShortDateString() & " " & endTimeSelected.ToShortTimeString()

                    sHeader.Append(mainForm1.SelectedPrepCMB.SelectedItem.ToString().ToUpper())
                    sHeader.Append(" - For period: ")
                    sHeader.Append(ourStartDate)
                    sHeader.Append(" to ")
                    sHeader.Append(ourEndDate)
                Case Calendar.Calendar.CalendarViewMode.Prepers
                    ourStartDate = mainForm1.Calendar1.ViewStart.ToShortDateString() & " " & startTimeSelected.ToShortTimeString()
                    ourEndDate = mainForm1.Calendar1.ViewStart.ToShortDateString() & " " & endTimeSelected.ToShortTimeString()

                    sHeader.Append("PREPARER View:")
                    sHeader.Append(mainForm1.SelectedPrepCMB.SelectedText)
                    sHeader.Append(" - For period ")
                    sHeader.Append(ourStartDate)
                    sHeader.Append(" to ")
                    sHeader.Append(ourEndDate)
                Case Calendar.Calendar.CalendarViewMode.Monthly
                    ourStartDate = mainForm1.Calendar1.ViewStart.ToShortDateString() & " " & startTimeSelected.ToShortTimeString()
                    ourEndDate = mainForm1.Calendar1.ViewEnd.ToShortDateString() & " " & endTimeSelected.ToShortTimeString()

                    sHeader.Append(mainForm1.SelectedPrepCMB.SelectedItem.ToString().ToUpper())
                    sHeader.Append(" - For period: ")
                    sHeader.Append(ourStartDate)
                    sHeader.Append(" to ")
                    sHeader.Append(ourEndDate)
            End Select

            ' Lets create a dataset
            Dim dsTable As DataSet = New DataSet()

            ' Populate our datatable with our items
            Select Case mainForm1.Calendar1.calendarView
                Case Calendar.Calendar.CalendarViewMode.Daily
                    dsTable = createAppointmentPrepTable(sHeader.ToString(), startTimeSelected, endTimeSelected)
                Case Calendar.Calendar.CalendarViewMode.Weekly
                    If mainForm1.Calendar1.Days.Count = 7 Or mainForm1.Calendar1.PreparerMode = Calendar.Calendar.CalendarPreparerMode.Preparer Then
                        dsTable = createAppointmentPrepTable(sHeader.ToString(), startTimeSelected, endTimeSelected)
                    Else
                        dsTable = createAppointmentTable(startTimeSelected, endTimeSelected)
                    End If

                Case Calendar.Calendar.CalendarViewMode.Prepers
                    dsTable = createAppointmentPrepTable(sHeader.ToString(), startTimeSelected, endTimeSelected)
                Case Calendar.Calendar.CalendarViewMode.Monthly
                    dsTable = createAppointmentTable(startTimeSelected, endTimeSelected)
            End Select

            ' Now the workbook

            tempFolder = Path.GetTempPath()
            ' One random base name serves both the .xlsx and .html paths, so each export gets its
            ' own files in the temp folder.
            tempWord = Path.GetFileNameWithoutExtension(Path.GetRandomFileName())
            ourfileName = Path.Combine(tempFolder, Convert.ToString(tempWord) & ".xlsx")
            Dim sPasswordFileName As String = ourfileName
            htmlFileName = Path.Combine(tempFolder, Convert.ToString(tempWord) & ".html")
            Dim sPasswordHtmlFile As String = htmlFileName

            If bForExcel Then
                Try
                    CreateExcelFile.CreateExcelDocument(dsTable, sPasswordFileName, sHeader.ToString())

                Catch ex As Exception
                    MessageBox.Show("Couldn't create Excel file." & vbCrLf & "Exception: " & ex.Message)
                Finally
                    If bPassword And sPasswordFileName.ToLower.Contains("appdata\local\temp\") And sPasswordFileName.ToLower.Contains(".xlsx") Then My.Computer.FileSystem.DeleteFile(sPasswordFileName)
                End Try
            Else
                Try
                    CreateExcelFile.CreateXMLDocument(dsTable, sPasswordHtmlFile, mainForm1.ItemsFile.DirectoryName & "\", sHeader.ToString())
                    ' Mono opens no document itself; on Linux the desktop's opener (xdg-open) does.
                    If Path.DirectorySeparatorChar = "/"c Then
                        Process.Start("xdg-open", """" & sPasswordHtmlFile & """")
                    Else
                        Process.Start(sPasswordHtmlFile)
                    End If
                    ' Gives the process launched above time to open the page before the Finally
                    ' block deletes it.
                    System.Threading.Thread.Sleep(2500)

                Catch ex As Exception
                    MessageBox.Show("Couldn't create HTML file." & vbCrLf & "Exception: " & ex.Message)
                Finally
                    ' Both paths share the temp folder and base name, so testing the .xlsx path
                    ' for the temp location also covers the HTML path.
                    If sPasswordFileName.ToLower.Contains("appdata\local\temp\") And sPasswordHtmlFile.ToLower.Contains(".html") Then My.Computer.FileSystem.DeleteFile(sPasswordHtmlFile)
                End Try
            End If
        End If
    End Sub

    ' This routine returns a new datatable to our calling routine
    Public Function createAppointmentTable(ByRef StartTimeOut As DateTime, ByRef EndTimeOut As DateTime) As DataSet
        Dim dtResults As DataTable = New DataTable
        Dim ltDataItems As List(Of DisplayItemsTable) = New List(Of DisplayItemsTable)
        Dim datCompareTime As DateTime = New DateTime()

        ' Rows come out in StartDate order because this list is built from the sorted sequence.
        Dim s As IOrderedEnumerable(Of Calendar.CalendarItem) = mainForm1.Calendar1.Items.OrderBy(Function(x) x.StartDate)

        For Each item As Calendar.CalendarItem In s
            ' Every start time is moved onto the same fixed date so that only time of day is
            ' compared. For example, an appointment at 2:30 PM on any day becomes 2:30 PM on that
            ' date. The comparison only holds if the dialog's times carry the same date. Seconds
            ' are dropped by ToShortTimeString, and both bounds are inclusive.
            datCompareTime = CDate("01/01/2014 " & item.StartDate.ToShortTimeString())
            ' only output appointments within the start and end times that were selected
            If (datCompareTime >= StartTimeOut And datCompareTime <= EndTimeOut) Then
                ' Is the entry deleted? If not put in list.
                If Not item.deleted Then
                    Dim tempListItem As DisplayItemsTable = New DisplayItemsTable()
                    ' Private rows keep their times and preparer but mask the names, phone and
                    ' description. CompanyName is left unset, so no company is exported for them.
                    If item.privateFlag Then
                        tempListItem.EndDate = item.EndDate
                        tempListItem.StartDate = item.StartDate
                        tempListItem.FirstName = "Private"
                        tempListItem.LastName = "Private"
                        tempListItem.PhoneDay = "Private"
                        tempListItem.Preparer = item.preparer
                        tempListItem.Decription = "Private"
                    Else
                        tempListItem.EndDate = item.EndDate
                        tempListItem.StartDate = item.StartDate
                        tempListItem.FirstName = item.firstName
                        tempListItem.LastName = item.lastName
                        tempListItem.CompanyName = item.companyName
                        tempListItem.PhoneDay = item.phoneDay
                        tempListItem.Preparer = item.preparer
                        tempListItem.Decription = item.comment
                    End If

                    ltDataItems.Add(tempListItem)
                End If
            End If
        Next

        ' Create new dataset to be returned
        Dim dsTable As DataSet = New DataSet()
        ' Lets set up the first table with all records
        Dim dt As DataTable = New DataTable("Appointments")

        ' Set up dataset here
        dt.Columns.Add("Start Date", Type.[GetType]("System.DateTime"))
        dt.Columns.Add("End Date", Type.[GetType]("System.DateTime"))
        dt.Columns.Add("First Name", Type.[GetType]("System.String"))
        dt.Columns.Add("Last Name", Type.[GetType]("System.String"))
        dt.Columns.Add("Desc (Company)", Type.[GetType]("System.String"))
        dt.Columns.Add("Day Phone", Type.[GetType]("System.String"))
        dt.Columns.Add("Preparer", Type.[GetType]("System.String"))
        dt.Columns.Add("Comments", Type.[GetType]("System.String"))

        For Each item As DisplayItemsTable In ltDataItems
            dt.Rows.Add(item.StartDate, item.EndDate, item.FirstName, item.LastName, item.CompanyName, item.PhoneDay, item.Preparer, item.Decription)
        Next

        dsTable.Tables.Add(dt)

        Return dsTable

    End Function

    ' This routine returns a new datatable to our calling routine - this time for just a preparers set of appointments

    Public Function createAppointmentPrepTable(ByVal sH1text As String, ByRef StartTimeOut As DateTime, ByRef EndTimeOut As DateTime) As DataSet

        Dim dtResults As DataTable = New DataTable

        Dim ltDataItems As List(Of DisplayItemsTable) = New List(Of DisplayItemsTable)
        Dim datCompareTime As DateTime

        ' Lets set up the first table with all records
        Dim dsTable As DataSet = New DataSet()
        Dim dt As DataTable = New DataTable("Appointments")
        Dim tempPos As PrepTablePosition
        Dim ltPrepPosition As List(Of PrepTablePosition) = New List(Of PrepTablePosition)

        Dim timeSpanpos As TimeSlots
        Dim timeSpanToFind As TimeSlots
        Dim ltTimeslots As List(Of TimeSlots) = New List(Of TimeSlots)

        timeSpanToFind = New TimeSlots

        dt.Columns.Add("Time Slot", Type.[GetType]("System.String"))

        ' If we are doing a daily view then we have to pick the current view date for the first column
        ' else we have to go through each day of the week or month

        ' Are we in preper view - all preparers on a "list" - not tied to it "being in the future"
        If mainForm1.Calendar1.calendarView <> 3 Then
            For Each dayloop As Calendar.CalendarDay In mainForm1.Calendar1.Days
                dt.Columns.Add(dayloop.HeaderName, Type.[GetType]("System.String"))
            Next
        Else
            For Each sPrepLoop As String In mainForm1.Calendar1.prepListFull
                dt.Columns.Add(sPrepLoop, Type.[GetType]("System.String"))
            Next
        End If

        Dim datCurrentTime = New DateTime()
        Dim rowNum As Integer = 0

        ' Now we need to setup all appointments in timeslot order and determine field row and col
        ' Basically when we are displaying our data the first column is the time slot, the first row is

        ' Start by looping through all the time slots in column 0 of the table
        For Each timeSlotInfo As Calendar.CalendarTimeScaleUnit In mainForm1.Calendar1.Days(0).TimeUnits
            datCurrentTime = CDate("01/01/2014 " & timeSlotInfo.Date.ToShortTimeString())


            ' rowNum only advances for slots inside the chosen range. Each TimeSlots.Row therefore
            ' equals its DataTable row index, and the final loop relies on that to index dt.Rows
            ' directly.
            If (datCurrentTime >= StartTimeOut And datCurrentTime <= EndTimeOut) Then
                ' Add a row in our TimeSlot table
                timeSpanpos = New TimeSlots()
                timeSpanpos.Row = rowNum
                rowNum += 1
                timeSpanpos.SlotTime = timeSlotInfo.Date
                ltTimeslots.Add(timeSpanpos)

                ' Add a row in our Data Set
                Dim dr As DataRow = dt.NewRow()
                ' Keeps the text after the last hyphen. InStrRev is 1-based and Substring is
                ' 0-based, so the +1 skips the hyphen and one more character. For example, "Mon -
                ' 9:00" gives 5 and Substring(6) returns "9:00". With no hyphen, InStrRev returns
                ' 0 and the first character is dropped.
                Dim sTime As String = timeSlotInfo.ToString().Substring(InStrRev(timeSlotInfo.ToString, "-") + 1)
                dr(0) = sTime
                ' Cells are seeded with empty strings so that appending appointment text later
                ' starts from text.
                For iTimeLoop As Integer = 1 To (mainForm1.Calendar1.Days.Count - 1)
                    dr(iTimeLoop) = ""
                Next
                dt.Rows.Add(dr)
            End If
        Next

        ' At this point we have an empty table with time slots on the left hand side and day headers
        ' separate time for day view and week view as they both differ.
        ' Day view we need to take into account "preparer view" vs. daily view for appointments or are we loosing resolution
        ' Now lets start looping through the daily/weekly appointments
        ' Is it a Daily View - or daily preparer view - then we only need 1 loop and a different way to handle row/col
        ' Does the calendar object have one day or is it a preparer view? Either way we need to jump through more hoops
        If mainForm1.Calendar1.calendarView <> 3 Then
            For Each day As Calendar.CalendarDay In mainForm1.Calendar1.Days
                For Each dayItem As Calendar.CalendarItem In mainForm1.Calendar1.Items
                    ' Only act on items for the current date
                    If day.Date.ToShortDateString = dayItem.Date.ToShortDateString Then
                        ' Need to calculate Row/Column into our datatable
                        datCompareTime = CDate("01/01/2014 " & dayItem.Date.ToShortTimeString())
                        ' only output appointments within the start and end times that were selected
                        If (datCompareTime >= StartTimeOut And datCompareTime <= EndTimeOut) Then

                            tempPos = New PrepTablePosition
                            ' Column 0 holds the slot label, so day columns sit one to the right
                            ' of the day index.
                            tempPos.Column = (day.Index) + 1

                            ' Add rows into our datatable
                            ' Because we did all the columns first, our rows are already setup and all we have to do is update.

                            ' lets loop through our rows till we find the correct timeslot
                            ' We need to account for private appointments
                            tempPos.Row = timeSpanToFind.FindRowTimeOnly(dayItem.Date, ltTimeslots)
                            If (dayItem.privateFlag) Then
                                tempPos.DisplayText = "Private Appointment"
                            Else
                                tempPos.DisplayText = "Meet with:" & dayItem.Text & " until:" & dayItem.EndDate.ToShortTimeString() & ". "
                            End If
                            ltPrepPosition.Add(tempPos)
                        End If
                    End If
                Next
            Next
        Else
            ' in preparer view find bottom bottom and only output current day items for each preparer
            ' Add a column with the preparers name for each column
            Dim iColNum As Integer = 1
            For Each sPrept As String In mainForm1.Calendar1.prepListFull
                For Each dayItem As Calendar.CalendarItem In mainForm1.items
                    ' Only act on items for the current date AND not deleted
                    If (Not dayItem.deleted) Then
                        If dayItem.preparer = sPrept Then
                            If (CDate(dayItem.Date.ToShortDateString) = mainForm1.Calendar1.ViewStart) Then
                                ' Get the current day instead of "All Days"
                                tempPos = New PrepTablePosition
                                tempPos.Column = iColNum
                                tempPos.Row = timeSpanToFind.FindRow(dayItem.StartDate, ltTimeslots)

                                ' We need to account for private appointments
                                If (dayItem.privateFlag) Then
                                    tempPos.DisplayText = "Private Appointment"
                                Else
                                    tempPos.DisplayText = "Meet with:" & dayItem.AllNames & " until:" & dayItem.EndDate.ToShortTimeString() & ". "
                                End If
                                ltPrepPosition.Add(tempPos)
                            End If
                        End If
                    End If
                Next
                iColNum += 1
            Next
        End If

        For Each pos As PrepTablePosition In ltPrepPosition
            ' A row of -1 is skipped, so an appointment whose start matches no exported slot is
            ' left out of the grid.
            If (pos.Row <> -1) Then
                ' Several appointments in one slot share a cell, each one preceded by a space.
                Dim sTempApp As String = dt.Rows(pos.Row)(pos.Column) + " "
                dt.Rows(pos.Row)(pos.Column) = sTempApp + pos.DisplayText
            End If
        Next

        dsTable.Tables.Add(dt)

        Return dsTable

    End Function

    ' This routine returns a new datatable to our calling routine - this time for all preparers - monthly view
    Public Function createAppointmentMonthlyTable() As DataSet
        Dim dtResults As DataTable = New DataTable

        Dim ltDataItems As List(Of DisplayItemsTable) = New List(Of DisplayItemsTable)
        Dim datCurrentTime As DateTime

        ' Lets set up the first table with all records
        Dim dsTable As DataSet = New DataSet()
        Dim dt As DataTable = New DataTable("Appointments")
        Dim dtCurrentWeekStart As DateTime
        Dim dtCurrentWeekEnd As DateTime
        Dim iDayofWeek As Integer
        Dim tempPos As PrepTablePosition
        Dim ltPrepPosition As List(Of PrepTablePosition) = New List(Of PrepTablePosition)

        Dim timeSpanpos As TimeSlots
        Dim timeSpanToFind As TimeSlots
        Dim ltTimeslots As List(Of TimeSlots) = New List(Of TimeSlots)

        timeSpanToFind = New TimeSlots

        Dim iRowNum As Integer = 1
        Dim iColNum As Integer = 1

        dt.Columns.Add("Time Slot", Type.[GetType]("System.String"))
        ' Day columns run Sunday to Saturday at indexes 1 to 7. The DayOfWeek mapping below must
        ' keep that order.
        dt.Columns.Add("Sunday", Type.[GetType]("System.String"))
        dt.Columns.Add("Monday", Type.[GetType]("System.String"))
        dt.Columns.Add("Tuesday", Type.[GetType]("System.String"))
        dt.Columns.Add("Wednesday", Type.[GetType]("System.String"))
        dt.Columns.Add("Thursday", Type.[GetType]("System.String"))
        dt.Columns.Add("Friday", Type.[GetType]("System.String"))
        dt.Columns.Add("Saturday", Type.[GetType]("System.String"))

        For Each week As Calendar.CalendarWeek In mainForm1.Calendar1.Weeks
            ' Add a row in our TimeSlot table
            timeSpanpos = New TimeSlots
            timeSpanpos.Row = iRowNum
            timeSpanpos.SlotTime = week.StartDate
            ltTimeslots.Add(timeSpanpos)

            ' Add a row in our Data Set
            Dim dr As DataRow
            dr = dt.NewRow()
            ' Fills all eight columns (the slot column plus seven days) so that appending below
            ' starts from text.
            For iTimeLoop As Integer = 0 To 7
                dr(iTimeLoop) = ""
            Next
            dt.Rows.Add(dr)
            iRowNum += 1
        Next

        ' Now lets start looping through the daily appointments
        For Each week As Calendar.CalendarWeek In mainForm1.Calendar1.Weeks
            dtCurrentWeekStart = CDate(week.StartDate.ToShortDateString)
            ' A week covers StartDate through StartDate plus 6 days inclusive, compared on date
            ' only.
            dtCurrentWeekEnd = CDate(week.StartDate.AddDays(6).ToShortDateString)
            For Each dayItem As Calendar.CalendarItem In mainForm1.Calendar1.Items
                ' Only act on items for the current week
                datCurrentTime = dayItem.Date.ToShortDateString
                If (datCurrentTime >= dtCurrentWeekStart) And (datCurrentTime <= dtCurrentWeekEnd) Then
                    iDayofWeek = datCurrentTime.DayOfWeek
                    Select Case iDayofWeek
                        Case DayOfWeek.Sunday
                            iColNum = 1
                        Case DayOfWeek.Monday
                            iColNum = 2
                        Case DayOfWeek.Tuesday
                            iColNum = 3
                        Case DayOfWeek.Wednesday
                            iColNum = 4
                        Case DayOfWeek.Thursday
                            iColNum = 5
                        Case DayOfWeek.Friday
                            iColNum = 6
                        Case DayOfWeek.Saturday
                            iColNum = 7
                    End Select
                    tempPos = New PrepTablePosition
                    tempPos.Column = iColNum
                    tempPos.Row = timeSpanToFind.FindRowMonth(datCurrentTime, dtCurrentWeekStart, dtCurrentWeekEnd, ltTimeslots)
                    tempPos.DisplayText = dayItem.Text
                    ltPrepPosition.Add(tempPos)
                    iColNum += 1
                End If
            Next
        Next

        For Each pos As PrepTablePosition In ltPrepPosition
            ' Texts for the same day are concatenated with no separator.
            dt.Rows(pos.Row)(pos.Column) &= pos.DisplayText
        Next

        dsTable.Tables.Add(dt)
        Return dsTable
    End Function

    ' This routine writes the properties of our list to the console
    Sub DisplayAll(ByVal Someobject As List(Of DisplayItemsTable))
        Dim t As Type = Someobject.[GetType]()

        Dim props As System.Reflection.PropertyInfo() = t.GetProperties()
        For Each prop As System.Reflection.PropertyInfo In props
            Console.WriteLine("Name: " + prop.Name + ", Value: " + prop.GetValue(Someobject, Nothing))
        Next
    End Sub

End Module
