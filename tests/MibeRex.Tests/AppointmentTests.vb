Imports System.IO
Imports MibeRex

''' <summary>New appointments through the appointment dialog, saved by SaveAppointment's rules.</summary>
Public Class AppointmentTests
    ''' <summary>Fills the dialog (first name, preparers, day and times) and saves; "Yes" to leave it, answer to other questions.</summary>
    Private Shared Function Filling(first As String, preps As String(), start As Date, minutes As Integer, Optional question As String = "Yes") As Action(Of Form)
        ' Builds the handler that Sched.Answering gets for every dialog the click opens. A dialog
        ' that is not ApptDetail is a question: the text starting "Appointment has been saved" is
        ' answered "Yes" so the dialog can be left, and any other question gets the caller's
        ' answer, which defaults to "Yes" as well.
        Return Sub(d)
                   Dim a = TryCast(d, ApptDetail)
                   If a Is Nothing Then
                       Dim msg = Sched.Message(d)
                       Sched.Press(d, If(msg.StartsWith("Appointment has been saved"), "Yes", question))
                       Return
                   End If
                   a.FirstNameTXT.Text = first
                   a.LastNameTXT.Text = "TEST"
                   a.PrepsLB.ClearSelected()
                   For Each p In preps
                       a.PrepsLB.SelectedItems.Add(p)
                   Next
                   ' The day and the start and end times are separate pickers. For start Tuesday
                   ' 13:00 and minutes 45, the date picker gets Tuesday, the start picker gets
                   ' 13:00 and the end picker gets 13:45.
                   a.ApptDateDTP.Value = start.Date
                   a.StartTimeDTP.Value = start
                   a.EndTimeDTP.Value = start.AddMinutes(minutes)
                   a.TBSaveAppt.PerformClick()
               End Sub
    End Function

    Private Shared Function Records(s As Sched) As String()
        ' Each record takes 641 bytes in the file, so the length must be a whole multiple. The
        ' four starting records make 2564 bytes and five make 3205. The records are then split on
        ' CRLF, and empty pieces are dropped.
        Dim bytes = File.ReadAllBytes(s.Appts)
        Assert.Equal(0, bytes.Length Mod 641)
        Return Text.Encoding.ASCII.GetString(bytes).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Public Sub NewAppointmentIsAddedToTheFileAsACrlfRecord()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            Dim start = Sched.Monday.AddDays(1).AddHours(13)
            Sched.Answering(Sub() f.NewApptBTN.PerformClick(), Filling("GINA", {"pat"}, start, 45))
            Dim recs = Records(s)
            Assert.Equal(5, recs.Length)
            Assert.Contains("GINA", recs(4))
            ' Start and end are written one after the other with no separator, for example
            ' "…13:00:00" followed at once by "…13:45:00".
            Assert.Contains(start.ToString("MM/dd/yyyy HH:mm:ss") & start.AddMinutes(45).ToString("MM/dd/yyyy HH:mm:ss"), recs(4))
            ' The record begins with the preparer, followed by padding.
            Assert.StartsWith("pat ", recs(4))
            ' recordNumber is the zero-based slot in the file, so the fifth record is number 4,
            ' the same row as recs(4).
            Assert.Equal(4, f.items(4).recordNumber)
        Finally
            Sched.Close(f)
        End Try
    End Sub

    <Fact>
    Public Sub SeveralPreparersMakeOneGroupRowEach()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            Dim start = Sched.Monday.AddDays(3).AddHours(15)
            Sched.Answering(Sub() f.NewApptBTN.PerformClick(), Filling("HAL", {"pat", "lee"}, start, 30))
            ' The first four items come from the starting file. Anything after them was made by
            ' this save.
            Dim made = f.items.Skip(4).ToList()
            ' The preparers are trimmed of their padding and sorted, so the order the rows were
            ' written in does not matter.
            Assert.Equal({"lee", "pat"}, made.Select(Function(i) i.preparer.Trim).OrderBy(Function(p) p).ToArray())
            Assert.True(made.All(Function(i) i.groupFlag AndAlso i.groupGUID <> "" AndAlso i.groupGUID = made(0).groupGUID AndAlso i.StartDate = start))
            ' One row per preparer: 4 starting records plus 2 new ones make 6.
            Assert.Equal(6, Records(s).Length)
        Finally
            Sched.Close(f)
        End Try
    End Sub

    <Fact>
    Public Sub OverlapIsAskedAboutAndNotSavedWhenDeclined()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            ' Here the handler is built inline: the dialog is filled and then closed, and every
            ' question it raises is answered "No".
            Dim seen = Sched.Answering(Sub() f.NewApptBTN.PerformClick(), Sub(d)
                                                                            If TypeOf d Is ApptDetail Then
                                                                                ' Monday 9:30 to 10:00 falls inside an existing
                                                                                ' appointment of pat's, the one with ANN ADAMS.
                                                                                Filling("IVY", {"pat"}, Sched.Monday.AddHours(9.5), 30)(d)
                                                                                d.Close()
                                                                            Else
                                                                                Sched.Press(d, "No")   ' the overlap, then leaving unsaved
                                                                            End If
                                                                        End Sub)
            Assert.Contains(seen, Function(t) t.Contains("ANN ADAMS"))
            ' Both answers were "No", so the file still holds only the four starting records.
            Assert.Equal(4, Records(s).Length)
        Finally
            Sched.Close(f)
        End Try
    End Sub
    <Fact>
    Public Sub WeeklyRecurrenceGetsOneRowPerWeekUntilItsEnd()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            Dim start = Sched.Monday.AddDays(1).AddHours(16)
            Dim fill = Filling("JOE", {"pat"}, start, 30)
            Sched.Answering(Sub() f.NewApptBTN.PerformClick(),
                            Sub(d)
                                ' As the recurrence dialog leaves it: weekly until two weeks on.
                                If TypeOf d Is ApptDetail Then
                                    ' The dialog's Tag stands in for what the recurrence dialog
                                    ' would leave: type "W" with an end 14 days on. The dialog is
                                    ' then filled as usual.
                                    d.Tag = New System.Windows.Forms.Calendar.CalendarItem(f.Calendar1) With {
                                        .recurrenceType = "W", .recurrenceGUID = Guid.NewGuid.ToString, .recurrenceEnd = start.AddDays(14)}
                                End If
                                fill(d)
                            End Sub)
            Dim made = f.items.Skip(4).ToList()
            ' The end date counts: start, +7 and +14 give three rows.
            Assert.Equal({start, start.AddDays(7), start.AddDays(14)}, made.Select(Function(i) i.StartDate).OrderBy(Function(x) x).ToArray())
            Assert.True(made.All(Function(i) i.recurrenceGUID = made(0).recurrenceGUID AndAlso i.recurrenceGUID <> ""))
            ' Four starting records plus three weekly rows make seven.
            Assert.Equal(7, Records(s).Length)
        Finally
            Sched.Close(f)
        End Try
    End Sub
End Class
