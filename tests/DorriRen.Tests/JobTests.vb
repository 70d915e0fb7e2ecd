Imports System.IO
Imports DorriRen.Tests.DorriRenRun

Public Class JobTests
    Private Shared ReadOnly Day As Date = Date.Today

    ' <user> 1: the user's own future appointments not yet exported go to Outlook.com and are marked
    ' exported in place; past, other preparers' and already exported ones stay.
    <Fact>
    Public Sub PushSendsOwnFutureApptsAndMarksThemExported()
        Using r As New DorriRenRun(Appt("pat", "ANN ADAMS", Day.AddDays(-1).AddHours(9)), Appt("pat", "BOB BAKER", Day.AddDays(2).AddHours(10)),
                                   Appt("lee", "CAROL CHEN", Day.AddDays(3).AddHours(11)), Appt("pat", "DAVE DIAZ", Day.AddDays(4).AddHours(14), exported:=True),
                                   Appt("pat", "ERIN EVANS", Day.AddDays(5).AddHours(13)))
            Dim length = New FileInfo(r.ApptsFile).Length
            Assert.Equal(0, r.Run("pat 1", SignIn(), Answer("DorriRen", "key Return")))
            Assert.Equal({"Sign in to Outlook.com", "DorriRen"}, r.Seen)
            Assert.Equal({Tuple.Create("BOB BAKER", New DateTimeOffset(Day.AddDays(2).AddHours(10))),
                          Tuple.Create("ERIN EVANS", New DateTimeOffset(Day.AddDays(5).AddHours(13)))}, r.EventList())
            Assert.Equal({False, True, False, True, True}, r.Appts().Select(Function(a) a.exported))
            Assert.Equal(length, New FileInfo(r.ApptsFile).Length)
        End Using
    End Sub

    ' <user> 1 <index>: that one appointment is sent, whoever's it is, and marked exported; its time
    ' goes to UTC with the offset of its own day (summer time in New York, though sent in winter).
    <Fact>
    Public Sub PushOneSendsThatAppt()
        Using r As New DorriRenRun(Appt("pat", "ANN ADAMS", Day.AddDays(2).AddHours(9)), Appt("lee", "CAROL CHEN", #7/10/2027 9:00 AM#))
            Environment.SetEnvironmentVariable("TZ", "America/New_York")
            Try
                Assert.Equal(0, r.Run("pat 1 1", SignIn(), Answer("Scheduler", "key Return")))
            Finally
                Environment.SetEnvironmentVariable("TZ", Nothing)
            End Try
            Assert.Equal({Tuple.Create("CAROL CHEN", New DateTimeOffset(#7/10/2027 1:00 PM#, TimeSpan.Zero))}, r.EventList())
            Assert.Equal({False, True}, r.Appts().Select(Function(a) a.exported))
        End Using
    End Sub

    ' <user> 2: the calendar's events of the coming year are listed, except those the schedule already
    ' holds as exported or imported; the ticked ones are added to appts.sch as the user's imported appointments.
    <Fact>
    Public Sub PullImportsTickedEventsNotYetInSchedule()
        Dim diaz = Day.AddDays(4).AddHours(14)
        Using r As New DorriRenRun(Appt("pat", "DAVE DIAZ", diaz, exported:=True))
            r.PutEvent("0", "Past", Day.AddDays(-42).AddHours(9))
            r.PutEvent("a", "DAVE DIAZ", diaz)
            r.PutEvent("b", "Dentist", Day.AddDays(10).AddHours(15))
            r.PutEvent("c", "Lunch", Day.AddDays(11).AddHours(12), "with Bob", "Main St")
            ' The last row only (Lunch).
            Assert.Equal(0, r.Run("pat 2", SignIn(), Answer("PullAppts", "key End", "key space", "key alt+i")))
            Dim appts = r.Appts()
            Assert.Equal({"DAVE DIAZ", "Lunch"}, appts.Select(Function(a) a.firstName))
            Dim lunch = appts(1)
            Assert.Equal({"pat", "with Bob", "Main St", "1"}, {lunch.preparer, lunch.comment, lunch.street, lunch.recordNumber.ToString()})
            Assert.True(lunch.imported)
            Assert.Equal({"I", "X"}, {lunch.apptType, lunch.clientStat})
            Assert.Equal(Day.AddDays(11).AddHours(12), lunch.start)
            Assert.Equal(Day.AddDays(11).AddHours(13), lunch.end)
            ' Select All now lists Dentist only.
            Assert.Equal(0, r.Run("pat 2", SignIn(), Answer("PullAppts", "key alt+s", "key alt+i")))
            Assert.Equal({"DAVE DIAZ", "Lunch", "Dentist"}, r.Appts().Select(Function(a) a.firstName))
        End Using
    End Sub

    ' A refused sign-in shows the service's error and imports nothing.
    <Fact>
    Public Sub PullWithRefusedSignInImportsNothing()
        Using r As New DorriRenRun(Appt("pat", "DAVE DIAZ", Day.AddDays(4).AddHours(14)))
            r.PutEvent("b", "Dentist", Day.AddDays(10).AddHours(15))
            Dim before = File.ReadAllBytes(r.ApptsFile)
            Assert.Equal(0, r.Run("pat 2", SignIn("wrong"), Answer("Scheduler", "key Return")))
            Assert.Equal({"Sign in to Outlook.com", "Scheduler"}, r.Seen)
            Assert.Equal(before, File.ReadAllBytes(r.ApptsFile))
        End Using
    End Sub

    ' Without the tax program's Config.14 the schedule folder is the scheduler's default, and the pull starts.
    <Fact>
    Public Sub PullStartsWithoutTheConfigFile()
        Using r As New DorriRenRun()
            File.Delete(Path.Combine(r.Root, "cf", "Config.14"))
            Assert.Equal(0, r.Run("pat 2", SignIn("wrong"), Answer("Scheduler", "key Return")))
            Assert.Equal({"Sign in to Outlook.com", "Scheduler"}, r.Seen)
        End Using
    End Sub

    ' SHUTDOWN: ends at once, with no window (a sign-in left unanswered would time out) and nothing written.
    <Fact>
    Public Sub ShutdownEndsAtOnce()
        Using r As New DorriRenRun(Appt("pat", "DAVE DIAZ", Day.AddDays(4).AddHours(14)))
            Dim before = File.ReadAllBytes(r.ApptsFile)
            Assert.Equal(0, r.Run("SHUTDOWN"))
            Assert.Equal(before, File.ReadAllBytes(r.ApptsFile))
        End Using
    End Sub
End Class
