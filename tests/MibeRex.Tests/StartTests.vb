Imports System.IO
Imports MibeRex

''' <summary>Login and start, the appointment file and its reload, the calendar views.</summary>
Public Class StartTests
    ''' <summary>
    ''' Fills a LoginScreen's ID and password and presses OK. Any other window, such as a refusal
    ''' message, is only closed so that the start can go on to the next window.
    ''' </summary>
    Private Shared Sub Login(id As String, pwd As String, d As Form)
        Dim l = TryCast(d, LoginScreen)
        If l Is Nothing Then d.Close() : Return
        l.IDTXT.Text = id
        l.PWDTXT.Text = pwd
        l.OKBTN.PerformClick()
    End Sub

    <Fact>
    Public Sub StartForUserShowsTheirAppointmentsAndAllPreparers()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            ' "pat START" on the command line logs pat in without showing the login window.
            Assert.Equal("pat", f.loggedUser)
            ' The preparer list is the tax program's (TAXPREP through EXTSCHED), not the command line.
            Assert.Equal({"admin", "lee", "pat", "temp"}, f.PrepsLB.Items.Cast(Of String).OrderBy(Function(p) p).ToArray())
            ' All four records of appts.sch are loaded: lee's CAROL and pat's DAVE next week
            ' included. Only the calendar picks what to show.
            Assert.Equal(4, f.items.Count)
            ' This Monday in the day view holds ANN (pat, 9:00) and CAROL (lee, 11:00). Only ANN
            ' is shown, because pat is the logged user.
            f.TopDTP.Value = Sched.Monday
            Application.DoEvents()
            Assert.Equal({"ANN"}, Sched.Shown(f))
        Finally
            Sched.Close(f)
        End Try
    End Sub

    ' An ID typed in other letter case still shows that preparer's appointments in the
    ' preparer view with nobody checked.
    <Fact>
    Public Sub IdTypedInOtherCaseShowsThatPreparersAppointments()
        Dim s As New Sched()
        ' With no arguments the login window comes up, and "Pat" is typed in a different case from
        ' the preparer list's "pat".
        Dim f = s.Open({}, Sub(d) Login("Pat", "pat-pass", d))
        Try
            f.TopDTP.Value = Sched.Monday
            f.PreparerView.PerformClick()
            Application.DoEvents()
            ' With nobody checked, the preparer view still shows the logged user's Monday item,
            ' ANN, and not lee's CAROL.
            Assert.Equal({"ANN"}, Sched.Shown(f))
        Finally
            Sched.Close(f)
        End Try
    End Sub

    ' A second start hands its arguments over: "<preparer> <ID>" opens a new appointment, a later "START" none.
    <Fact>
    Public Sub HandedOverStartOpensNoAppointmentForTheEarlierClient()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            ' handOver calls StartupNextInstance as a second start would, with the given
            ' arguments. It answers each window with No, or closes it where there is no No button,
            ' and returns the "title: message" lines seen.
            Dim handOver = Function(args As String()) Sched.Answering(Sub() f.StartupNextInstance(New ApplicationServices.StartupNextInstanceEventArgs(Array.AsReadOnly(args), False)), AddressOf Sched.No)
            ' "lee 222334444" opens an Appointment Detail window for that ID.
            Assert.Contains(handOver({"lee", "222334444"}), Function(t) t.StartsWith("MibeRex - Appointment Detail"))
            ' A following "pat START" opens no window at all, not even the appointment from the
            ' earlier hand-over.
            Assert.Empty(handOver({"pat", "START"}))
        Finally
            Sched.Close(f)
        End Try
    End Sub

    ' A preparer the tax program passes that EXTSCHED does not know is told so and logs in at the window.
    <Fact>
    Public Sub StartForAnUnknownPreparerAsksForALogin()
        Dim s As New Sched()
        ' The only window answered as a login is the LoginScreen. The refusal message that comes
        ' before it is just closed.
        Dim f = s.Open({"nobody", "START"}, Sub(d) Login("pat", "pat-pass", d))
        Try
            Assert.Contains(s.Seen, Function(t) t.Contains("Invalid preparer ID or password"))
            Assert.Equal("pat", f.loggedUser)
        Finally
            Sched.Close(f)
        End Try
    End Sub

    <Fact>
    Public Sub LoginScreenRefusesWrongPasswordAndNoAccessThenLetsIn()
        Dim s As New Sched()
        ' One ID and password pair is given for each login window that appears: pat with a wrong
        ' password, then temp, who has no scheduler access, then lee. Any other window is closed.
        Dim tries As New Queue(Of String())({New String() {"pat", "wrong"}, New String() {"temp", "temp-pass"}, New String() {"lee", "lee-pass"}})
        Dim f = s.Open({}, Sub(d)
                               If TypeOf d Is LoginScreen Then
                                   Dim t = tries.Dequeue()
                                   Login(t(0), t(1), d)
                               Else
                                   d.Close()
                               End If
                           End Sub)
        Try
            Assert.Contains(s.Seen, Function(t) t.Contains("Invalid preparer ID or password"))
            Assert.Contains(s.Seen, Function(t) t.Contains("does not have access rights"))
            ' The queue is empty, so the login window appeared three times: once after each
            ' refusal and once at the start.
            Assert.Equal(0, tries.Count)
            Assert.Equal("lee", f.loggedUser)
            ' The user who finally got in is stored as LastLoggedUser for the next start.
            Assert.Equal("lee", MibeRex.My.Settings.LastLoggedUser)
        Finally
            Sched.Close(f)
        End Try
    End Sub

    <Fact>
    Public Sub CancelledLoginOrMissingTaxSetupEndsTheProgram()
        Dim s As New Sched()
        ' Cancel at the login window ends the program, which leaves the main form disposed.
        Dim f = s.Open({}, Sub(d) CType(d, LoginScreen).CancelBTN.PerformClick())
        Assert.True(f.IsDisposed)
        ' Without CF\TAXPREP in the copied tax data, even a start with a known preparer ends,
        ' after a message that the program has not been set up.
        File.Delete(Path.Combine(s.Root, "BELRITEC14", "CF", "TAXPREP"))
        f = s.Open({"pat", "START"})
        Assert.True(f.IsDisposed)
        Assert.Contains(s.Seen, Function(t) t.Contains("has not yet been setup"))
    End Sub

    <Fact>
    Public Sub ReloadsWhenAnotherProgramChangesTheFile()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            f.TopDTP.Value = Sched.Monday
            Application.DoEvents()
            ' Write replaces the whole file and numbers its records from 0 again, so BOB, CAROL
            ' and DAVE are gone and ERIN is added.
            s.Write(Sched.Record("pat", "ANN", "ADAMS", Sched.Monday.AddHours(9), 60),
                    Sched.Record("pat", "ERIN", "EVANS", Sched.Monday.AddHours(15), 30))
            ' The form sees the change on its own. The test waits until the items list holds the
            ' two new records.
            Pump(Function() f.items.Count = 2)
            Application.DoEvents()
            ' ANN at 9:00 and ERIN at 15:00 are both pat's on this Monday.
            Assert.Equal({"ANN", "ERIN"}, Sched.Shown(f))
        Finally
            Sched.Close(f)
        End Try
    End Sub

    <Fact>
    Public Sub DayWeekMonthAndPreparerViewsShowTheirDaysAndItems()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            f.Width = 1100
            ' Wednesday of this week in the day view is a single day, and pat's only item on it is
            ' BOB at 10:30.
            f.TopDTP.Value = Sched.Monday.AddDays(2)
            Application.DoEvents()
            Assert.Equal(1, f.Calendar1.Days.Length)
            Assert.Equal({"BOB"}, Sched.Shown(f))

            f.WeeklyViewTS.PerformClick()
            Application.DoEvents()
            ' The week view sets calendarView to 2 and includes this Monday.
            Assert.Equal(2, f.Calendar1.calendarView)
            Assert.Contains(Sched.Monday, f.Calendar1.Days.Select(Function(d) d.Date))
            ' The week shows pat's ANN and BOB. DAVE is nine days on, in next week, and CAROL is
            ' lee's.
            Assert.Equal({"ANN", "BOB"}, Sched.Shown(f))

            f.MonthlyViewTS.PerformClick()
            Application.DoEvents()
            Assert.Equal(4, f.Calendar1.calendarView)
            ' The month view selects from the first of the month.
            Assert.Equal(1, f.MonthView1.SelectionStart.Day)
            ' Contains rather than Equal, because depending on the date the month can also take in
            ' BOB and DAVE.
            Assert.Contains("ANN", Sched.Shown(f))

            ' Preparers side by side: the checked ones, each column its own items.
            f.DailyViewTS.PerformClick()
            f.TopDTP.Value = Sched.Monday
            f.PreparerView.PerformClick()
            Sched.Check(f, "pat")
            Sched.Check(f, "lee")
            Application.DoEvents()
            ' The preparer view sets calendarView to 3 and puts the two checked preparers side by
            ' side, so lee's CAROL shows beside pat's ANN.
            Assert.Equal(3, f.Calendar1.calendarView)
            Assert.Equal({"lee", "pat"}, f.Calendar1.prepListFull.OrderBy(Function(p) p).ToArray())
            Assert.Equal({"ANN", "CAROL"}, Sched.Shown(f))

            ' Next week through the date picker.
            f.DailyViewTS.PerformClick()
            f.TopDTP.Value = Sched.Monday.AddDays(9)
            Application.DoEvents()
            ' Monday+9 is next week's Wednesday, where DAVE at 14:00 is the only item.
            Assert.Equal(Sched.Monday.AddDays(9), f.Calendar1.Days(0).Date)
            Assert.Equal({"DAVE"}, Sched.Shown(f))
        Finally
            Sched.Close(f)
        End Try
    End Sub

    <Fact>
    Public Sub WorkingHoursFromTheDshFileAreHighlighted()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            f.TopDTP.Value = Sched.Monday
            Application.DoEvents()
            ' at finds the time unit of the first shown day that starts at Monday plus h hours and
            ' tells whether it is highlighted.
            Dim at = Function(h As Double) f.Calendar1.Days(0).TimeUnits.First(Function(u) u.Date = Sched.Monday.AddHours(h)).Highlighted
            ' pat.dsh: weekdays 9-12 and 13-17.
            Assert.True(at(9))
            ' 16.75 is 16:45, inside 13-17. 12.5 is 12:30, in the break, and 8 is before the
            ' start.
            Assert.True(at(16.75))
            Assert.False(at(12.5))
            Assert.False(at(8))
            ' Monday+5 is Saturday, which pat.dsh gives no hours, so no unit is highlighted.
            f.TopDTP.Value = Sched.Monday.AddDays(5)
            Application.DoEvents()
            Assert.DoesNotContain(f.Calendar1.Days(0).TimeUnits, Function(u) u.Highlighted)
        Finally
            Sched.Close(f)
        End Try
    End Sub
    <Fact>
    Public Sub ScrollingMovesThroughPreparersAndHoursAndCollapseWidensTheCalendar()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            f.TopDTP.Value = Sched.Monday
            f.PreparerView.PerformClick()
            Sched.Check(f, "admin")
            Sched.Check(f, "lee")
            Sched.Check(f, "pat")
            Dim wide = f.Calendar1.Width
            ' The first press of the collapse button widens the calendar. The second press
            ' restores it before the width test.
            f.CollapseBTN.PerformClick()
            Application.DoEvents()
            Assert.True(f.Calendar1.Width > wide)
            f.CollapseBTN.PerformClick()
            f.Width = 640   ' room for two preparers side by side
            Application.DoEvents()
            ' SetHScrollResize is private, so it is invoked by reflection to recount prepsInView
            ' and the scroll bar for the new width.
            f.GetType().GetMethod("SetHScrollResize", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, Nothing)
            Assert.Equal(2, f.Calendar1.prepsInView)
            Assert.True(f.HScrollBar1.Visible)
            Assert.Equal({"admin", "lee"}, f.Calendar1.Days.Select(Function(d) d.HeaderName.ToLower).ToArray())
            ' Scrolling moves the two columns from admin and lee to lee and pat, and the items
            ' follow the columns.
            f.HScrollBar1.Value = 3
            Application.DoEvents()
            Assert.Equal({"lee", "pat"}, f.Calendar1.Days.Select(Function(d) d.HeaderName.ToLower).ToArray())
            Assert.Equal({"ANN", "CAROL"}, Sched.Shown(f))

            f.VScrollBar1.Value = 40
            ' The private scroll handler is invoked by reflection with a ThumbPosition of 40, as a
            ' thumb drag sends it. The time units are then shifted up by that amount.
            f.GetType().GetMethod("VScrollBar1_Scroll", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.VScrollBar1, New ScrollEventArgs(ScrollEventType.ThumbPosition, 40)})
            Assert.Equal(-40, f.Calendar1.TimeUnitsOffset)
        Finally
            Sched.Close(f)
        End Try
    End Sub
End Class
