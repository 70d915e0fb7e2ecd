''' <summary>
''' Finds free appointment slots for one or more preparers over a range of days. findNextAppt
''' decides which preparers to search and loads each one's .dsh schedule through PrepScheduleWork.
''' It then calls BuildDayTimeSlot day by day to lay out 15-minute slots that isValidSlot accepts
''' against the regular schedule, or the special schedule on dates isDateOnSpecial finds listed.
''' Slots that overlap that preparer's existing bookings are marked occupied, and free consecutive
''' slots are joined through checkDurationSpan into runs long enough for the configured appointment
''' duration. Outside quick view, runs falling outside the requested time window or weekday are
''' marked occupied rather than removed. mainWindow and apptWindow must be assigned before
''' findNextAppt is called, because it reads the item list, settings, window handle and preparer
''' list box through them.
''' </summary>
Module findNext
    ''' <summary>
    ''' Main form that supplies the window handle for PrepScheduleWork, the appointment items, the
    ''' settings and the folder holding the .dsh schedule files.
    ''' </summary>
    Public mainWindow As MibeRex.Form1
    ''' <summary>
    ''' Appointment detail form whose PrepsLB list box supplies preparer names for quick view and
    ''' for the "any preparer" search.
    ''' </summary>
    Public apptWindow As MibeRex.ApptDetail
    Public Enum eRoundingDirection
        up
        down
        nearest
    End Enum

    ''' <summary>
    ''' Returns the first slot of each bookable run, with its Endtime stretched to cover the
    ''' configured duration. StartDate to EndDate bounds the days searched. StartTime, EndTime, bDay
    ''' and TheDay only filter the result outside quick view.
    ''' </summary>
    Public Function findNextAppt(ByVal bQuickView As Boolean,
                                 ByVal bLoadForm As Boolean,
                                 ByVal bDay As Boolean,
                                 ByVal StartDate As Date,
                                 ByVal EndDate As Date,
                                 ByVal StartTime As DateTime,
                                 ByVal EndTime As DateTime,
                                 ByVal TheDay As Integer,
                                 ByVal Preparer As String,
                                 ByVal PrepListIn As List(Of String)) As List(Of PreparerTimeSlots)


        Dim iColumnCount As Integer = 0
        Dim sTimeFrame As String
        Dim sDateFrame As String
        Dim iItemCount As Integer = 0
        Dim iAptDay As Integer

        sTimeFrame = "HH:mm"
        sDateFrame = "MM/dd/yyyy HH:mm"
        Dim iColumnNumber As Integer = 0
        Dim ExistingAppts As List(Of PreparerExistingAppts) = New List(Of PreparerExistingAppts)()
        Dim sPrepList As List(Of String)
        Dim PrepTimeSlots As List(Of PreparerTimeSlots)
        Dim sworksched(0) As PrepSchedule
        Dim swork As PrepScheduleWork
        swork = New PrepScheduleWork(mainWindow.Handle)
        sPrepList = New List(Of String)
        Dim sTempFile As String
        Dim sAppDate As Date
        Dim sString As String
        Dim dtsAppDate As Date
        Dim sTime As String
        Dim ts As TimeSpan
        ' Result list, holding one entry per run that fits the appointment duration.
        Dim oneApptPerPrep = New List(Of PreparerTimeSlots)
        ' Holds the slots of every preparer searched, appended one preparer after another, which
        ' is why later loops skip entries whose Preparer differs from the current one.
        PrepTimeSlots = New List(Of PreparerTimeSlots)
        ' Running slot number passed ByRef to BuildDayTimeSlot; it is never reset, so numbering
        ' continues across days and preparers.
        Dim slotCounter As Integer = 1
        Dim SchedRegular As List(Of PrepDayAvailable) = Nothing
        Dim SchedSpecial As List(Of PrepDayAvailable) = Nothing


        ' Inclusive day count for the day loop: StartDate 3/1 00:00 and EndDate 3/3 00:00 give 3/4
        ' minus 3/1, three days. It is taken once, before StartDate is adjusted further down.
        ts = EndDate.AddDays(1).Subtract(StartDate)
        ' In quick view a multi-item PrepsLB selection wins; with one item selected the names come
        ' from PrepListIn, or from Preparer when that list is Nothing. An empty selection shows a
        ' message and returns the empty list.
        If bQuickView Then
            If (apptWindow.PrepsLB.SelectedItems.Count = 0) Then
                MsgBox("Please select one preparer to find their next available appointments.", MsgBoxStyle.Exclamation, "MibeRex")
                Return PrepTimeSlots
            Else
                If apptWindow.PrepsLB.SelectedItems.Count > 1 Then
                    For Each tz In apptWindow.PrepsLB.SelectedItems
                        sPrepList.Add(tz.ToString())
                    Next
                Else
                    If PrepListIn IsNot Nothing Then
                        For Each x As String In PrepListIn
                            sPrepList.Add(x.ToString())
                        Next
                    Else
                        sPrepList.Add(Preparer)
                    End If

                End If
            End If
        Else
            ' Any name containing "any preparer", in any letter case, expands to every name in
            ' PrepsLB.
            If Preparer.ToLower.Contains("any preparer") Then
                For Each z As String In apptWindow.PrepsLB.Items
                    sPrepList.Add(z.ToString())
                Next
            Else
                If PrepListIn IsNot Nothing Then
                    For Each x As String In PrepListIn
                        sPrepList.Add(x.ToString())
                    Next
                Else
                    sPrepList.Add(Preparer)
                End If

            End If
        End If

        ' Preparer is overwritten with each name in turn, so from here on it means the preparer
        ' currently being searched.
        For Each s2 As String In sPrepList
            Preparer = s2
            ' Each preparer's schedule is a file named after the trimmed name with a .dsh
            ' extension, in the same folder as ItemsFile.
            sTempFile = IO.Path.Combine(mainWindow.ItemsFile.DirectoryName, Preparer.Trim() + ".dsh")
            If swork.ReadPrepScheduleSettings(sworksched, sTempFile, bQuickView, False) Then
                If sworksched.Count > -1 Then
                    SchedRegular = swork.GetRegularSchedule(sworksched)
                    SchedSpecial = swork.GetSpecialSchedule(sworksched)
                End If
                ' Cleared for each preparer so that only the current preparer's bookings are
                ' matched against its slots.
                ExistingAppts.Clear()
                For Each w In mainWindow.items
                    'check if deleted then ignore
                    If w.deleted = False And w.preparer = Preparer Then
                        ' Only bookings ending after StartDate are kept, since earlier ones cannot
                        ' overlap any slot built below.
                        If w.EndDate > StartDate Then
                            dtsAppDate = w.StartDate
                            sAppDate = w.EndDate
                            sTime = dtsAppDate.ToLongTimeString()
                            sString = sAppDate.ToLongTimeString()
                            iAptDay = dtsAppDate.DayOfWeek
                            Dim prepExistingAppts As New PreparerExistingAppts()
                            prepExistingAppts.iItemIndex = iItemCount
                            prepExistingAppts.AStartDateTime = w.StartDate
                            prepExistingAppts.AEndDateTime = w.EndDate
                            ExistingAppts.Add(prepExistingAppts)
                        End If
                    End If
                    iItemCount = iItemCount + 1
                Next

                Dim iDurationSpan As Integer = ts.Days
                Dim bFirstDate As Boolean = True
                Dim iApptDuration As Integer() = New Integer(13) {5, 10, 15, 20, 25, 30, 35, 40, 45, 50, 55, 60, 75, 90}
                ' For each position of iApptDuration, gives the number of extra 15-minute slots
                ' needed after the first: 30 minutes (position 5) maps to 1, so two slots; 60
                ' minutes (position 11) maps to 3, so four slots; 5 to 15 minutes need no extra
                ' slot.
                Dim iApptDurationIndex As Integer() = New Integer(13) {0, 0, 0, 1, 1, 1, 2, 2, 2, 3, 3, 3, 4, 5}
                ' Slot length in minutes, used both for rounding the start and for stepping
                ' through each day.
                Dim iScale As Integer = 15

                'stage the starting date and time using the current date and time
                Dim dtCurrent As Date = Now
                Dim savedStartDate As Date = StartDate
                ' When the search starts today, its time of day is replaced with the current clock
                ' time so that no slot in the past is offered.
                If CDate(StartDate.ToShortDateString()) = CDate(dtCurrent.ToShortDateString()) Then StartDate = StartDate.ToShortDateString & " " & dtCurrent.ToShortTimeString
                ' iScale and the up direction are passed to RoundDateTime, and BuildDayTimeSlot
                ' steps onward from the returned time in iScale-minute slots.
                Dim dtRoundedDate As Date = swork.RoundDateTime(StartDate, iScale, PrepScheduleWork.eRoundingDirection.up)
                Dim iDay As Integer = dtRoundedDate.DayOfWeek

                ' One BuildDayTimeSlot call per day. Every day after the first starts at midnight,
                ' so that day's whole schedule is covered.
                For i As Integer = 1 To iDurationSpan
                    BuildDayTimeSlot(iDay, PrepTimeSlots, dtRoundedDate, bFirstDate, SchedRegular, SchedSpecial, slotCounter, iScale, Preparer)
                    bFirstDate = False
                    dtRoundedDate = dtRoundedDate.AddDays(1)
                    dtRoundedDate = dtRoundedDate.ToShortDateString & " " & "00:00"
                    iDay = dtRoundedDate.DayOfWeek
                Next

                'reset the startdate
                If CDate(StartDate.ToShortDateString()) = CDate(dtCurrent.ToShortDateString()) Then StartDate = savedStartDate
                Dim dtDTMatch As Date = StartDate

                ' Marks every slot of this preparer that an existing booking overlaps. Take the
                ' slot 10:00 to 10:15: a booking from 10:05 to 10:20 occupies it and also the
                ' 10:15 slot, while a booking starting exactly at 10:15 leaves it free.
                For Each z In ExistingAppts
                    Dim dtFirstApptStartTime As Date = z.AStartDateTime
                    Dim dtEndApptTime As Date = z.AEndDateTime

                    For Each y In PrepTimeSlots
                        If y.Preparer <> Preparer Then
                        Else
                            ' A booking starting after this slot ends moves on to the next slot. A
                            ' booking ending at or before the slot start stops the scan, because
                            ' this preparer's slots are in time order and no later one can overlap
                            ' it.
                            If dtFirstApptStartTime > y.Endtime Then
                            ElseIf dtEndApptTime <= y.StartTime Then
                                Exit For
                            Else
                                ' A booking that starts at or before the slot start, and by the
                                ' test above ends after it, covers the slot start.
                                If dtFirstApptStartTime <= y.StartTime Then
                                    If dtEndApptTime <= y.StartTime Then
                                        y.Occupied = True
                                        Continue For
                                    End If
                                    If dtEndApptTime > y.StartTime Then
                                        y.Occupied = True
                                        Continue For
                                    End If
                                End If
                                ' Reached only when the booking starts after the slot start; a
                                ' start equal to the slot end only touches the slot and leaves it
                                ' free.
                                If dtFirstApptStartTime > y.StartTime And dtFirstApptStartTime >= y.Endtime Then
                                    Continue For
                                End If
                                If dtFirstApptStartTime.ToString = y.Endtime.ToString Then
                                    If dtFirstApptStartTime = y.Endtime Then
                                        Continue For
                                    End If
                                End If
                                ' Any other booking that starts inside the slot occupies it,
                                ' whatever its end.
                                If dtFirstApptStartTime > y.StartTime And dtEndApptTime <= y.Endtime Then
                                    y.Occupied = True
                                ElseIf dtFirstApptStartTime > y.StartTime And dtEndApptTime > y.Endtime Then
                                    y.Occupied = True
                                Else
                                End If
                            End If
                        End If
                    Next

                Next

                Dim bDurationsOk As Boolean = False
                ' settings.ApptDuration picks a position in the table, and a negative value falls
                ' back to position 2, a single slot. The setting must lie between 0 and 13 to fall
                ' inside the table.
                Dim indexAhead As Integer = iApptDurationIndex(If(mainWindow.settings.ApptDuration >= 0, mainWindow.settings.ApptDuration, 2))
                ' Scans for free runs. Raising i inside the loop skips the slots a found run used,
                ' so the runs returned for one preparer never overlap.
                For i As Integer = 0 To PrepTimeSlots.Count - 1
                    Dim sChkDateEnd As Date

                    ' Stops once a run starting at i would reach past the end of the shared list.
                    If i + indexAhead > PrepTimeSlots.Count - 1 Then
                        Exit For
                    End If
                    If PrepTimeSlots(i).Preparer <> Preparer Then
                    Else
                        If PrepTimeSlots(i).Occupied = False Then
                            ' For multi-slot durations, slot i+1 and the rest of the run are
                            ' checked by checkDurationSpan. On success slot i's Endtime becomes
                            ' the run's end, for example 10:00 to 11:00 for four 15-minute slots.
                            If indexAhead > 0 Then
                                If PrepTimeSlots(i + 1).Occupied = False Then
                                    'check if the next slot's end date's day is equal to the current startdate's day
                                    bDurationsOk = checkDurationSpan(i + 1, indexAhead, sChkDateEnd, PrepTimeSlots)
                                    If bDurationsOk Then
                                        PrepTimeSlots(i).Endtime = sChkDateEnd
                                        oneApptPerPrep.Add(PrepTimeSlots(i))
                                        If i + 2 <= PrepTimeSlots.Count - 1 AndAlso PrepTimeSlots(i + 2).Occupied = True Then PrepTimeSlots(i + 1).Occupied = True
                                        i = i + indexAhead
                                    Else
                                    End If

                                Else
                                End If
                            Else
                                ' Durations up to 15 minutes need a single slot, so each free slot
                                ' is returned as it is.
                                oneApptPerPrep.Add(PrepTimeSlots(i))
                            End If
                        Else
                        End If
                    End If
                Next
            Else
                If bQuickView Then
                    Dim sbMsg As New System.Text.StringBuilder()
                    sbMsg.Append("There are no Preparer Schedules set up for: ")
                    sbMsg.Append(Preparer)
                    MessageBox.Show(sbMsg.ToString(), "MibeRex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Next
        ' Outside quick view, result slots that fail the filter get Occupied set but stay in the
        ' returned list.
        If Not bQuickView Then
            For Each prepTimeSlot As PreparerTimeSlots In oneApptPerPrep
                ' A StartTime equal to this fixed value opens the window at 00:00:01 on StartDate,
                ' and any other value supplies the opening clock time; EndTime is handled the same
                ' way with 23:59:59.
                If Not (StartTime = CDate("01/01/2014 00:00:01")) Then
                    StartDate = StartDate.ToShortDateString & " " & StartTime.ToShortTimeString
                Else
                    StartDate = StartDate.ToShortDateString & " " & "00:00:01"
                End If
                If Not (EndTime = CDate("01/01/2014 23:59:59")) Then
                    EndDate = EndDate.ToShortDateString & " " & EndTime.ToShortTimeString
                Else
                    EndDate = EndDate.ToShortDateString & " " & "23:59:59"
                End If
                ' A slot stays free only when its start lies between the combined StartDate and
                ' EndDate and its clock time lies between StartTime and EndTime; both tests must
                ' pass.
                If ((prepTimeSlot.StartTime >= StartDate) And (prepTimeSlot.StartTime <= EndDate) And (CDate(prepTimeSlot.StartTime.ToShortTimeString) >= CDate(StartTime.ToShortTimeString) And (CDate(prepTimeSlot.StartTime.ToShortTimeString) <= CDate(EndTime.ToShortTimeString)))) Then

                Else
                    prepTimeSlot.Occupied = True
                End If

                ' With bDay set, only slots falling on weekday TheDay (DayOfWeek numbering, Sunday
                ' = 0) stay unoccupied.
                If bDay Then
                    'check if the day is the same day of the week
                    If Not (prepTimeSlot.StartTime.DayOfWeek = TheDay) Then prepTimeSlot.Occupied = True
                End If

            Next
        End If
        Return oneApptPerPrep

    End Function
    ''' <summary>
    ''' Returns True when slots iIndex through iIndex + iCheckAhead - 1 extend slot iIndex - 1 into
    ''' one free run, and writes the last slot's Endtime to sEndDate. For example, iIndex 5 with
    ''' iCheckAhead 3 checks slots 5, 6 and 7.
    ''' </summary>
    Private Function checkDurationSpan(ByVal iIndex As Integer, ByVal iCheckAhead As Integer, ByRef sEndDate As Date, ByRef TimeSlots As List(Of PreparerTimeSlots)) As Boolean
        checkDurationSpan = True
        ' Keeps the loop inside the list: with 10 slots, iIndex 8 and iCheckAhead 2 check slots 8
        ' and 9.
        If iIndex + iCheckAhead > TimeSlots.Count Then
            Return False
        End If

        ' Only the day of the month is compared, taken from the run's first slot.
        Dim iCurDay As Integer = TimeSlots(iIndex - 1).StartTime.Day
        ' Checks slots iIndex through iIndex + iCheckAhead - 1; each must be free, on the same day
        ' and follow the previous slot of the same preparer without a gap.
        For i = iIndex To iIndex + iCheckAhead - 1
            If Not iCurDay = TimeSlots(i).StartTime.Day Then
                Return False
            End If
            If Not TimeSlots(i).StartTime = TimeSlots(i - 1).Endtime OrElse Not TimeSlots(i).Preparer = TimeSlots(i - 1).Preparer Then
                Return False
            End If
            If TimeSlots(i).Occupied Then
                Return False
            End If
            ' Updated on each slot that passes, so after a full pass it holds the run's end. On a
            ' False return it may hold a partial end, which the caller ignores.
            sEndDate = TimeSlots(i).Endtime
        Next

    End Function
    ''' <summary>
    ''' Appends every iTimeScale-minute slot that isValidSlot accepts for weekday iDay, starting at
    ''' sRoundedDate and staying on that date. Each slot gets its number from the shared
    ''' iTimeSlotCount.
    ''' </summary>
    Private Sub BuildDayTimeSlot(ByVal iDay As Integer,
                                 ByRef prepRegularTimeSlots As List(Of PreparerTimeSlots),
                                 ByVal sRoundedDate As DateTime,
                                 ByVal bFirstDate As Boolean,
                                 ByRef prepSchedAvailable As List(Of PrepDayAvailable),
                                 ByRef prepDaysAvailableSpecial As List(Of PrepDayAvailable),
                                 ByRef iTimeSlotCount As Integer,
                                 ByVal iTimeScale As Integer,
                                 ByVal PrepName As String)


        Dim sDayStartTime As DateTime
        Dim sDayEndTime As DateTime
        Dim prepSlots As PreparerTimeSlots
        Dim iCount As Integer

        ' Upper bound on the number of steps: 1440 / 15 gives 96 slots in a full day. At a
        ' 15-minute scale the date check below always ends the loop first.
        iCount = 1440 / iTimeScale

        sDayStartTime = sRoundedDate
        sDayEndTime = sRoundedDate.AddMinutes(iTimeScale)

        For i = 1 To iCount
            Dim isValid As Boolean = isValidSlot(sDayStartTime, sDayEndTime, iDay, prepSchedAvailable, prepDaysAvailableSpecial)
            If isValid Then
                prepSlots = New PreparerTimeSlots()
                prepSlots.StartTime = sDayStartTime
                prepSlots.Endtime = sDayEndTime
                prepSlots.Occupied = False
                prepSlots.ItemCount = iTimeSlotCount
                prepSlots.Preparer = PrepName
                prepRegularTimeSlots.Add(prepSlots)

                iTimeSlotCount = iTimeSlotCount + 1
            End If

            sDayStartTime = sDayStartTime.AddMinutes(iTimeScale)
            sDayEndTime = sDayStartTime.AddMinutes(iTimeScale)
            ' Stops when the next slot would end on another date. From 23:30 the next slot would
            ' end at 00:00 the following day, so the latest slot built starts at 23:30.
            If Not sDayEndTime.ToShortDateString = sRoundedDate.ToShortDateString Then
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' A slot is valid when it fits inside one availability window for its weekday. If its date has
    ''' any special entry, only the special entries for that exact date count, and the regular
    ''' schedule is ignored for the whole day.
    ''' </summary>
    Private Function isValidSlot(ByVal sStartTimeIn As Date, _
                                 ByVal sEndTimeIn As Date, _
                                 ByVal iDay As Integer, _
                                 ByRef prepSchedAvailable As List(Of PrepDayAvailable), _
                                 ByRef prepDaysAvailableSpecial As List(Of PrepDayAvailable)) As Boolean
        isValidSlot = False
        ' Converting to short time strings and back with CDate compares clock times only and drops
        ' the dates.
        Dim sStartTime As String = sStartTimeIn.ToShortTimeString()
        Dim sEndTime As String = sEndTimeIn.ToShortTimeString()
        Dim bValidSlot As Boolean = False
        Dim sInTime As String
        Dim sOutTime As String
        If isDateOnSpecial(prepDaysAvailableSpecial, sStartTimeIn) Then
            For Each prepSlots As PrepDayAvailable In prepDaysAvailableSpecial
                sInTime = prepSlots.InTime
                sOutTime = prepSlots.OutTime
                'check if the day of the week is the same on the array.
                If Not iDay = prepSlots.Day OrElse Not prepSlots.DetailDate = sStartTimeIn.Date Then
                Else
                    ' Skips windows that open after the slot starts or close before it ends.
                    If CDate(sStartTime) < CDate(sInTime) Then
                        Continue For
                    End If
                    If CDate(sEndTime) > CDate(sOutTime) Then
                        Continue For
                    End If

                    ' With InTime 09:00 and OutTime 17:00, slot 09:00 to 09:15 passes on the
                    ' second clause (end after in, before out), and slot 16:45 to 17:00 passes on
                    ' the first (start after in, end at out).
                    If (((CDate(sStartTime) > CDate(sInTime)) And (CDate(sEndTime) <= CDate(sOutTime))) Or _
                        ((CDate(sEndTime) > CDate(sInTime)) And (CDate(sEndTime) < CDate(sOutTime))) Or _
                        ((CDate(sStartTime) < CDate(sOutTime)) And (CDate(sEndTime) > CDate(sOutTime)))) Then
                        isValidSlot = True
                        Return isValidSlot
                    End If
                End If
            Next
        Else
            ' With no special entry for this date, the weekday's regular windows decide.
            For Each prepSlots As PrepDayAvailable In prepSchedAvailable
                sInTime = prepSlots.InTime
                sOutTime = prepSlots.OutTime
                'check if the day of the week is the same on the array.
                If Not iDay = prepSlots.Day Then
                Else
                    If CDate(sStartTime) < CDate(sInTime) Then
                        Continue For
                    End If
                    If CDate(sEndTime) > CDate(sOutTime) Then
                        Continue For
                    End If

                    If (((CDate(sStartTime) > CDate(sInTime)) And (CDate(sEndTime) <= CDate(sOutTime))) Or _
                        ((CDate(sEndTime) > CDate(sInTime)) And (CDate(sEndTime) < CDate(sOutTime))) Or _
                        ((CDate(sStartTime) < CDate(sOutTime)) And (CDate(sEndTime) > CDate(sOutTime)))) Then
                        isValidSlot = True
                        Return isValidSlot
                    End If
                End If
            Next
        End If

        Return isValidSlot
    End Function
    Private Function checkInOffice(ByVal iSchedule As Integer, _
                                    ByRef prepSchedAvailable As List(Of PrepDayAvailable), _
                                    ByVal iDay As Integer, _
                                    ByVal sStartTime As String, _
                                    ByVal sEndTime As String, _
                                    ByVal sItemStartDate As DateTime) As Boolean
        Dim sTimeFormat As String = "MM/dd/yyyy"
        checkInOffice = False
        Dim dtStart As Date
        Dim sInTime As String
        Dim sOutTime As String
        Dim sOrigDate As String
        Select Case iSchedule
            Case 1 'This is the regular schedule
                For Each Sched As PrepDayAvailable In prepSchedAvailable
                    sInTime = Sched.InTime
                    sOutTime = Sched.OutTime
                    'check if the day of the week is the same on the array.
                    If Not iDay = Sched.Day Then
                    Else
                        If (((CDate(sStartTime) > CDate(sInTime)) And (CDate(sEndTime) < CDate(sOutTime))) Or _
                            ((CDate(sEndTime) > CDate(sInTime)) And (CDate(sEndTime) < CDate(sOutTime))) Or _
                            ((CDate(sStartTime) < CDate(sOutTime)) And (CDate(sOutTime) > CDate(sOutTime)))) Then
                            checkInOffice = True
                            Return checkInOffice
                        End If
                    End If
                Next
            Case 2
                dtStart = DateTime.Parse(sItemStartDate)
                sItemStartDate = dtStart.ToString(sTimeFormat)
                For Each Sched As PrepDayAvailable In prepSchedAvailable
                    sInTime = Sched.InTime
                    sOutTime = Sched.OutTime
                    sOrigDate = Sched.DetailDate
                    'check if the day of the week is the same on the array.
                    If Not iDay = Sched.Day Then
                    Else
                        If sOrigDate = sItemStartDate Then
                            If (((CDate(sStartTime) > CDate(sInTime)) And (CDate(sEndTime) < CDate(sOutTime))) Or _
                             ((CDate(sEndTime) > CDate(sInTime)) And (CDate(sEndTime) < CDate(sOutTime))) Or _
                             ((CDate(sStartTime) < CDate(sOutTime)) And (CDate(sOutTime) > CDate(sOutTime)))) Then
                                checkInOffice = True
                                Return checkInOffice
                            End If
                        End If
                    End If
                Next

        End Select

        Return checkInOffice
    End Function
    ''' <summary>
    ''' True when any special entry's DetailDate equals the date of sItemStartDate. An empty list
    ''' gives False, so the regular schedule applies.
    ''' </summary>
    Private Function isDateOnSpecial(ByRef prepSchedAvailable As List(Of PrepDayAvailable), _
                                     ByVal sItemStartDate As DateTime) As Boolean
        isDateOnSpecial = False
        Dim dtStart As Date
        Dim bDate As Date
        dtStart = DateTime.Parse(sItemStartDate)
        ' Keeping only the date part of the DateTime parameter drops the time of day, so
        ' the test below matches on calendar date only.
        sItemStartDate = dtStart.Date
        For Each Sched As PrepDayAvailable In prepSchedAvailable
            bDate = Sched.DetailDate
            If bDate = sItemStartDate Then
                isDateOnSpecial = True
                Return isDateOnSpecial
            End If
        Next

        Return isDateOnSpecial
    End Function
End Module
