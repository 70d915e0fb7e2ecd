Imports MibeRex

''' <summary>What the scheduler remembers between starts, and its keyboard shortcuts.</summary>
Public Class SettingsTests
    ''' <summary>
    ''' The first start moves and resizes the window and checks lee, and the close stores all of it
    ''' in My.Settings. The second Open from the same Sched reuses the same folders, and My.Forms
    ''' gives a fresh Form1 after the dispose, so what it shows can only come from the stored
    ''' settings.
    ''' </summary>
    <Fact>
    Public Sub WindowPlaceAndCheckedPreparersAreRememberedForNextStart()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        f.WindowState = FormWindowState.Normal
        f.Location = New Point(40, 30)
        f.Size = New Size(900, 600)
        Sched.Check(f, "lee")
        Application.DoEvents()
        Sched.Close(f)
        ' Only lee was checked when the window closed, so the stored list holds just "lee".
        Assert.Equal("lee", MibeRex.My.Settings.LastPrepList)

        f = s.Open({"pat", "START"})
        Try
            Assert.Equal(New Point(40, 30), f.Location)
            Assert.Equal(New Size(900, 600), f.Size)
            Assert.Equal({"lee"}, f.PrepsLB.CheckedItems.Cast(Of String).ToArray())
        Finally
            Sched.Check(f, "lee", False)
            Sched.Close(f)
        End Try
    End Sub

    <Fact>
    Public Sub ShortcutsOpenNewAppointmentSetupAndSearch()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            ' Ctrl+N, Ctrl+T and Ctrl+S are sent through Control.OnKeyDown by reflection, the way
            ' a key press reaches the form. Each window they open is recorded and closed at once,
            ' so the next key goes to the main form again.
            Dim seen = Sched.Answering(Sub()
                                           For Each k In {Keys.N, Keys.T, Keys.S}
                                               GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {New KeyEventArgs(Keys.Control Or k)})
                                           Next
                                       End Sub, Sub(d) d.Close())
            ' Each of the three shortcuts opened one window.
            Assert.Equal(3, seen.Count)
            ' The second window, from Ctrl+T, has a title starting with "Setup".
            Assert.StartsWith("Setup", seen(1))
            Assert.IsType(Of Form1)(f)
        Finally
            Sched.Close(f)
        End Try
    End Sub
End Class
