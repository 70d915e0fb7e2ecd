Imports MibeRex

''' <summary>Find the next free slot from the appointment dialog (the preparer's .dsh schedule).</summary>
Public Class FindNextTests
    ' The quick list offers pat's openings from now on; picking the first puts its date and
    ' start time in the appointment, with the default length (settings.ApptDuration) after it,
    ' 15 minutes for a length below 0.
    <Theory>
    <InlineData(2)>
    <InlineData(-1)>
    Public Sub PickingAnOpeningFromTheQuickListFillsTheAppointment(length As Integer)
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Dim first As Date, count As Integer, got As Date(), done As Boolean
        Try
            ' Both data rows expect an end 15 minutes after the start, so the setting 2 and the
            ' below-zero -1 are asserted to give the same length.
            f.settings.ApptDuration = length
            ' The lambda given to Sched.Answering tells the dialogs apart by type: the appointment
            ' dialog, the find dialog its Find Next opens, and any other box, such as the save
            ' prompt that closing the appointment raises.
            Dim seen = Sched.Answering(Sub() f.NewApptBTN.PerformClick(),
                            Sub(d)
                                Dim q = TryCast(d, FrmFindAvailableAppt)
                                If q IsNot Nothing Then
                                    q.TabControl1.SelectedIndex = 1   ' the Quick List tab (its OK is not clicked while hidden)
                                    ' DoEvents lets the tab switch be handled before the quick
                                    ' list is read, and count and the first entry are kept for the
                                    ' asserts made after the dialogs close.
                                    Application.DoEvents()
                                    count = q.lvQuickView.Items.Count
                                    q.lvQuickView.Items(0).Selected = True
                                    ' The item text is parsed with CDate, so the list must show a
                                    ' date and time that the current culture can read.
                                    first = CDate(q.lvQuickView.Items(0).Text)
                                    q.btnOkQuickList.PerformClick()
                                    Return
                                End If
                                Dim a = TryCast(d, ApptDetail)
                                If a Is Nothing Then   ' "No" to saving on close
                                    ' The button is found by its text with the & access-key marker
                                    ' stripped, and a box without a No button is simply closed.
                                    Dim b = All(d).OfType(Of Button)().FirstOrDefault(Function(x) x.Text.Replace("&", "") = "No")
                                    If b Is Nothing Then d.Close() Else b.PerformClick()
                                    Return
                                End If
                                ' Pat is chosen as preparer before Find Next so that the openings
                                ' searched are pat's.
                                a.PrepsLB.SelectedItem = "pat"
                                a.TBFindNextAppt.PerformClick()
                                ' These values are read after Find Next returns, once the find
                                ' dialog's branch above has picked the opening.
                                got = {a.ApptDateDTP.Value.Date, a.StartTimeDTP.Value, a.EndTimeDTP.Value}
                                done = True
                                a.Close()
                            End Sub)
            ' done is set only in the appointment branch, and the texts Answering collected are
            ' joined to form the failure message.
            Assert.True(done, String.Join(" / ", seen))
            Assert.True(count > 0 AndAlso first > Now)
            Assert.Equal(first.Date, got(0))
            Assert.Equal(first.TimeOfDay, got(1).TimeOfDay)
            ' The expected end is the picked start plus 15 minutes.
            Assert.Equal(first.AddMinutes(15).TimeOfDay, got(2).TimeOfDay)
        Finally
            Sched.Close(f)
        End Try
    End Sub

    ' A 75-minute opening is not offered across pat's lunch break (12:00 to 1:00 PM).
    <Fact>
    Public Sub OpeningsDoNotRunAcrossTheLunchBreak()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Dim starts As New List(Of Date)
        Try
            f.settings.ApptDuration = 12
            Sched.Answering(Sub() f.NewApptBTN.PerformClick(),
                            Sub(d)
                                Dim q = TryCast(d, FrmFindAvailableAppt)
                                If q IsNot Nothing Then
                                    q.TabControl1.SelectedIndex = 1
                                    Application.DoEvents()
                                    starts.AddRange(q.lvQuickView.Items.Cast(Of ListViewItem).Select(Function(i) CDate(i.Text)))
                                    ' The find dialog is closed without OK, so the appointment
                                    ' takes no opening.
                                    q.Close()
                                    Return
                                End If
                                Dim a = TryCast(d, ApptDetail)
                                ' Any box other than the appointment, such as the save prompt on
                                ' close, is answered through Sched.No.
                                If a Is Nothing Then Sched.No(d) : Return
                                a.PrepsLB.SelectedItem = "pat"
                                a.TBFindNextAppt.PerformClick()
                                a.Close()
                            End Sub)
            Assert.NotEmpty(starts)
            ' With 75 minutes, 10:45 is the latest start that ends by noon (10:45 + 1:15 = 12:00),
            ' and 13:00 is the first start after lunch. A start of 10:50 would end at 12:05,
            ' inside the break, so every listed start must lie outside the open range from 10:45
            ' to 13:00.
            Assert.DoesNotContain(starts, Function(t) t.TimeOfDay > New TimeSpan(10, 45, 0) AndAlso t.TimeOfDay < New TimeSpan(13, 0, 0))
        Finally
            Sched.Close(f)
        End Try
    End Sub
End Class
