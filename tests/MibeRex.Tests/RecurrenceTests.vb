Imports System.Reflection
Imports System.Windows.Forms.Calendar
Imports FileHelpers
Imports MibeRex

''' <summary>Recurrence through the appointment dialog: RecurrenceScreen, its list of dates (RecurrenceScreenVerify) and the rows saved.</summary>
Public Class RecurrenceTests
    Private Shared Function Rows(s As Sched) As Appointment()
        ' The schedule Sched starts with holds four rows (the refusal test asserts 4 after nothing
        ' is saved), so new rows begin at index 4.
        Return New FileHelperEngine(Of Appointment)().ReadFile(s.Appts)
    End Function
    ''' <summary>
    ''' A new appointment for pat at start whose recurrence is chosen on the screen by pick; the dates the
    ''' list showed are returned and the appointment saved with them, else closed (other boxes: OK or
    ''' answer; their texts go to messages).
    ''' </summary>
    Private Shared Function Recurring(f As Form1, start As Date, pick As Action(Of RecurrenceScreen), Optional answer As String = "Yes", Optional messages As List(Of String) = Nothing) As List(Of String)
        Dim listed As New List(Of String)
        Dim seen = Sched.Answering(Sub() f.NewApptBTN.PerformClick(),
                                   Sub(d)
                                       If TypeOf d Is ApptDetail Then
                                           Dim a = CType(d, ApptDetail)
                                           ' The name, pat as sole preparer and a 30-minute slot
                                           ' are set before Recurrence so that the screens see
                                           ' this start.
                                           a.FirstNameTXT.Text = "RAY" : a.PrepsLB.ClearSelected() : a.PrepsLB.SelectedItems.Add("pat")
                                           a.ApptDateDTP.Value = start.Date : a.StartTimeDTP.Value = start : a.EndTimeDTP.Value = start.AddMinutes(30)
                                           ' The recurrence screens opened by this click are
                                           ' answered by the branches below, so listed is filled
                                           ' once it returns: with dates the appointment is saved,
                                           ' otherwise it is closed unsaved.
                                           a.RecurrenceBTN.PerformClick()
                                           If listed.Count > 0 Then a.TBSaveAppt.PerformClick() Else a.Close()
                                       ElseIf TypeOf d Is RecurrenceScreen Then
                                           pick(CType(d, RecurrenceScreen))
                                       ElseIf TypeOf d Is RecurrenceScreenVerify Then
                                           ' The verify list's texts are kept as shown before Save
                                           ' is pressed.
                                           listed.AddRange(CType(d, RecurrenceScreenVerify).lvQuickView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                                           Sched.Press(d, "Save")
                                       Else
                                           ' A box with an OK button gets OK, and any other gets
                                           ' the given answer, Yes by default.
                                           Sched.Press(d, If(All(d).OfType(Of Button).Any(Function(b) b.Text = "OK"), "OK", answer))
                                       End If
                                   End Sub)
        ' The texts Answering collected are passed on only when the caller gave a list.
        messages?.AddRange(seen)
        Return listed
    End Function

    Private Shared Function Dates(ParamArray d() As Date) As String()
        ' Short-date strings are compared with the texts the verify list showed.
        Return d.Select(Function(x) x.ToShortDateString()).ToArray()
    End Function

    <Fact>
    Public Sub DailyOnChosenWeekdaysIsListedAndSavedOneRowPerDateUntilTheEnd()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            Dim start = Sched.Monday.AddDays(8).AddHours(16)   ' a Tuesday
            Dim listed = Recurring(f, start, Sub(r)
                                                 r.DailyRDO.Checked = True
                                                 r.MondayCHK.Checked = True : r.WednesdayCHK.Checked = True : r.FridayCHK.Checked = True
                                                 r.EndDateDTP.Value = start.Date.AddDays(13)
                                                 Sched.Press(r, "OK")
                                             End Sub)
            ' From a Tuesday start with Mon, Wed and Fri ticked and the end 13 days on, the dates
            ' are the start (0), Wed 1, Fri 3, Mon 6, Wed 8, Fri 10 and the end Monday 13. So the
            ' start is listed though Tuesday is unticked, and the end date is included.
            Dim expect = {0, 1, 3, 6, 8, 10, 13}.Select(Function(n) start.AddDays(n)).ToArray()
            Assert.Equal(Dates(expect), listed.ToArray())
            Dim made = Rows(s).Skip(4).ToArray()
            Assert.Equal(expect, made.Select(Function(r) r.start).ToArray())
            ' Every row shares one non-empty GUID and keeps type D, 42 for the three ticked
            ' weekdays, and the 30-minute length.
            Assert.True(made.All(Function(r) r.recurrenceType = "D" AndAlso r.weekDays = 42 AndAlso r.recurrenceGUID <> "" AndAlso r.recurrenceGUID = made(0).recurrenceGUID AndAlso r.end = r.start.AddMinutes(30) AndAlso Not r.deleted))
        Finally
            Sched.Close(f)
        End Try
    End Sub

    <Fact>
    Public Sub MonthlyFallsOnTheSameDayOrTheLastWeekdayOfEachMonth()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            ' 31 August 2027 is the fifth Tuesday; the months after have 30 or 31 days and four or five Tuesdays.
            Dim byWeek = Recurring(f, #8/31/2027 3:00:00 PM#, Sub(r)
                                                                   r.MonthlyRDO.Checked = True : r.WeekOfMonthRDO.Checked = True
                                                                   r.WeekOfMonthNumberCMB.SelectedIndex = 4   ' last
                                                                   r.EndDateDTP.Value = #12/31/2027#
                                                                   Sched.Press(r, "OK")
                                                               End Sub)
            ' The series falls on the last Tuesday of each month (Sep 28, Oct 26, Nov 30, Dec 28),
            ' whether the month has four Tuesdays or five.
            Assert.Equal(Dates(#8/31/2027#, #9/28/2027#, #10/26/2027#, #11/30/2027#, #12/28/2027#), byWeek.ToArray())
            ' Without WeekOfMonthRDO the day of the month repeats, and the 31st falls back to the
            ' 30th in September and November.
            Dim byDay = Recurring(f, #8/31/2027 5:00:00 PM#, Sub(r)
                                                                  r.MonthlyRDO.Checked = True : r.EndDateDTP.Value = #12/31/2027#
                                                                  Sched.Press(r, "OK")
                                                              End Sub)
            Assert.Equal(Dates(#8/31/2027#, #9/30/2027#, #10/31/2027#, #11/30/2027#, #12/31/2027#), byDay.ToArray())
            Dim made = Rows(s).Skip(4).ToArray()
            ' There are ten rows, five per series, with the first series saved before the second.
            Assert.Equal(10, made.Length)
            ' weekOfMonth 5 marks the last-week series and 0 the same-day series, while the hours
            ' 15 and 17 tell the two apart.
            Assert.True(made.Take(5).All(Function(r) r.recurrenceType = "M" AndAlso r.weekOfMonth = 5 AndAlso r.start.Hour = 15))
            Assert.True(made.Skip(5).All(Function(r) r.recurrenceType = "M" AndAlso r.weekOfMonth = 0 AndAlso r.start.Hour = 17))
        Finally
            Sched.Close(f)
        End Try
    End Sub

    ''' <summary>
    ''' The screen must refuse a daily pattern with no weekday, put an end before the start back to
    ''' the start date, and warn when a pattern yields one date, so nothing gets saved.
    ''' </summary>
    <Fact>
    Public Sub ScreenRefusesNoWeekdayAnEarlierEndAndAPatternWithOneDate()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            Dim start = Sched.Monday.AddDays(8).AddHours(16)
            Dim endAfterReset As Date
            Dim seen As New List(Of String)
            Recurring(f, start, Sub(r)
                                    ' This first OK meets the weekday message.
                                    Sched.Press(r, "OK")   ' daily, no weekday ticked
                                    r.EndDateDTP.Value = start.Date.AddDays(-1)
                                    ' The end is read right after it is set, to catch its reset to
                                    ' the start date.
                                    endAfterReset = r.EndDateDTP.Value
                                    r.MonthlyRDO.Checked = True
                                    ' A monthly pattern ending 20 days on holds only the start
                                    ' date.
                                    r.EndDateDTP.Value = start.Date.AddDays(20)
                                    Sched.Press(r, "OK")
                                    ' Cancel leaves listed empty, so the appointment closes
                                    ' unsaved, and other boxes are answered No.
                                    Sched.Press(r, "Cancel")
                                End Sub, "No", seen)
            Assert.Equal(start.Date, endAfterReset.Date)
            Assert.Contains(seen, Function(t) t.Contains("at least one day of the week"))
            Assert.Contains(seen, Function(t) t.Contains("later than the current appointment start date"))
            Assert.Contains(seen, Function(t) t.Contains("No recurrence detected"))
            ' The schedule still holds only the four rows it started with.
            Assert.Equal(4, Rows(s).Length)
        Finally
            Sched.Close(f)
        End Try
    End Sub

    ''' <summary>
    ''' Removing the recurrence from the first date of a weekly series keeps that row and clears its
    ''' GUID, and with the prompt answered Yes it deletes the later dates.
    ''' </summary>
    <Fact>
    Public Sub RemovingTheRecurrenceKeepsThisDateAndDeletesTheLaterOnes()
        Dim s As New Sched()
        Dim t = Sched.Monday.AddDays(1).AddHours(15)
        Dim series = {0, 7, 14}.Select(Function(n)
                                           Dim r = Sched.Record("pat", "SAM", "SMITH", t.AddDays(n), 30)
                                           ' All three rows share the GUID and type W, with the
                                           ' end on the last date.
                                           r.recurrenceGUID = "c0ffee00-0000-0000-0000-000000000001" : r.recurrenceType = "W" : r.recurrenceEnd = t.AddDays(14)
                                           Return r
                                       End Function)
        ' The series is appended after the four existing rows, so it sits at indices 4 to 6.
        s.Write(Rows(s).Concat(series).ToArray())
        Dim f = s.Open({"pat", "START"})
        Try
            Dim loaded = False
            ' Calendar keeps the ItemDoubleClick handler in a private field, and invoking it with
            ' f.items(4) opens that appointment as a double-click would.
            Dim handler = CType(GetType(Calendar).GetField("ItemDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f.Calendar1), [Delegate])
            Sched.Answering(Sub() handler.DynamicInvoke(f.Calendar1, New CalendarItemEventArgs(f.items(4))),
                            Sub(d)
                                If TypeOf d Is ApptDetail Then
                                    ' Recurrence is answered first, and then the appointment is
                                    ' saved.
                                    CType(d, ApptDetail).RecurrenceBTN.PerformClick()
                                    CType(d, ApptDetail).TBSaveAppt.PerformClick()
                                ElseIf TypeOf d Is RecurrenceScreen Then
                                    Dim r = CType(d, RecurrenceScreen)
                                    ' The screen must open loaded from the row: weekly, with
                                    ' Remove Recurrence shown and the end on the last date.
                                    loaded = r.WeeklyRDO.Checked AndAlso r.btnRemoveRecur.Visible AndAlso r.EndDateDTP.Value.Date = t.AddDays(14).Date
                                    Sched.Press(d, "Remove Recurrence")
                                Else
                                    Sched.Press(d, "Yes")   ' delete the later ones; saved, leave
                                End If
                            End Sub)
            Assert.True(loaded)
            Dim saved = Rows(s)
            Assert.Equal(7, saved.Length)
            ' Row 4 is kept and rows 5 and 6 are deleted, with no row added.
            Assert.Equal({False, True, True}, saved.Skip(4).Select(Function(r) r.deleted).ToArray())
            Assert.Equal("", saved(4).recurrenceGUID)
            Assert.Equal(t, saved(4).start)
        Finally
            Sched.Close(f)
        End Try
    End Sub
End Class
