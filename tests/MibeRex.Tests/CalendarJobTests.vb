Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms.Calendar
Imports MibeRex

''' <summary>Opening, moving and deleting appointments on the calendar.</summary>
Public Class CalendarJobTests
    ' Raises one of the calendar control's item events, as a double-click, drag or Delete key does.
    Private Shared Sub Raise(f As Form1, name As String, item As CalendarItem)
        ' The handler is read by reflection from the calendar's private field with the event's
        ' name, then invoked with the calendar as sender. This runs the form's handlers without
        ' real mouse or keyboard input.
        Dim handler = CType(GetType(Calendar).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f.Calendar1), [Delegate])
        handler.DynamicInvoke(f.Calendar1, New CalendarItemEventArgs(item))
    End Sub

    Private Shared Function Record(s As Sched, n As Integer) As String
        Dim bytes = File.ReadAllBytes(s.Appts)
        ' The file must hold exactly the four starting records (4 × 641 = 2564 bytes). Record n is
        ' the 641 bytes starting at n × 641, so record 1 spans bytes 641–1281.
        Assert.Equal(4 * 641, bytes.Length)
        Return Text.Encoding.ASCII.GetString(bytes, n * 641, 641)
    End Function

    <Fact>
    Public Sub OpenedAppointmentIsSavedInItsOwnRecord()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            Dim seen = Sched.Answering(Sub() Raise(f, "ItemDoubleClick", f.items(0)),
                                      Sub(d)
                                          Dim a = TryCast(d, ApptDetail)
                                          If a Is Nothing Then
                                              All(d).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick()
                                              Return
                                          End If
                                          Assert.Equal("ANN", a.FirstNameTXT.Text)
                                          ' Moving the end to 10:30 is the change that must reach
                                          ' record 0 and no other.
                                          a.EndTimeDTP.Value = Sched.Monday.AddHours(10.5)
                                          a.TBSaveAppt.PerformClick()
                                      End Sub)
            Assert.Contains(Sched.Monday.AddHours(10.5).ToString("MM/dd/yyyy HH:mm:ss"), Record(s, 0))
            Assert.StartsWith("pat ", Record(s, 0))
        Finally
            Sched.Close(f)
        End Try
    End Sub

    <Fact>
    Public Sub PrivateAppointmentOpensOnlyForItsPreparer()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            ' items(2) is assigned to a preparer other than pat, who is the one signed in.
            f.items(2).privateFlag = True
            Dim seen = Sched.Answering(Sub() Raise(f, "ItemDoubleClick", f.items(2)), Sub(d) d.Close())
            ' Only the refusal message appears; the appointment dialog never opens.
            Assert.Equal(1, seen.Count)
            Assert.Contains("Only the preparers assigned", seen(0))
        Finally
            Sched.Close(f)
        End Try
    End Sub

    <Fact>
    Public Sub DraggedAppointmentIsWrittenInPlaceAndDeletedOneIsFlagged()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            ' Record 0 is kept before the drag, so the test can show that the write touched only
            ' the dragged record.
            Dim other = Record(s, 0)
            ' The drag moves item 1 to Friday from 8:00 to 8:45.
            f.items(1).StartDate = Sched.Monday.AddDays(4).AddHours(8)
            f.items(1).EndDate = Sched.Monday.AddDays(4).AddHours(8.75)
            Raise(f, "ItemDatesChanged", f.items(1))
            Assert.Contains(Sched.Monday.AddDays(4).AddHours(8).ToString("MM/dd/yyyy HH:mm:ss"), Record(s, 1))
            Assert.Equal(other, Record(s, 0))

            ' Deleting does not shrink the file: Record's length check still passes, and the
            ' fourth record is only flagged.
            Raise(f, "ItemDeleted", f.items(3))
            Dim reread = New FileHelpers.FileHelperEngine(Of Appointment)().ReadFile(s.Appts)
            Assert.Equal({False, False, False, True}, reread.Select(Function(a) a.deleted).ToArray())
        Finally
            Sched.Close(f)
        End Try
    End Sub
    <Fact>
    Public Sub DeleteInTheDialogAsksThenFlagsTheRecord()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            Dim seen = Sched.Answering(Sub() Raise(f, "ItemDoubleClick", f.items(1)),
                                      Sub(d)
                                          Dim a = TryCast(d, ApptDetail)
                                          If a Is Nothing Then
                                              ' The delete confirmation is answered with "Yes" or
                                              ' "OK", whichever button is present.
                                              All(d).OfType(Of Button)().First(Function(b) {"Yes", "OK"}.Contains(b.Text.Replace("&", ""))).PerformClick()
                                          Else
                                              a.TBDeleteAppt.PerformClick()
                                          End If
                                      End Sub)
            Assert.Contains(seen, Function(t) t.Contains("Delete the appointment with BOB BAKER"))
            Dim reread = New FileHelpers.FileHelperEngine(Of Appointment)().ReadFile(s.Appts)
            ' Only item 1's record, BOB BAKER's, is flagged.
            Assert.Equal({False, True, False, False}, reread.Select(Function(a) a.deleted).ToArray())
        Finally
            Sched.Close(f)
        End Try
    End Sub
End Class
