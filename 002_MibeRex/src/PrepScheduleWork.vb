' Loads a preparer's availability schedule from a delimited text file with FileHelpers and checks
' that every in/out pair is complete. It then turns the records into PrepDayAvailable entries:
' weekday-named records become the regular week, and date-valued records become special dates.
' setViewHighLights drives the flow: it resets the calendar's highlight ranges, reads one or more
' schedule files, builds both lists, and hands each calendar day's time units to
' setPreparerHighLights, which marks the units inside a slot. The calendar is reached only through
' mainWindow, so the highlighting methods need an instance built with the window-handle
' constructor. isPreparerView and sFileName must be set before setViewHighLights runs.
Imports System.IO
Imports FileHelpers
Imports System.Windows.Forms.Calendar


Public Class PrepScheduleWork

    ''' <summary>
    ''' Schedule file read when isPreparerView is False. In preparer view, setViewHighLights
    ''' overwrites it with each day's file path in turn, so afterwards it holds the last day's path.
    ''' </summary>
    Public sFileName As String
    ''' <summary>
    ''' When True, each calendar day column gets its own schedule file named after its header; when
    ''' False, the single file in sFileName applies to every day.
    ''' </summary>
    Public isPreparerView As Boolean
    ''' <summary>
    ''' Selects how RoundDateTime snaps a time to a multiple of its step; nearest is handled by the
    ''' Case Else branch there.
    ''' </summary>
    Public Enum eRoundingDirection
        up
        down
        nearest
    End Enum
    Private _sFileName As String
    ''' <summary>
    ''' Main form whose Calendar1 and ItemsFile the highlighting methods use. It stays Nothing after
    ''' the parameterless constructor, so those methods need the handle constructor.
    ''' </summary>
    Private mainWindow As Form1
    ''' <summary>
    ''' Looks up the control that owns the given window handle and keeps it as the main form; the
    ''' implicit conversion to Form1 throws if that control is of another type.
    ''' </summary>
    Public Sub New(ByVal pHnd As IntPtr)
        ' This call allows the child form to get info
        mainWindow = Control.FromHandle(pHnd)

    End Sub
    ''' <summary>
    ''' Leaves mainWindow unset. Such an instance can read, validate and convert schedules and round
    ''' times, but cannot touch the calendar.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub SetScheduleFile(sFileName As String)
        _sFileName = sFileName
    End Sub

    ''' <summary>
    ''' Inserts a colon after the first two characters, e.g. "0830" becomes "08:30". Characters past
    ''' the fourth are dropped, and input shorter than four yields the marker "nv".
    ''' </summary>
    Private Shared Function addColonToTime(sInString As String) As String

        Dim sOut As New Text.StringBuilder
        If sInString.Length >= 4 Then
            sOut.Append(sInString.Substring(0, 2))
            sOut.Append(":")
            sOut.Append(sInString.Substring(2, 2))
        Else
            sOut.Append("nv")
        End If
        Return sOut.ToString

    End Function
    ''' <summary>
    ''' Splits the first eight characters into two, two and four with slashes, e.g. "12345678"
    ''' becomes "12/34/5678". Extra characters are dropped, and shorter input yields "nv".
    ''' </summary>
    Private Shared Function addSlashToDate(sInString As String) As String
        Dim sOut As New Text.StringBuilder
        If sInString.Length >= 8 Then
            sOut.Append(sInString.Substring(0, 2))
            sOut.Append("/")
            sOut.Append(sInString.Substring(2, 2))
            sOut.Append("/")
            sOut.Append(sInString.Substring(4, 4))
        Else
            sOut.Append("nv")
        End If
        Return sOut.ToString
    End Function

    ''' <summary>
    ''' Builds the weekly availability from records whose theDate is a weekday abbreviation rather
    ''' than a date; date-valued records are left to GetSpecialSchedule. Each kept record yields one
    ''' entry per used slot, tagged with its slot number in InNum, and slots 2 to 4 are appended
    ''' before slot 1.
    ''' </summary>
    Public Function GetRegularSchedule(ByRef schedSettings() As PrepSchedule) As List(Of PrepDayAvailable)
        Dim sCurDay, sDateTime, sToDay As String
        Dim iNumOfInput As Integer = 0
        Dim iLineCount As Integer = 0
        Dim dDateInfo As Date = Now
        sToDay = "HH:mm"
        sDateTime = "MM/dd/yyyy HH:mm"
        Dim iCurrentLine As Integer = 0
        Dim schedRecDate As PrepDayAvailable
        Dim schedRec As PrepDayAvailable
        Dim daysAvailable As New List(Of PrepDayAvailable)
        For Each rec As PrepSchedule In schedSettings
            schedRecDate = New PrepDayAvailable
            schedRec = New PrepDayAvailable

            sCurDay = rec.theDate
            If String.IsNullOrEmpty(sCurDay) Then
                Continue For
            End If
            ' The first character is taken so records beginning with a NUL character can be
            ' skipped; the empty check above keeps Substring from throwing.
            Dim sChar As String = sCurDay.Substring(0, 1)
            If Not IsDate(sCurDay) And IsNullOrBlank(sCurDay) Then Continue For
            If Asc(sChar) = 0 Then Continue For
            ' Date-valued records fall into this empty branch and produce nothing here.
            If IsDate(sCurDay) Then
            Else
                ' A blank first in-time drops the whole record, including any later slots. in1
                ' must not be Nothing, because Trim is called before the Nothing test.
                If rec.in1.Trim = "" Or rec.in1.Trim Is Nothing Then Continue For
                Dim strDay As String = rec.theDate.Trim

                ' Day follows DayOfWeek numbering, Sunday 0 to Saturday 6, so
                ' setPreparerHighLights can compare them directly. Only these exact spellings
                ' match, so "Thu" or "Monday" leaves Day at whatever a new PrepDayAvailable starts
                ' with.
                Select Case strDay

                    Case "Mon"
                        schedRecDate.Day = 1
                    Case "Tue"
                        schedRecDate.Day = 2
                    Case "Wed"
                        schedRecDate.Day = 3
                    Case "Thur"
                        schedRecDate.Day = 4
                    Case "Fri"
                        schedRecDate.Day = 5
                    Case "Sat"
                        schedRecDate.Day = 6
                    Case "Sun"
                        schedRecDate.Day = 0

                End Select
                schedRecDate.InTime = rec.in1
                schedRecDate.OutTime = rec.out1
                schedRecDate.InNum = 1

                ' Val reads leading digits only, so "13:30" gives 13 and the slot counts as used.
                ' A blank slot, or one starting at "00:00", gives 0 and is skipped.
                If Val(rec.in2) > 0 Then

                    schedRec = New PrepDayAvailable
                    schedRec.Day = schedRecDate.Day
                    schedRec.InTime = rec.in2
                    schedRec.OutTime = rec.out2
                    schedRec.InNum = 2
                    daysAvailable.Add(schedRec)
                End If
                If Val(rec.in3) > 0 Then
                    schedRec = New PrepDayAvailable
                    schedRec.Day = schedRecDate.Day
                    schedRec.InTime = rec.in3
                    schedRec.OutTime = rec.out3
                    schedRec.InNum = 3
                    daysAvailable.Add(schedRec)
                End If

                If Val(rec.in4) > 0 Then
                    schedRec = New PrepDayAvailable
                    schedRec.Day = schedRecDate.Day
                    schedRec.InTime = rec.in4
                    schedRec.OutTime = rec.out4
                    schedRec.InNum = 4
                    daysAvailable.Add(schedRec)
                End If
                daysAvailable.Add(schedRecDate)

            End If
            iLineCount = iLineCount + 1
        Next

        Return daysAvailable
    End Function
    ''' <summary>
    ''' Builds the special-date entries from records whose theDate parses as a date; weekday-named
    ''' records are ignored here. Each entry carries the date in DetailDate and its weekday in Day,
    ''' with slots 2 to 4 added before slot 1 as in GetRegularSchedule.
    ''' </summary>
    Public Function GetSpecialSchedule(ByRef schedSettings() As PrepSchedule) As List(Of PrepDayAvailable)
        Dim sCurDay, sDateTime, sToDay As String
        Dim iNumOfInput As Integer = 0
        Dim iLineCount As Integer = 0
        Dim iDayInt As Integer
        Dim dDateInfo As Date = Now
        sToDay = "HH:mm"
        sDateTime = "MM/dd/yyyy HH:mm"
        Dim iCurrentLine As Integer = 0
        Dim schedRecDate As PrepDayAvailable
        Dim schedRec As PrepDayAvailable
        Dim daysAvailable As New List(Of PrepDayAvailable)
        For Each rec As PrepSchedule In schedSettings
            schedRecDate = New PrepDayAvailable
            schedRec = New PrepDayAvailable

            sCurDay = rec.theDate
            If String.IsNullOrEmpty(sCurDay) Then
                Continue For
            End If
            Dim sChar As String = sCurDay.Substring(0, 1)
            If Not IsDate(sCurDay) And IsNullOrBlank(sCurDay) Then Continue For
            If Asc(sChar) = 0 Then Continue For

            If IsDate(sCurDay) Then

                schedRecDate.DetailDate = CDate(sCurDay)
                iDayInt = schedRecDate.DetailDate.DayOfWeek
                schedRecDate.Day = iDayInt

                ' A blank first slot becomes 00:00 to 00:00 instead of being skipped, so the date
                ' still gets an entry. In setPreparerHighLights, such an entry clears that date's
                ' units and highlights none of them.
                If rec.in1.Trim = "" Then rec.in1 = "00:00"
                If rec.out1.Trim = "" Then rec.out1 = "00:00"

                schedRecDate.InTime = rec.in1
                schedRecDate.OutTime = rec.out1
                schedRecDate.InNum = 1

                If Val(rec.in2) > 0 Then

                    schedRec = New PrepDayAvailable
                    schedRec.DetailDate = CDate(sCurDay)
                    schedRec.Day = iDayInt
                    schedRec.InTime = rec.in2
                    schedRec.OutTime = rec.out2
                    schedRec.InNum = 2
                    daysAvailable.Add(schedRec)
                End If
                If Val(rec.in3) > 0 Then
                    schedRec = New PrepDayAvailable
                    schedRec.DetailDate = CDate(sCurDay)
                    schedRec.Day = iDayInt
                    schedRec.InTime = rec.in3
                    schedRec.OutTime = rec.out3
                    schedRec.InNum = 3
                    daysAvailable.Add(schedRec)
                End If

                If Val(rec.in4) > 0 Then
                    schedRec = New PrepDayAvailable
                    schedRec.DetailDate = CDate(sCurDay)
                    schedRec.Day = iDayInt
                    schedRec.InTime = rec.in4
                    schedRec.OutTime = rec.out4
                    schedRec.InNum = 4
                    daysAvailable.Add(schedRec)
                End If
                daysAvailable.Add(schedRecDate)
            Else

            End If
            iLineCount = iLineCount + 1
        Next

        Return daysAvailable
    End Function
    ''' <summary>
    ''' True for Nothing, for an empty string, or for text made only of whitespace such as "   ".
    ''' </summary>
    Private Shared Function IsNullOrBlank(ByVal str As String) As Boolean
        If String.IsNullOrEmpty(str) Then
            Return True
        End If
        For Each c As Char In str
            If Not Char.IsWhiteSpace(c) Then
                Return False
            End If
        Next

        Return True
    End Function
    ''' <summary>
    ''' Works on whole minutes counted from DateTime.MinValue. Seconds are dropped first, so
    ''' 10:07:40 counts as 10:07. minutes must be positive, or the division throws. The
    ''' minute count overflows Integer for dates past roughly year 4083.
    ''' </summary>
    Public Function RoundDateTime(ByVal dt As DateTime, ByVal minutes As Integer, ByVal direction As eRoundingDirection) As DateTime
        Dim span As TimeSpan

        ' Round-UP is easy
        Select Case direction

            ' Example with minutes = 15: up turns 10:07 into 10:22 and then 10:15, and an exact
            ' 10:15 moves a full step to 10:30. Down turns 10:07 into 10:00.
            Case eRoundingDirection.up
                span = dt.Subtract(DateTime.MinValue).Add(New TimeSpan(0, minutes, 0))
            Case eRoundingDirection.down
                span = dt.Subtract(DateTime.MinValue)

            ' minutes \ 2 is integer division, so a 15-minute step adds 7. 10:07 becomes 10:14 and
            ' rounds to 10:00, while 10:08 becomes 10:15 and stays there.
            Case Else
                ' For any other values, just add half our time
                span = dt.Subtract(DateTime.MinValue).Add(New TimeSpan(0, minutes \ 2, 0))

        End Select

        ' Then round down using the minutes we want
        ' First get rid of the part that is less than our number,
        ' leaving us with a result evenly divisible by our minutes
        Return DateTime.MinValue.Add(New TimeSpan(0, (CInt(Math.Floor(span.TotalMinutes)) \ minutes) * minutes, 0))

    End Function

    ' Checks the users inputfile for data and parses the data
    Public Function ReadPrepScheduleSettings(ByRef settings() As PrepSchedule, sPrepNameFile As String, bShow As Boolean, ByRef bReturnStat As Boolean) As Boolean
        ' Returns True only when the file exists, has at least seven lines, parses into a
        ' non-empty array and passes validateSchedule. bReturnStat is set True only when parsing
        ' worked but validation failed, so a caller can tell a half-filled slot from a missing or
        ' unreadable file.
        Dim returnStatus = False
        Dim iNumOfEntries As Integer = 0

        bReturnStat = False
        ' A missing file returns False without any message, even when bShow is True.
        If My.Computer.FileSystem.FileExists(sPrepNameFile) Then
            Try


                Dim linesA() As String

                ' The file is read once as raw lines just for this count, and again below by the
                ' FileHelpers engine.
                linesA = System.IO.File.ReadAllLines(sPrepNameFile)
                iNumOfEntries = linesA.Count
                If iNumOfEntries < 7 Then
                    If bShow Then MsgBox("The preparers schedule file appears to be an old format. Please 'update settings'.", MsgBoxStyle.Exclamation, "MibeRex")
                    Return returnStatus
                End If

                Dim theEngine As FileHelpers.FileHelperEngine
                ' The engine maps each line onto a PrepSchedule using that type's record layout.
                ' ReadFile returns an Object array, hence the cast.
                theEngine = New FileHelpers.FileHelperEngine(GetType(PrepSchedule))

                ' settings is replaced even when validation later fails, so the caller still
                ' receives the parsed records alongside a False result.
                settings = CType(theEngine.ReadFile(sPrepNameFile), PrepSchedule())
                If Not IsNothing(settings) Then
                    If settings.Length > 0 Then
                        If validateSchedule(settings) Then
                            returnStatus = True
                        Else
                            bReturnStat = True
                            returnStatus = False
                        End If
                    End If
                End If

            Catch ex As Exception
                ' Any read, parse or cast error ends here: the method returns False, logs to the
                ' console, and shows a message only when bShow is True.
                Console.WriteLine("The file could not be read:")
                Console.WriteLine(ex.Message)
                If bShow Then MsgBox("The preparers schedule file could not be read: " & ex.Message, MsgBoxStyle.Exclamation, "MibeRex")
            End Try
        End If
        Return returnStatus

    End Function
    ''' <summary>
    ''' Adds a new, unconfigured range to the list, then assigns each list item in turn as the
    ''' calendar's only highlight range. When the loop ends, Calendar1 holds just the list's last
    ''' element. setViewHighLights passes an empty list, which leaves only that new range.
    ''' </summary>
    Sub setHighLightsDefaultsOff(ByRef CalendarHighlightRangeList As List(Of CalendarHighlightRange))
        Dim calHr As New CalendarHighlightRange()
        CalendarHighlightRangeList.Add(calHr)

        For Each j As CalendarHighlightRange In CalendarHighlightRangeList
            mainWindow.Calendar1.HighlightRanges = {j}
        Next
    End Sub
    ''' <summary>
    ''' Appends a Monday range from 08:00 to 17:00 to the given list without touching the calendar.
    ''' </summary>
    Private Shared Sub setHighLightsDefaults(ByRef CalendarHighlightRangeList As List(Of CalendarHighlightRange))

        Dim calHr As New CalendarHighlightRange()
        calHr.DayOfWeek = DayOfWeek.Monday
        calHr.EndTime = TimeSpan.Parse("17:00:00")
        calHr.StartTime = TimeSpan.Parse("08:00:00")
        CalendarHighlightRangeList.Add(calHr)

    End Sub

    ''' <summary>
    ''' Marks time units inside a preparer's slots by calling SetHighlightedPrep. Times are compared
    ''' as time of day only: each value goes through ToShortTimeString and back through CDate, so
    ''' the date part and seconds drop out. Regular entries are applied first, then special entries
    ''' override any date they name.
    ''' </summary>
    Public Sub setPreparerHighLights(ByRef prepTimeUnits() As CalendarTimeScaleUnit, ByRef prepDaysAvailableRegular As List(Of PrepDayAvailable), ByRef prepDaysAvailableSpecial As List(Of PrepDayAvailable))

        For Each ll As PrepDayAvailable In prepDaysAvailableRegular
            For Each AppUnit As CalendarTimeScaleUnit In prepTimeUnits
                ' Each visited unit that is not highlighted is reset first. Only units reached
                ' before an Exit For get this reset.
                If AppUnit.Highlighted = False Then
                    AppUnit.SetHighlightedPrep(False)
                End If
                ' The first unit whose weekday differs from the entry ends the scan for that
                ' entry. Since the units come from a single calendar day, entries for other
                ' weekdays do nothing.
                If AppUnit.Date.DayOfWeek = ll.Day Then


                    ' Example for a 09:00 to 11:00 slot with half-hour units from 08:00: 08:00 and
                    ' 08:30 are skipped here. 09:00 is highlighted by the >= branch, because
                    ' equality is all that remains. 09:30 to 10:30 are highlighted by the <
                    ' OutTime branch. 11:00 matches OutTime and stops the scan, so the out time
                    ' itself is not highlighted.
                    If CDate(ll.InTime.ToShortTimeString) > CDate(AppUnit.Date.ToShortTimeString) Then
                        Continue For
                    ElseIf CDate(ll.OutTime.ToShortTimeString) = CDate(AppUnit.Date.ToShortTimeString) Then
                        Exit For
                    Else
                        If CDate(ll.InTime.ToShortTimeString) >= CDate(AppUnit.Date.ToShortTimeString) Then
                            AppUnit.SetHighlightedPrep(True)

                        ElseIf CDate(AppUnit.Date.ToShortTimeString) < CDate(ll.OutTime.ToShortTimeString) Then
                            AppUnit.SetHighlightedPrep(True)
                        Else
                            ' Units past an OutTime that falls between unit boundaries land here
                            ' and stay unmarked while the scan continues.
                            If CDate(ll.InTime.ToShortTimeString) > CDate(AppUnit.Date.ToShortTimeString) Or CDate(ll.InTime.ToShortTimeString) < CDate(AppUnit.Date.ToShortTimeString) Then

                            Else
                                If CDate(ll.InTime.ToShortTimeString) = CDate(AppUnit.Date.ToShortTimeString) Then

                                    AppUnit.SetHighlightedPrep(True)

                                End If
                            End If
                        End If
                    End If

                Else
                    Exit For
                End If
            Next
        Next
        ' The first pass calls SetHighlightedPrep(False) on each highlighted unit lying on a date
        ' that a special entry names. This drops the regular hours for that date before the second
        ' pass marks the special slots.
        If prepDaysAvailableSpecial.Count > -1 Then
            For Each tt As PrepDayAvailable In prepDaysAvailableSpecial
                For Each AppUnit As CalendarTimeScaleUnit In prepTimeUnits

                    If CDate(AppUnit.Date.ToShortDateString) = CDate(tt.DetailDate.ToShortDateString) Then
                        If AppUnit.Highlighted Then
                            AppUnit.SetHighlightedPrep(False)
                        End If
                    End If
                Next
            Next
            For Each tt As PrepDayAvailable In prepDaysAvailableSpecial
                For Each AppUnit As CalendarTimeScaleUnit In prepTimeUnits

                    ' A unit on another date, or on another weekday, ends the scan for this entry,
                    ' so only units on the entry's own date are considered.
                    If CDate(AppUnit.Date.ToShortDateString) = CDate(tt.DetailDate.ToShortDateString) Then

                        If AppUnit.Date.DayOfWeek = tt.Day Then

                            ' Same slot rules as the regular pass: units before InTime are
                            ' skipped, the unit at OutTime stops the scan, and units from InTime
                            ' up to but excluding OutTime are highlighted.
                            If CDate(tt.InTime.ToShortTimeString) > CDate(AppUnit.Date.ToShortTimeString) Then
                                Continue For
                            ElseIf CDate(tt.OutTime.ToShortTimeString) = CDate(AppUnit.Date.ToShortTimeString) Then
                                Exit For
                            Else
                                If CDate(tt.InTime.ToShortTimeString) >= CDate(AppUnit.Date.ToShortTimeString) Then
                                    AppUnit.SetHighlightedPrep(True)

                                ElseIf CDate(AppUnit.Date.ToShortTimeString) < CDate(tt.OutTime.ToShortTimeString) Then
                                    AppUnit.SetHighlightedPrep(True)
                                Else
                                    If CDate(tt.InTime.ToShortTimeString) > CDate(AppUnit.Date.ToShortTimeString) Or CDate(tt.InTime.ToShortTimeString) < CDate(AppUnit.Date.ToShortTimeString) Then

                                    Else
                                        If CDate(tt.InTime.ToShortTimeString) = CDate(AppUnit.Date.ToShortTimeString) Then
                                            AppUnit.SetHighlightedPrep(True)

                                        End If
                                    End If
                                End If
                            End If
                        Else
                            Exit For
                        End If
                    Else
                        Exit For
                    End If
                Next
            Next
        End If

    End Sub
    ''' <summary>
    ''' Resets the calendar's highlight ranges, then reads schedule files and highlights each
    ''' CalendarDay in mainWindow.Calendar1.
    ''' </summary>
    Public Sub setViewHighLights()
        ' Placeholder array; ReadPrepScheduleSettings replaces it through its ByRef parameter.
        Dim schedSettings(0) As PrepSchedule
        Dim prepDaysAvailableRegular As List(Of PrepDayAvailable)
        Dim prepDaysAvailableSpecial As List(Of PrepDayAvailable)
        Dim CalendarHighlightRangeList As New List(Of CalendarHighlightRange)()
        prepDaysAvailableRegular = Nothing
        prepDaysAvailableSpecial = Nothing

        setHighLightsDefaultsOff(CalendarHighlightRangeList)

        If isPreparerView Then
            For Each d As CalendarDay In mainWindow.Calendar1.Days
                ' Each day column's file is its header name plus ".dsh", in the folder of
                ' mainWindow.ItemsFile. Reading is silent here, and a day whose file is missing,
                ' unreadable or invalid keeps its current highlighting.
                sFileName = System.IO.Path.Combine(mainWindow.ItemsFile.DirectoryName, d.HeaderName & ".dsh")
                ' The literal False passed for the ByRef flag is copied into a temporary, so the
                ' validation flag set during the read is not seen here.
                Dim ret As Boolean = ReadPrepScheduleSettings(schedSettings, sFileName, False, False)
                If ret Then
                    If schedSettings.Count > -1 Then
                        prepDaysAvailableRegular = GetRegularSchedule(schedSettings)
                        prepDaysAvailableSpecial = GetSpecialSchedule(schedSettings)

                    End If
                    setPreparerHighLights(d.TimeUnits, prepDaysAvailableRegular, prepDaysAvailableSpecial)
                End If
            Next
        Else

            ' One file, read with messages shown, supplies the same regular and special lists for
            ' every day column. If the read fails, no day is highlighted.
            If ReadPrepScheduleSettings(schedSettings, sFileName, True, False) Then
                For Each d As CalendarDay In mainWindow.Calendar1.Days
                    If schedSettings.Count > -1 Then
                        prepDaysAvailableRegular = GetRegularSchedule(schedSettings)
                        prepDaysAvailableSpecial = GetSpecialSchedule(schedSettings)
                    End If
                    setPreparerHighLights(d.TimeUnits, prepDaysAvailableRegular, prepDaysAvailableSpecial)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Checks each of the four in/out pairs per record: both must parse with IsDate, or neither, so
    ''' a filled in-time with a blank out-time fails. The first half-filled pair ends the check with
    ''' False. Neither the order of in and out nor any overlap between slots is checked.
    ''' </summary>
    Private Function validateSchedule(ByRef schedSettings() As PrepSchedule) As Boolean
        Dim bReturn As Boolean = True
        For Each d As PrepSchedule In schedSettings

            If Not IsDate(d.in1) And Not IsDate(d.out1) Then
            ElseIf IsDate(d.in1) And Not IsDate(d.out1) Then
                bReturn = False : Exit For
            ElseIf Not IsDate(d.in1) And IsDate(d.out1) Then
                bReturn = False : Exit For
            End If
            If Not IsDate(d.in2) And Not IsDate(d.out2) Then
            ElseIf IsDate(d.in2) And Not IsDate(d.out2) Then
                bReturn = False : Exit For
            ElseIf Not IsDate(d.in2) And IsDate(d.out2) Then
                bReturn = False : Exit For

            End If

            If Not IsDate(d.in3) And Not IsDate(d.out3) Then
            ElseIf IsDate(d.in3) And Not IsDate(d.out3) Then
                bReturn = False : Exit For
            ElseIf Not IsDate(d.in3) And IsDate(d.out3) Then
                bReturn = False : Exit For

            End If

            If Not IsDate(d.in4) And Not IsDate(d.out4) Then
            ElseIf IsDate(d.in4) And Not IsDate(d.out4) Then
                bReturn = False : Exit For
            ElseIf Not IsDate(d.in4) And IsDate(d.out4) Then
                bReturn = False : Exit For

            End If
        Next
        Return bReturn
    End Function

End Class
