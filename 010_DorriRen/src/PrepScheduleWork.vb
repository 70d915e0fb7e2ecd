' Turns a preparer's schedule file into highlighting on the main window's calendar.
' ReadPrepScheduleSettings checks that the file has at least seven lines, then parses it with
' FileHelpers into PrepSchedule records. GetRegularSchedule keeps the weekday rows and
' GetSpecialSchedule keeps the dated rows, and each turns up to four in/out pairs into
' PrepDayAvailable entries. setPreparerHighLights marks a day column's time units inside those
' ranges, then applies dated entries over the weekday ones for their date. setViewHighLights runs
' this path for every day column, so the instance must be built with the window handle before it
' is called.
Imports System.Windows.Forms
Imports System.IO


Imports OComCal
Imports FileHelpers

Public Class PrepScheduleWork
    ''' <summary>
    ''' Chooses how RoundDateTime moves a time onto its interval grid: up adds a whole interval
    ''' before truncating, down only truncates, and nearest adds half an interval first.
    ''' </summary>
    Enum eRoundingDirection 'enum for rounding times
        up
        down
        nearest
    End Enum
    ''' <summary>
    ''' setViewHighLights reads this file outside preparer view. In preparer view setViewHighLights
    ''' overwrites it with each day column's path, so afterwards it holds the last column's path.
    ''' </summary>
    Public sFileName As String
    ''' <summary>
    ''' Picks the setViewHighLights branch: True reads one file per day column, and False applies
    ''' the single file in sFileName to every column.
    ''' </summary>
    Public isPreparerView As Boolean
    ''' <summary>
    ''' Written only by SetScheduleFile and separate from the public sFileName, so setting it does
    ''' not change which file setViewHighLights reads.
    ''' </summary>
    Private _sFileName As String
    ''' <summary>
    ''' Main window whose Calendar1 the highlight methods change. It stays Nothing when the
    ''' parameterless constructor is used, so those methods need an instance built with the handle.
    ''' </summary>
    Private mainWindow As OComPP

    Public Sub New(ByVal pHnd As IntPtr)
        ' DirectCast throws InvalidCastException when the control behind the handle is not an
        ' OComPP, and a handle with no control leaves mainWindow Nothing.
        mainWindow = DirectCast(Control.FromHandle(pHnd), OComPP)
    End Sub

    Public Sub New()
    End Sub

    Public Sub SetScheduleFile(ByVal sFileName As String)
        _sFileName = sFileName 'name of schedule
    End Sub

    ''' <summary>
    ''' Inserts a colon after the first two characters, so 1130 becomes 11:30 and anything past the
    ''' fourth character is dropped. Strings shorter than four characters yield the literal nv.
    ''' </summary>
    Private Shared Function addColonToTime(ByVal sInString As String) As String
        'add colon if necessary to time parameter
        Dim sOutString As New Text.StringBuilder
        If sInString.Length >= 4 Then
            sOutString.Append(sInString.Substring(0, 2))
            sOutString.Append(":")
            sOutString.Append(sInString.Substring(2, 2))
        Else
            sOutString.Append("nv")
        End If


        Return sOutString.ToString
    End Function
    ''' <summary>
    ''' Turns an MMddyyyy string into MM/dd/yyyy, so 07202012 becomes 07/20/2012 and anything past
    ''' the eighth character is ignored. Shorter strings yield the literal nv.
    ''' </summary>
    Private Shared Function addSlashToDate(ByVal sInString As String) As String
        'add slashes if necessary to date parameter
        Dim sOutString As New Text.StringBuilder
        If sInString.Length >= 8 Then
            sOutString.Append(sInString.Substring(0, 2))
            sOutString.Append("/")
            sOutString.Append(sInString.Substring(2, 2))
            sOutString.Append("/")
            sOutString.Append(sInString.Substring(4, 4))
        Else
            sOutString.Append("nv")
        End If

        Return sOutString.ToString
    End Function

    ''' <summary>
    ''' Builds entries for weekday rows only. A row is skipped when theDate is empty, blank, starts
    ''' with a NUL character or parses as a date, or when in1 is blank. Each kept row gives one
    ''' entry per filled slot, all sharing that row's Day.
    ''' </summary>
    Public Function GetRegularSchedule(ByRef schedSettings() As PrepSchedule) As List(Of PrepDayAvailable)
        'from the list of schedule entries

        'seach for lines with day in them:
        'Name                      Mon    11:00am-01:00pm    03:00pm-09:00pm    12*    07/20/2012
        'Name                      Sat    10:00am-02:00pm    03:00pm-09:00pm    0*     08/07/2012
        Dim sTime1String, sTime2String As String
        Dim nTime1Int, nTime2Int As Short
        nTime1Int = 0
        nTime2Int = 0

        Dim oDate As Date = Now
        sTime2String = "HH:mm"
        sTime1String = "MM/dd/yyyy HH:mm"

        Dim nLineCount As Integer = 0
        Dim PrepDayAvailableList As New List(Of PrepDayAvailable)
        For Each OSchedSetting In schedSettings
            Dim oPrepDayAvailable As New PrepDayAvailable
            Dim oPrepDayAvailable2 As New PrepDayAvailable
            With OSchedSetting
                Dim myString As String = .theDate
                If String.IsNullOrEmpty(myString) Then
                    Continue For
                End If
                Dim ascii As String = myString.Substring(0, 1)
                If IsDate(myString) = False And IsNullOrBlank(myString) Then
                    Continue For
                End If
                If Asc(ascii) = 0 Then
                    Continue For
                End If
                ' Dated rows go to GetSpecialSchedule instead, so the two methods split the
                ' records between them with no row producing entries in both.
                If IsDate(myString) Then
                    Continue For
                End If
                If .in1.Trim = "" Or .in1.Trim Is Nothing Then
                    Continue For
                End If
                Dim sDay As String = OSchedSetting.theDate.Trim
                ' Day follows DayOfWeek numbering, Sunday 0 to Saturday 6, so
                ' setPreparerHighLights can compare it with a time unit's DayOfWeek. Only these
                ' exact abbreviations set it, including Thur. Any other text leaves Day at the new
                ' entry's initial value.
                Select Case sDay
                    Case "Mon"
                        oPrepDayAvailable2.Day = 1
                    Case "Tue"
                        oPrepDayAvailable2.Day = 2
                    Case "Wed"
                        oPrepDayAvailable2.Day = 3
                    Case "Thur"
                        oPrepDayAvailable2.Day = 4
                    Case "Fri"
                        oPrepDayAvailable2.Day = 5
                    Case "Sat"
                        oPrepDayAvailable2.Day = 6
                    Case "Sun"
                        oPrepDayAvailable2.Day = 0
                End Select
                ' CDate throws on text that is not a date or time, so an unparsable in1 or out1
                ' ends the whole method with an exception.
                oPrepDayAvailable2.InTime = CDate(.in1)
                oPrepDayAvailable2.OutTime = CDate(.out1)
                oPrepDayAvailable2.InNum = 1
                ' Val reads only the leading number, so 03:00pm gives 3 and counts as filled. Text
                ' such as na, a blank, or a time written as 00:30 gives 0, and that slot is left
                ' out.
                If Val(.in2) > 0 Then
                    oPrepDayAvailable = New PrepDayAvailable
                    oPrepDayAvailable.Day = oPrepDayAvailable2.Day
                    oPrepDayAvailable.InTime = CDate(.in2)
                    oPrepDayAvailable.OutTime = CDate(.out2)
                    oPrepDayAvailable.InNum = 2
                    PrepDayAvailableList.Add(oPrepDayAvailable)
                End If
                If Val(.in3) > 0 Then
                    oPrepDayAvailable = New PrepDayAvailable
                    oPrepDayAvailable.Day = oPrepDayAvailable2.Day
                    oPrepDayAvailable.InTime = CDate(.in3)
                    oPrepDayAvailable.OutTime = CDate(.out3)
                    oPrepDayAvailable.InNum = 3
                    PrepDayAvailableList.Add(oPrepDayAvailable)
                End If
                If Val(.in4) > 0 Then
                    oPrepDayAvailable = New PrepDayAvailable
                    oPrepDayAvailable.Day = oPrepDayAvailable2.Day
                    oPrepDayAvailable.InTime = CDate(.in4)
                    oPrepDayAvailable.OutTime = CDate(.out4)
                    oPrepDayAvailable.InNum = 4
                    PrepDayAvailableList.Add(oPrepDayAvailable)
                End If
                ' The first slot is added after slots 2 to 4, so a row's entries appear in InNum
                ' order 2, 3, 4, 1.
                PrepDayAvailableList.Add(oPrepDayAvailable2)
            End With 'oScheduleItem
            nLineCount += 1
        Next 'line

        Return PrepDayAvailableList
    End Function

    ''' <summary>
    ''' Counterpart of GetRegularSchedule for dated rows. Only records whose theDate parses as a
    ''' date produce entries, each carrying that DetailDate and the Day taken from its DayOfWeek.
    ''' Slot handling and the 2, 3, 4, 1 order are the same.
    ''' </summary>
    Public Function GetSpecialSchedule(ByRef schedSettings() As PrepSchedule) As List(Of PrepDayAvailable)

        Dim sTime1String, sTime2String As String
        Dim nTime1Int As Short = 0
        Dim nDayOfWeek As Integer
        Dim nTime2Int As Short = 0
        Dim oDate As Date = Now
        sTime2String = "HH:mm"
        sTime1String = "MM/dd/yyyy HH:mm"
        Dim nLineCount As Integer = 0
        Dim PrepDayAvailableList As New List(Of PrepDayAvailable)
        'seach for lines with day in them:
        'Name                      Mon    11:00am-01:00pm    03:00pm-09:00pm    12*    07/20/2012
        'Name                      Sat    10:00am-02:00pm    03:00pm-09:00pm    0*     08/07/2012
        For Each oPrepSched In schedSettings
            Dim oPrepDayAvailable As New PrepDayAvailable
            Dim oPrepDayAvailable2 As New PrepDayAvailable
            With oPrepSched
                Dim myString As String = .theDate
                If String.IsNullOrEmpty(myString) Then
                    Continue For
                End If
                Dim ascii As String = myString.Substring(0, 1)
                If IsDate(myString) = False And IsNullOrBlank(myString) Then
                    Continue For
                End If
                If Asc(ascii) = 0 Then
                    Continue For
                End If
                If IsDate(myString) Then
                    oPrepDayAvailable2.DetailDate = CDate(myString)
                    nDayOfWeek = oPrepDayAvailable2.DetailDate.DayOfWeek
                    oPrepDayAvailable2.Day = nDayOfWeek
                    ' A dated row with no time, such as one marked na, still yields a slot-1 entry
                    ' with InTime and OutTime unset. setPreparerHighLights still uses that entry
                    ' to clear highlighted units on the date.
                    If IsDate(oPrepSched.in1) Then
                        oPrepDayAvailable2.InTime = CDate(oPrepSched.in1)
                        oPrepDayAvailable2.OutTime = CDate(oPrepSched.out1)
                    End If
                    oPrepDayAvailable2.InNum = 1
                    If Val(oPrepSched.in2) > 0 Then
                        oPrepDayAvailable = New PrepDayAvailable
                        oPrepDayAvailable.DetailDate = CDate(myString)
                        oPrepDayAvailable.Day = nDayOfWeek
                        oPrepDayAvailable.InTime = CDate(oPrepSched.in2)
                        oPrepDayAvailable.OutTime = CDate(oPrepSched.out2)
                        oPrepDayAvailable.InNum = 2
                        PrepDayAvailableList.Add(oPrepDayAvailable)
                    End If
                    If Val(oPrepSched.in3) > 0 Then
                        oPrepDayAvailable = New PrepDayAvailable
                        oPrepDayAvailable.DetailDate = CDate(myString)
                        oPrepDayAvailable.Day = nDayOfWeek
                        oPrepDayAvailable.InTime = CDate(oPrepSched.in3)
                        oPrepDayAvailable.OutTime = CDate(oPrepSched.out3)
                        oPrepDayAvailable.InNum = 3
                        PrepDayAvailableList.Add(oPrepDayAvailable)
                    End If
                    If Val(oPrepSched.in4) > 0 Then
                        oPrepDayAvailable = New PrepDayAvailable
                        oPrepDayAvailable.DetailDate = CDate(myString)
                        oPrepDayAvailable.Day = nDayOfWeek
                        oPrepDayAvailable.InTime = CDate(oPrepSched.in4)
                        oPrepDayAvailable.OutTime = CDate(oPrepSched.out4)
                        oPrepDayAvailable.InNum = 4
                        PrepDayAvailableList.Add(oPrepDayAvailable)
                    End If
                    PrepDayAvailableList.Add(oPrepDayAvailable2)
                End If
            End With 'oScheduleItem
            nLineCount += 1
        Next 'oPrepSched

        Return PrepDayAvailableList
    End Function

    ''' <summary>
    ''' Returns True for Nothing, for an empty string, and for a string made only of whitespace. The
    ''' first non-whitespace character ends the scan with False.
    ''' </summary>
    Private Shared Function IsNullOrBlank(ByVal str As String) As Boolean
        If String.IsNullOrEmpty(str) Then
            Return True
        End If

        For Each ch As Char In str
            If Not Char.IsWhiteSpace(ch) Then
                Return False
            End If
        Next ch

        Return True
    End Function

    ''' <summary>
    ''' Moves dt onto a grid of steps of the given number of minutes, counted from
    ''' DateTime.MinValue; the grid lines up with midnight only when minutes divides 1440. With
    ''' minutes = 15 and 10:14:40, nearest adds 15 \ 2 = 7 to reach 10:21:40, which is floored to
    ''' 10:21 and cut to 10:15. Up adds 15 to reach 10:29:40, which also gives 10:15. A time already
    ''' on the grid moves a full step when rounded up, so 10:15 becomes 10:30. minutes = 0 throws
    ''' DivideByZeroException.
    ''' </summary>
    Public Function RoundDateTime(ByVal dt As DateTime, _
                           ByVal minutes As Integer, _
                        ByVal direction As eRoundingDirection) _
                As DateTime
        Dim d As TimeSpan
        Select Case direction
            Case eRoundingDirection.up
                d = dt.Subtract(DateTime.MinValue).Add(New TimeSpan(0, minutes, 0))
                Exit Select
            Case eRoundingDirection.down
                d = dt.Subtract(DateTime.MinValue)
                Exit Select
            Case Else
                d = dt.Subtract(DateTime.MinValue).Add(New TimeSpan(0, minutes \ 2, 0))
                Exit Select
        End Select
        ' Math.Floor drops the seconds before the division, so 10:14:40 rounded down gives
        ' 10:00. The count fits in Integer only for dates up to about year 4080.
        Return DateTime.MinValue.Add(New TimeSpan(0, (CInt(Math.Floor(d.TotalMinutes)) \ minutes) * minutes, 0))
    End Function


    ''' <summary>
    ''' First counts the file's lines, echoing each to the console, and treats fewer than seven as
    ''' an old format. Otherwise FileHelpers reads the file a second time into PrepSchedule records.
    ''' Returns True only when at least one record results. A missing file, a short file or a caught
    ''' exception gives False, and settings changes only at the parse step.
    ''' </summary>
    Public Function ReadPrepScheduleSettings(ByRef settings() As PrepSchedule, ByVal sPrepNameFile As String, _
    ByVal bShow As Boolean) As Boolean
        'read preparer schedule detials from file
        'Name                      Mon    11:00am-01:00pm    03:00pm-09:00pm    12*    07/20/2012
        'Name                      Sat    10:00am-02:00pm    03:00pm-09:00pm    0*     08/07/2012
        'Name                     07/04/2014      11:30am-12:00pm       0#
        'Name                     07/05/2014      na
        ReadPrepScheduleSettings = False
        Dim ctr As Short = 0
        Dim oStream As StreamReader

        If My.Computer.FileSystem.FileExists(sPrepNameFile) Then
            oStream = New StreamReader(sPrepNameFile, System.Text.Encoding.Default)
            Try
                Using oSr As StreamReader = oStream
                    ' VB compares a string with Nothing as if it were an empty string, so the
                    ' count stops at the first blank line as well as at end of file. A blank line
                    ' among the first seven lines therefore makes the file count as old format.
                    Dim line As String = oStream.ReadLine

                    ' Read and display lines from the file until the end 
                    ' of the file is reached. 
                    While line <> Nothing
                        Console.WriteLine(line)
                        line = oStream.ReadLine
                        ctr += 1
                    End While
                    oStream.Close()
                End Using
                ' With bShow False, the old-format case returns False without any message.
                If ctr < 7 Then
                    If bShow = True Then
                        MsgBox("The prepares schedule file appears to be an old format. Please 'update settings'.", _
                           MsgBoxStyle.Exclamation, "MibeRex")
                    End If
                    Exit Function
                End If

                ' The engine maps each line to a PrepSchedule using that type's layout, so the
                ' record format is defined by PrepSchedule rather than here.
                Dim engine As New FileHelpers.FileHelperEngine(GetType(PrepSchedule))
                settings = engine.ReadFile(sPrepNameFile)
                If Not IsNothing(settings) Then
                    If settings.Length > 0 Then
                        ReadPrepScheduleSettings = True
                    End If
                End If

            Catch ex As Exception
                ' Parse or I/O errors, including a line FileHelpers cannot map, end here and the
                ' function still returns False.
                Console.WriteLine("The file could not be read:")
                Console.WriteLine(ex.Message)
            End Try

        End If
    End Function

    ''' <summary>
    ''' Adds a new, unset CalendarHighlightRange to the list, then assigns one-element arrays in
    ''' turn. Each assignment replaces the previous one, so the calendar keeps only the list's last
    ''' range, which is the blank one just added.
    ''' </summary>
    Sub setHighLightsDefaultsOff(ByRef CalendarHighlightRangeList As List(Of CalendarHighlightRange))
        Dim CalendarHighlightRange As New CalendarHighlightRange
        CalendarHighlightRangeList.Add(CalendarHighlightRange)

        For Each HighlightRange In CalendarHighlightRangeList
            mainWindow.Calendar1.HighlightRanges = {HighlightRange}
        Next

    End Sub
    ''' <summary>
    ''' Adds one Monday 08:00 to 17:00 highlight range to the given list and does not touch the
    ''' calendar itself.
    ''' </summary>
    Private Shared Sub setHighLightsDefaults(ByRef CalendarHighlightRangeList As List(Of CalendarHighlightRange))

        Dim CalendarHighlightRange As New CalendarHighlightRange
        Dim TimeSpanValue As TimeSpan
        With CalendarHighlightRange
            .DayOfWeek = DayOfWeek.Monday
            .EndTime = TimeSpan.Parse("17:00:00")
            .StartTime = TimeSpan.Parse("08:00:00")
        End With
        CalendarHighlightRangeList.Add(CalendarHighlightRange)

    End Sub

    ''' <summary>
    ''' Compares time of day only: both sides go through ToShortTimeString and back through CDate,
    ''' which drops the date and the seconds. For a Mon 11:00am-01:00pm entry with half-hour units,
    ''' 10:30 is skipped and 11:00 to 12:30 are highlighted. The unit at 13:00 ends the scan, so
    ''' OutTime is exclusive.
    ''' </summary>
    Sub setPreparerHighLights(ByRef prepTimeUnits() As CalendarTimeScaleUnit, _
                                ByRef prepDaysAvailableRegular As List(Of PrepDayAvailable), _
                                ByRef prepDaysAvailableSpecial As List(Of PrepDayAvailable))
        ' for a preparer highlight the times available for work

        For Each pda In prepDaysAvailableRegular
            For Each tu In prepTimeUnits
                If tu.Highlighted = False Then
                    tu.SetHighlightedPrep(False)
                End If
                ' For this entry, the scan ends at the first unit whose weekday differs from Day,
                ' so no units after it are checked.
                If tu.Date.DayOfWeek = pda.Day Then
                    If CDate(pda.InTime.ToShortTimeString) > CDate(tu.Date.ToShortTimeString) Then
                        Continue For
                    End If
                    If CDate(pda.OutTime.ToShortTimeString) = CDate(tu.Date.ToShortTimeString) Then
                        Exit For
                    End If
                    ' Past the two checks above, the unit is at or after InTime. This branch
                    ' catches an exact InTime, the next branch catches every unit before OutTime,
                    ' and units beyond OutTime fall to Continue For.
                    If CDate(pda.InTime.ToShortTimeString) >= CDate(tu.Date.ToShortTimeString) Then
                        tu.SetHighlightedPrep(True)
                    ElseIf CDate(tu.Date.ToShortTimeString) < CDate(pda.OutTime.ToShortTimeString) Then
                        tu.SetHighlightedPrep(True)
                    ElseIf CDate(pda.InTime.ToShortTimeString) > CDate(tu.Date.ToShortTimeString) _
                        Or CDate(pda.InTime.ToShortTimeString) < CDate(tu.Date.ToShortTimeString) Then
                        Continue For
                    ElseIf CDate(pda.InTime.ToShortTimeString) = CDate(tu.Date.ToShortTimeString) Then
                        tu.SetHighlightedPrep(True)
                    End If
                Else
                    Exit For
                End If
            Next
        Next
        ' Special entries are applied after all regular ones, so they act last on the units of
        ' their date.
        If prepDaysAvailableSpecial.Count > -1 Then
            ' First pass: for each special entry, every highlighted unit on its DetailDate gets
            ' SetHighlightedPrep(False) before the second pass applies the dated ranges. This
            ' happens even for an entry without times.
            For Each pda In prepDaysAvailableSpecial
                For Each tu In prepTimeUnits
                    If CDate(tu.Date.ToShortDateString) = CDate(pda.DetailDate.ToShortDateString) Then
                        If tu.Highlighted = True Then
                            tu.SetHighlightedPrep(False)
                        End If
                    End If
                Next
            Next

            For Each pda In prepDaysAvailableSpecial
                For Each tu In prepTimeUnits
                    ' A unit on another date ends the scan for this entry immediately. The weekday
                    ' check always passes, because Day was taken from DetailDate.
                    If CDate(tu.Date.ToShortDateString) = CDate(pda.DetailDate.ToShortDateString) Then
                        If tu.Date.DayOfWeek = pda.Day Then
                            If CDate(pda.InTime.ToShortTimeString) > CDate(tu.Date.ToShortTimeString) Then
                                Continue For
                            End If
                            If CDate(pda.OutTime.ToShortTimeString) = CDate(tu.Date.ToShortTimeString) Then
                                Exit For
                            End If
                            If CDate(pda.InTime.ToShortTimeString) >= CDate(tu.Date.ToShortTimeString) Then
                                tu.SetHighlightedPrep(True)
                            ElseIf CDate(tu.Date.ToShortTimeString) < CDate(pda.OutTime.ToShortTimeString) Then
                                tu.SetHighlightedPrep(True)
                            ElseIf CDate(pda.InTime.ToShortTimeString) > CDate(tu.Date.ToShortTimeString) _
               Or CDate(pda.InTime.ToShortTimeString) < CDate(tu.Date.ToShortTimeString) Then
                                Continue For
                            ElseIf CDate(pda.InTime.ToShortTimeString) = CDate(tu.Date.ToShortTimeString) Then
                                tu.SetHighlightedPrep(True)
                            End If
                        Else
                            Exit For
                        End If
                    Else
                        Exit For
                    End If  'any special day available in the date range
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Resets the calendar's highlight ranges, then for each day column reads a schedule file,
    ''' splits it into weekday and dated entries, and highlights that column's time units. Both
    ''' lists are rebuilt for every column, even when one file serves them all.
    ''' </summary>
    Sub setViewHighLights()

        'set the highlights for a preparer using the available times from the preparer's *.dsh file

        Dim prepSettings(0) As PrepSchedule 'most settings are zero based starting at 0 value, not no entry
        Dim DefaultHighlights As New List(Of CalendarHighlightRange)
        Dim prepDaysAvailableRegular As List(Of PrepDayAvailable) = Nothing
        Dim prepDaysAvailableSpecial As List(Of PrepDayAvailable) = Nothing

        setHighLightsDefaultsOff(DefaultHighlights)

        If isPreparerView = True Then
            For Each CalendarDay In mainWindow.Calendar1.Days
                ' Each column header is taken as a preparer file name in the items folder, so a
                ' header Name reads Name.dsh from there. The public sFileName is overwritten on
                ' every pass.
                sFileName = mainWindow.ItemsFile.DirectoryName & "\" & CalendarDay.HeaderName & ".dsh"
                ' With bShow True, an old-format file shows its message once for each column that
                ' uses it.
                If ReadPrepScheduleSettings(prepSettings, sFileName, True) = True Then
                    If prepSettings.Count > -1 Then
                        prepDaysAvailableRegular = GetRegularSchedule(prepSettings)
                        prepDaysAvailableSpecial = GetSpecialSchedule(prepSettings)
                    End If
                    ' A column whose file is missing, short or unreadable never reaches this call.
                    setPreparerHighLights(CalendarDay.TimeUnits, prepDaysAvailableRegular, prepDaysAvailableSpecial)
                End If
            Next
        Else
            'if not preparer view, use the cursor full path file to get highlights for a non preparer

            If ReadPrepScheduleSettings(prepSettings, sFileName, True) = True Then
                ' The file is read once, before this loop, and the same entries are applied to
                ' every column.
                For Each CalendarDay In mainWindow.Calendar1.Days
                    If prepSettings.Count > -1 Then
                        prepDaysAvailableRegular = GetRegularSchedule(prepSettings)
                        prepDaysAvailableSpecial = GetSpecialSchedule(prepSettings)
                    End If
                    setPreparerHighLights(CalendarDay.TimeUnits, prepDaysAvailableRegular, prepDaysAvailableSpecial)
                Next
            End If
        End If
        ' Update runs once, after every column has been processed.
        mainWindow.Calendar1.Update()
    End Sub

End Class
