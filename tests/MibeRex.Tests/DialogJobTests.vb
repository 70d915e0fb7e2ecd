Imports System.IO
Imports MibeRex

''' <summary>The appointment dialog's look-ups through the tax program, and Setup.</summary>
Public Class DialogJobTests
    <Fact>
    Public Sub ClientIdFillsFromTheReturnAndZipGivesCityAndState()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            Dim got As New List(Of String)
            Sched.Answering(Sub() f.NewApptBTN.PerformClick(),
                            Sub(d)
                                Dim a = TryCast(d, ApptDetail)
                                If a Is Nothing Then
                                    ' "auto fill from the tax return?" yes; leaving unsaved: no.
                                    Sched.Press(d, If(Sched.Message(d).Contains("auto fill"), "Yes", "No"))
                                    Return
                                End If
                                Try
                                    ' Setting the ID text is what starts the look-up.
                                    a.IDTXT.Text = "555667777"   ' CHEN: in the index, no return: nothing to fill
                                    got.Add(a.FirstNameTXT.Text)
                                    ' BOB's ID fills the name, the company, the city and the state
                                    ' from his return.
                                    a.IDTXT.Text = "222334444"
                                    got.AddRange({a.FirstNameTXT.Text, a.LastNameTXT.Text, a.CompanyNameTXT.Text, a.CityTXT.Text, a.STTXT.Text})
                                    ' The zip look-up then replaces the city and state from the
                                    ' return: CHICAGO, IL becomes NEW YORK, NY.
                                    a.ZipTXT.Text = "10001"
                                    got.AddRange({a.CityTXT.Text, a.STTXT.Text})
                                Finally
                                    a.Close()   ' also when a look-up throws
                                End Try
                            End Sub)
            ' The first entry is empty because CHEN's ID filled nothing.
            Assert.Equal({"", "BOB", "BAKER", "BAKER BAKERY", "CHICAGO", "IL", "NEW YORK", "NY"}, got)
        Finally
            Sched.Close(f)
        End Try
    End Sub

    <Fact>
    Public Sub SetupKeepsThePreparersSettingsAndTheCalendarTakesThem()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            Sched.Answering(Sub() f.SetupBTN.PerformClick(),
                            Sub(d)
                                Dim st = CType(d, FrmSettings)
                                ' Index 1 of the increments list is read back below as a time
                                ' scale of 30.
                                st.IncrementsCMB.SelectedIndex = 1
                                st.WhichCalendarCMB.SelectedIndex = 2
                                st.SaveBTN.PerformClick()
                            End Sub)
            ' The settings are kept per preparer in "<preparer>.set" as one pipe-separated line.
            ' Only a fixed start of that line is checked.
            Dim line = File.ReadAllText(Path.Combine(s.Folder, "pat.set"))
            Assert.StartsWith("2|1|False|10|True|False|0|2|", line)
            ' The time scale takes effect on the open form at once.
            Assert.Equal(30, CInt(f.Calendar1.TimeScale))
            Sched.Close(f)
            ' The calendar view is checked only after reopening, so it must come from the saved
            ' file. Index 2 of the list gives view 4.
            f = s.Open({"pat", "START"})
            Assert.Equal(4, f.Calendar1.calendarView)
        Finally
            Sched.Close(f)
        End Try
    End Sub

    ' Reminders on: the next start hands the preparer and the schedule folder to Reminder.exe beside the program.
    <Fact>
    Public Sub RemindersOnStartTheReminderProgramForThePreparer()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Sched.Answering(Sub() f.SetupBTN.PerformClick(),
                        Sub(d)
                            CType(d, FrmSettings).RemindersCHK.Checked = True
                            CType(d, FrmSettings).SaveBTN.PerformClick()
                        End Sub)
        Sched.Close(f)
        Dim log = Path.Combine(Sched.Out, "Reminder.log")
        ' Lines already in the log from earlier runs are counted, so only what this start adds is
        ' checked.
        Dim had = If(File.Exists(log), File.ReadAllLines(log).Length, 0)
        f = s.Open({"pat", "START"})
        Try
            ' Reminder.exe runs in a separate process, so the test polls until the log grows.
            Pump(Function() File.Exists(log) AndAlso File.ReadAllLines(log).Length > had)
            ' Exactly one new line, quoted: "pat|" followed by the schedule folder.
            Assert.Equal({"""pat|" & f.schedDir & """"}, File.ReadAllLines(log).Skip(had))
        Finally
            Sched.Close(f)
        End Try
    End Sub

    <Fact>
    Public Sub SearchFindsAppointmentsButNotOthersPrivateOnesAndSortsByColumn()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            ' Marking lee's appointment private is what must keep it out of the results for pat.
            f.items(2).privateFlag = True   ' lee's
            Dim found As New List(Of String)
            Sched.Answering(Sub() f.SearchBTN.PerformClick(),
                            Sub(d)
                                Dim a = CType(d, AppointmentSearch)
                                ' Searching from the Sunday before Monday takes in all of the
                                ' starting week.
                                a.AfterDTP.Value = Sched.Monday.AddDays(-1)
                                a.SearchTermTXT.Text = "A"
                                a.SearchBTN.PerformClick()
                                ' Sorting column 0 in descending order fixes the order of the
                                ' names read from column 1.
                                a.lvwItemsFound.ListViewItemSorter = New ListViewComparer(0, SortOrder.Descending)
                                a.lvwItemsFound.Sort()
                                found.AddRange(a.lvwItemsFound.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text))
                                a.Close()
                            End Sub)
            ' Three matches are listed; lee's private appointment is not among them.
            Assert.Equal({"DAVE DIAZ", "BOB BAKER", "ANN ADAMS"}, found)
        Finally
            Sched.Close(f)
        End Try
    End Sub
    <Fact>
    Public Sub PreparerScheduleSetupFromSetupRewritesTheDshFile()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Dim dsh = Path.Combine(s.Folder, "pat.dsh")
        Dim before = File.ReadAllLines(dsh)
        ' The file is back-dated a day, so a write time within the last minute proves Setup wrote
        ' it again.
        File.SetLastWriteTime(dsh, Now.AddDays(-1))
        Try
            Dim seen = Sched.Answering(Sub() f.SetupBTN.PerformClick(),
                                      Sub(d)
                                          If TypeOf d Is FrmSettings Then
                                              CType(d, FrmSettings).ScheduleSetupBTN.PerformClick()
                                              d.Close()
                                          ElseIf TypeOf d Is FrmScheduleSetup Then
                                              CType(d, FrmScheduleSetup).OkBTN.PerformClick()
                                          Else
                                              ' Any other prompt is answered "Yes" or "OK" if it
                                              ' has one of those buttons, and is closed otherwise.
                                              Dim yes = All(d).OfType(Of Button)().FirstOrDefault(Function(b) {"Yes", "OK"}.Contains(b.Text.Replace("&", "")))
                                              If yes Is Nothing Then d.Close() Else yes.PerformClick()
                                          End If
                                      End Sub)
            Assert.Contains(seen, Function(t) t.StartsWith("MibeRex - Setup Preparer Schedule"))
            ' Saved again as loaded: pat's weekday hours 9-12 and 13-17.
            Assert.True(File.GetLastWriteTime(dsh) > Now.AddMinutes(-1))
            ' The rewrite must keep the same content. Trailing spaces are ignored when comparing.
            Assert.Equal(before.Select(Function(l) l.TrimEnd()), File.ReadAllLines(dsh).Select(Function(l) l.TrimEnd()))
        Finally
            Sched.Close(f)
        End Try
    End Sub
    <Fact>
    Public Sub PrintMakesTheDaysGridAsHtmlAndOpensIt()
        Dim s As New Sched()
        ' The page opens through xdg-open: a stand-in first on PATH keeps a copy.
        Dim bin = Directory.CreateDirectory(Path.Combine(s.Root, "bin")).FullName
        Dim copy = Path.Combine(s.Root, "printed.html")
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "cp ""$1"" '" & copy & "'" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(bin, "xdg-open") & """").WaitForExit()
        Dim oldPath = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & oldPath)
        Dim f = s.Open({"pat", "START"})
        Try
            f.TopDTP.Value = Sched.Monday
            ' The form's pending events are then processed, so the scroll setting takes effect
            ' before Print is pressed.
            f.settings.CalendarScroll = 10   ' the times open at 9:00 AM, shown in this system's format
            Application.DoEvents()
            Dim shownStart As String = Nothing
            Dim seen = Sched.Answering(Sub() f.PrintBTN.PerformClick(), Sub(d)
                                                                 Dim t = TryCast(d, FrmSelectTimes)
                                                                 If t Is Nothing Then d.Close() : Return
                                                                 ' The time the dialog first shows is kept, so it can
                                                                 ' be checked against 9:00 below.
                                                                 shownStart = t.cbStartTime.Text
                                                                 ' Index 1 starts the printed grid at midnight, so
                                                                 ' morning appointments such as ANN's are included.
                                                                 t.cbStartTime.SelectedIndex = 1   ' from midnight
                                                                 t.OkBTN.PerformClick()
                                                             End Sub)
            Pump(Function() File.Exists(copy), 10)
            ' If no copy appears, the failure message lists every dialog text that was seen.
            Assert.True(File.Exists(copy), String.Join(" / ", seen))
            ' The expected time uses the same "t" format, so the check holds under any system time
            ' format.
            Assert.Equal(New Date(2000, 1, 1, 9, 0, 0).ToString("t"), shownStart)
            Dim html = File.ReadAllText(copy)
            Assert.Contains("ANN", html)
            Assert.DoesNotContain("CAROL", html)
        Finally
            Environment.SetEnvironmentVariable("PATH", oldPath)
            Sched.Close(f)
        End Try
    End Sub
End Class
