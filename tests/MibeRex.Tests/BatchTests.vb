Imports MibeRex

''' <summary>Batch appointments from last season, and undoing them (the admin's).</summary>
Public Class BatchTests
    <Fact>
    Public Sub AdminBooksLastSeasonAgainAndUndoesTheBatch()
        Dim s As New Sched()
        ' Last season's two appointments are placed 52 weeks back on the same weekday. Monday−364
        ' days is a Monday at 9:00. Monday−360 days is the Friday of that week at 11:00.
        s.Write(Sched.Record("pat", "KIM", "KING", Sched.Monday.AddDays(-364).AddHours(9), 60),
                Sched.Record("lee", "LOU", "LANE", Sched.Monday.AddDays(-360).AddHours(11), 30))
        Dim f = s.Open({"admin", "START"})
        Try
            Dim seen = Sched.Answering(Sub() f.GenerateBatchAppointmentsToolStripMenuItem.PerformClick(),
                                      Sub(d)
                                          Dim b = TryCast(d, FrmBatchSchedule)
                                          ' Every dialog other than the batch form is just closed.
                                          If b Is Nothing Then d.Close() : Return
                                          b.StartDTP.Value = Sched.Monday
                                          b.EndDTP.Value = Sched.Monday.AddDays(6)
                                          b.GenerateBTN.PerformClick()
                                          b.Close()
                                      End Sub)
            Assert.Contains(seen, Function(t) t.Contains("2 appointments were booked"))
            ' The file was replaced by the two written records, so the items after the first two
            ' are the ones the batch made.
            Dim made = f.items.Skip(2).ToList()
            ' Each is rebooked on the same weekday this week: Monday at 9:00 and Monday+4 (Friday)
            ' at 11:00.
            Assert.Equal({Sched.Monday.AddHours(9), Sched.Monday.AddDays(4).AddHours(11)}, made.Select(Function(i) i.StartDate).OrderBy(Function(x) x).ToArray())
            Assert.True(made.All(Function(i) i.batch AndAlso i.groupGUID = made(0).groupGUID))

            ' Undo asks to confirm. The answer is whichever of "Yes" or "OK" is present, with the
            ' "&" mnemonic removed before comparing.
            Sched.Answering(Sub() f.UndoBatchGeneratedAppointmentsToolStripMenuItem.PerformClick(),
                            Sub(d) All(d).OfType(Of Button)().First(Function(x) {"Yes", "OK"}.Contains(x.Text.Replace("&", ""))).PerformClick())
            Dim reread = New FileHelpers.FileHelperEngine(Of Appointment)().ReadFile(s.Appts)
            ' Undo flags the two batch records as deleted and leaves them in the file. The two
            ' originals stay unflagged.
            Assert.Equal({False, False, True, True}, reread.Select(Function(a) a.deleted).ToArray())
        Finally
            Sched.Close(f)
        End Try
    End Sub
End Class
