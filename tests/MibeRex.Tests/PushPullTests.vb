Imports System.IO
Imports System.Xml.Linq
Imports FileHelpers
Imports Microsoft.Win32
Imports MibeRex

''' <summary>
''' Push/Pull with the external calendar of the settings (ExportCal): Google (SchInter's code,
''' stubs/GData), Outlook (stubs/OutlookInterop) and Outlook.com (DorriRen.exe beside MibeRex,
''' stubs/LiveSdk), each store in a folder of the test's own.
''' </summary>
Public Class PushPullTests
    ''' <summary>
    ''' This is the HKLM key whose Release value SetRelease reads and writes.
    ''' </summary>
    Private Const NdpKey = "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full"

    ' Future appointments: KIM (pat) is sent, LEO (lee) and MAY (pat, past) are not.
    Private Shared Function Scheduler(cal As Integer, store As String) As Tuple(Of Sched, Form1, String)
        Dim s As New Sched()
        ' Of the three records only KIM is both pat's and in the future, so KIM alone should be
        ' sent when pat pushes.
        s.Write(Sched.Record("pat", "KIM", "KING", Today.AddDays(2).AddHours(10), 60),
                Sched.Record("lee", "LEO", "LANE", Today.AddDays(2).AddHours(11), 60),
                Sched.Record("pat", "MAY", "MOORE", Today.AddDays(-2).AddHours(9), 30))
        ' The store folder sits under the test's own root, and the variable named by store points
        ' the calendar code at it.
        Dim folder = Directory.CreateDirectory(Path.Combine(s.Root, "store")).FullName
        Environment.SetEnvironmentVariable(store, folder)
        ' Each line is account|password: Answers signs in with the first account, and the
        ' Outlook.com sign-in types the second.
        File.WriteAllText(Path.Combine(folder, "accounts.txt"), "pat@example.com|secret-1" & vbLf & "pat@outlook.com|secret" & vbLf)
        ' googleUser is static, so it keeps its value across tests in this process, and setting it
        ' to Nothing makes each Google test sign in again.
        GetType(OComCal.PushPull).GetField("googleUser", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, Nothing)
        Dim f = s.Open({"pat", "START"})
        ' The values 1, 2 and 3 select Google, Outlook and Outlook.com in the tests below.
        f.settings.ExportCal = cal
        Return Tuple.Create(s, f, folder)
    End Function

    Private Shared Function Records(s As Sched) As Appointment()
        ' FileHelpers reads the appointment file in file order, so the indices follow the order in
        ' which records were written.
        Return New FileHelperEngine(Of Appointment)().ReadFile(s.Appts)
    End Function

    ''' <summary>Answers the Google sign-in with that password, imports all a pull lists, closes the rest.</summary>
    Private Shared Function Answers(Optional password As String = "secret-1") As Action(Of Form)
        Return Sub(d)
                   ' The sign-in box is matched by its title and its fields by control name, and
                   ' the password argument lets a test sign in wrongly.
                   If d.Text = "Sign in to Google Calendar" Then
                       All(d).First(Function(c) c.Name = "accountTXT").Text = "pat@example.com"
                       All(d).First(Function(c) c.Name = "passwordTXT").Text = password
                       Sched.Press(d, "Sign in")
                   ElseIf TypeOf d Is PullAppts Then
                       If DirectCast(d, PullAppts).ListView1.Items.Count = 0 Then Return   ' an error closes it itself
                       Sched.Press(d, "Select All")
                       Sched.Press(d, "Import")
                   ElseIf Not TypeOf d Is PushAppts Then
                       d.Close()
                   End If
               End Sub
    End Function

    ''' <summary>
    ''' Google push must send KIM alone and mark only that row exported, and the pull must import an
    ''' event written into the same calendar folder.
    ''' </summary>
    <Fact>
    Public Sub GooglePushSendsOwnFutureApptsAndPullImportsANewEvent()
        Dim t = Scheduler(1, "GDATA_STANDIN_FOLDER")
        Dim f = t.Item2
        Try
            Dim seen = Sched.Answering(Sub() f.SendApptsBTN.PerformClick(), Answers())
            Assert.Contains(seen, Function(x) x.Contains("Sent 1 of 1"))
            ' The calendar folder sits under the account name twice.
            Dim cal = Path.Combine(t.Item3, "pat@example.com", "pat@example.com")
            Assert.Equal({"KIM KING"}, Directory.GetFiles(cal, "*.xml").Select(Function(x) XElement.Load(x).<title>.Value))
            ' The flags are in written order: KIM, LEO, MAY.
            Assert.Equal({True, False, False}, Records(t.Item1).Select(Function(a) a.exported))

            Dim start = Today.AddDays(5).AddHours(12)
            ' The event is written in the same form the push used, and ToString("s") gives a
            ' sortable local time with no offset.
            Call New XElement("event", New XAttribute("status", "http://schemas.google.com/g/2005#event.confirmed"), New XElement("title", "Google lunch"),
                              New XElement("content", "with Sam"), New XElement("where", New XAttribute("valueString", "Cafe")),
                              New XElement("when", New XAttribute("startTime", start.ToString("s")), New XAttribute("endTime", start.AddMinutes(90).ToString("s")))).Save(Path.Combine(cal, "lunch.xml"))
            Sched.Answering(Sub() f.PullApptsBTN.PerformClick(), Answers())
            Dim got = Records(t.Item1).Last()
            ' The event's title, content and where are expected to land in companyName, comment
            ' and street.
            Assert.Equal({"Google lunch", "with Sam", "Cafe"}, {got.companyName, got.comment, got.street})
            Assert.Equal({start, start.AddMinutes(90)}, {got.start, got.end})
            Assert.True(got.imported)
        Finally
            Sched.Close(f)
        End Try
    End Sub

    ''' <summary>
    ''' A wrong password must stop both directions: the error is shown, KIM stays unexported and the
    ''' pull adds no row to the three.
    ''' </summary>
    <Fact>
    Public Sub GoogleRefusedSignInSendsAndImportsNothing()
        Dim t = Scheduler(1, "GDATA_STANDIN_FOLDER")
        Dim f = t.Item2
        Try
            Dim seen = Sched.Answering(Sub() f.SendApptsBTN.PerformClick(), Answers("wrong"))
            Assert.Contains(seen, Function(x) x.Contains("*ERROR: Invalid credentials"))
            Assert.Contains(seen, Function(x) x.Contains("Sent 0 of 1"))
            Assert.False(Records(t.Item1)(0).exported)
            seen = Sched.Answering(Sub() f.PullApptsBTN.PerformClick(), Answers("wrong"))
            Assert.Contains(seen, Function(x) x.Contains("*ERROR: Invalid credentials"))
            Assert.Equal(3, Records(t.Item1).Length)
        Finally
            Sched.Close(f)
        End Try
    End Sub

    ''' <summary>
    ''' For Outlook, the test runs a push, then one appointment pushed as it is saved, and after a
    ''' restart a pull that must bring in only the new item.
    ''' </summary>
    <Fact>
    Public Sub OutlookPushAndPullAndOneApptPushedOnSave()
        Dim t = Scheduler(2, "OUTLOOK_STANDIN_FOLDER")
        Dim f = t.Item2
        ' Subjects are sorted so that the comparison does not depend on file order.
        Dim subjects = Function() Directory.GetFiles(t.Item3, "*.xml").Select(Function(x) XElement.Load(x).<Subject>.Value).OrderBy(Function(x) x).ToArray()
        Try
            Sched.Answering(Sub() f.SendApptsBTN.PerformClick(), Answers())
            Assert.Equal({"KIM KING"}, subjects())

            ' A new appointment saved with "Send to external calendar on save" ticked, its time picked with milliseconds as Now has them.
            Dim start = Today.AddDays(3).AddHours(15)
            Sched.Answering(Sub() f.NewApptBTN.PerformClick(),
                            Sub(d)
                                Dim a = TryCast(d, ApptDetail)
                                If a Is Nothing Then
                                    ' The saved-message box is answered Yes, and every other box
                                    ' goes to Answers, which also handles any push dialogs.
                                    If Sched.Message(d).StartsWith("Appointment has been saved") Then Sched.Press(d, "Yes") Else Answers()(d)
                                    Return
                                End If
                                a.FirstNameTXT.Text = "GINA"
                                a.LastNameTXT.Text = "GRAY"
                                ' The selection is cleared first so that pat is the only preparer.
                                a.PrepsLB.ClearSelected()
                                a.PrepsLB.SelectedItems.Add("pat")
                                a.ApptDateDTP.Value = start.Date
                                a.StartTimeDTP.Value = start.AddMilliseconds(814)
                                a.EndTimeDTP.Value = start.AddMinutes(45)
                                a.PushCHK.Checked = True
                                a.TBSaveAppt.PerformClick()
                            End Sub)
            Assert.Equal({"GINA GRAY", "KIM KING"}, subjects())
            ' Index 3 is GINA, since it follows the three records Scheduler wrote.
            Assert.True(Records(t.Item1)(3).exported)

            ' After a restart the pull offers only what the schedule does not hold.
            Sched.Close(f)
            ' Reopening from the same Sched reads the same files, and ExportCal is set again on
            ' the new form's settings.
            f = t.Item1.Open({"pat", "START"})
            f.settings.ExportCal = 2
            Call New XElement("Appointment", New XElement("Subject", "Outlook review"), New XElement("Location", "Room 2"),
                              New XElement("Start", start.AddDays(1)), New XElement("End", start.AddDays(1).AddMinutes(30))).Save(Path.Combine(t.Item3, "review.xml"))
            Sched.Answering(Sub() f.PullApptsBTN.PerformClick(), Answers())
            Dim got = Records(t.Item1)
            ' There are five rows: the four already held plus the review, so KIM and GINA, already
            ' in the store, were not imported again.
            Assert.Equal(5, got.Length)
            Assert.Equal({"Outlook review", "Room 2"}, {got(4).companyName, got(4).street})
            Assert.True(got(4).imported)
        Finally
            Sched.Close(f)
        End Try
    End Sub

    ''' <summary>The framework release the Outlook.com path reads, written as the framework's installer does; returns the old one.</summary>
    Private Shared Function SetRelease(value As Object) As Object
        ' CreateSubKey opens the key or creates it, and old is Nothing when no Release value
        ' existed.
        Using k = Registry.LocalMachine.CreateSubKey(NdpKey)
            Dim old = k.GetValue("Release")
            k.SetValue("Release", value)
            Return old
        End Using
    End Function

    Private Shared Function XDo(args As String) As String
        ' Standard output is read to the end before WaitForExit, so a full pipe cannot stall
        ' xdotool.
        Using x = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim output = x.StandardOutput.ReadToEnd()
            x.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>Answers DorriRen.exe's windows (another process, while MibeRex waits for it) in order by title with xdotool commands.</summary>
    Private Shared Function Drive(ParamArray steps()() As String) As Task
        ' Windows owned by this process are skipped, so a MibeRex form with the same title is
        ' never answered in place of DorriRen's.
        Dim own = Process.GetCurrentProcess().Id.ToString()
        Return Task.Run(Sub()
                            ' A single 60-second deadline covers all the steps, and it is polled
                            ' every 300 ms.
                            Dim until = Date.Now.AddSeconds(60)
                            For Each st In steps
                                Dim w As String = Nothing
                                While w Is Nothing AndAlso Date.Now < until
                                    Threading.Thread.Sleep(300)
                                    ' The title is anchored with ^ and $ so that only a
                                    ' whole-title match counts, and the first visible match not
                                    ' owned by this process is taken.
                                    w = XDo("search --onlyvisible --name ""^" & st(0) & "$""").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).
                                        FirstOrDefault(Function(x) XDo("getwindowpid " & x).Trim() <> own)
                                End While
                                ' A window that never appears ends the driver without error,
                                ' leaving later steps undone, and the test's asserts then fail.
                                If w Is Nothing Then Return
                                ' The pause lets the window settle before it is raised and focused
                                ' and the step's commands are sent 200 ms apart.
                                Threading.Thread.Sleep(700)
                                XDo("windowraise " & w & " windowfocus --sync " & w)
                                For Each c In st.Skip(1)
                                    XDo(c)
                                    Threading.Thread.Sleep(200)
                                Next
                            Next
                        End Sub)
    End Function

    ''' <summary>
    ''' For Outlook.com, with this release value, push and pull run DorriRen.exe, whose windows
    ''' Drive answers from outside while Answering handles this process's boxes.
    ''' </summary>
    <Fact>
    Public Sub OutlookComPushAndPullRunDorriRenBesideMibeRex()
        Dim old = SetRelease(528040)
        Dim t = Scheduler(3, "LIVE_STANDIN_FOLDER")
        Dim f = t.Item2
        ' The sign-in types the account, tabs to the password and submits, using the second line
        ' of accounts.txt.
        Dim signIn = {"Sign in to Outlook.com", "type pat@outlook.com", "key Tab", "type secret", "key Return"}
        Try
            Dim driver = Drive(signIn, {"DorriRen", "key Return"})
            Sched.Answering(Sub() f.SendApptsBTN.PerformClick(), Answers())
            ' The test waits after Answering returns so that every DorriRen step has run before
            ' the store is checked.
            driver.Wait()
            Dim events = Path.Combine(t.Item3, "pat@outlook.com", "events")
            Assert.Equal({"KIM KING"}, Directory.GetFiles(events, "*.xml").Select(Function(x) XElement.Load(x).<name>.Value))
            Assert.True(Records(t.Item1)(0).exported)

            Dim start = Today.AddDays(6).AddHours(11)
            ' start_time and end_time carry the local offset (zzz), so the imported start is
            ' compared with the local start.
            Call New XElement("event", New XElement("name", "Outlook.com call"), New XElement("description", ""),
                              New XElement("start_time", New DateTimeOffset(start).ToString("yyyy-MM-ddTHH:mm:sszzz")),
                              New XElement("end_time", New DateTimeOffset(start.AddMinutes(30)).ToString("yyyy-MM-ddTHH:mm:sszzz")),
                              New XElement("location", "")).Save(Path.Combine(events, "call.xml"))
            ' These pull steps answer DorriRen's own PullAppts window with alt+s and then alt+i.
            driver = Drive(signIn, {"PullAppts", "key alt+s", "key alt+i"})
            Sched.Answering(Sub() f.PullApptsBTN.PerformClick(), Answers())
            driver.Wait()
            Dim got = Records(t.Item1).Last()
            Assert.Equal("Outlook.com call", got.firstName)   ' DorriRen's own place for the title
            Assert.Equal(start, got.start)
            Assert.True(got.imported)
        Finally
            Sched.Close(f)
            ' The earlier release is written back only when one existed.
            If old IsNot Nothing Then SetRelease(old)
        End Try
    End Sub

    ''' <summary>
    ''' With release 378388, both buttons must show the 4.5 message and no account folder may appear
    ''' in the store.
    ''' </summary>
    <Fact>
    Public Sub OutlookComNeedsFramework45()
        Dim old = SetRelease(378388)
        Dim t = Scheduler(3, "LIVE_STANDIN_FOLDER")
        Dim f = t.Item2
        Try
            Dim seen = Sched.Answering(Sub() f.SendApptsBTN.PerformClick(), Answers())
            Assert.Contains(seen, Function(x) x.Contains("requires the .NET Framework 4.5"))
            seen = Sched.Answering(Sub() f.PullApptsBTN.PerformClick(), Answers())
            Assert.Contains(seen, Function(x) x.Contains("requires the .NET Framework 4.5"))
            Assert.False(Directory.Exists(Path.Combine(t.Item3, "pat@outlook.com")))
        Finally
            Sched.Close(f)
            ' With no earlier value, 528040 is written, the value the Outlook.com test runs with.
            SetRelease(If(old, 528040))
        End Try
    End Sub

    <Fact>
    Public Sub RemoveImportedDeletesEveryonesImportedAppts()
        Dim s As New Sched()
        ' This is lee's row, with empty names and marked imported, while pat is logged in, so
        ' deleting it shows removal is not limited to the user's own rows.
        Dim imp = Sched.Record("lee", "", "", Today.AddDays(1).AddHours(9), 30)
        imp.companyName = "Pulled"
        imp.imported = True
        ' Write here holds just these two rows, so Records returns two in this order.
        s.Write(Sched.Record("pat", "ANN", "ADAMS", Today.AddHours(9), 60), imp)
        Dim f = s.Open({"pat", "START"})
        Try
            Sched.Answering(Sub() f.RemoveImportedBTN.PerformClick(), Sub(d) Sched.Press(d, "Yes"))
            ' Only the imported row is deleted.
            Assert.Equal({False, True}, Records(s).Select(Function(a) a.deleted))
        Finally
            Sched.Close(f)
        End Try
    End Sub
End Class
