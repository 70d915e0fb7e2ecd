Imports System.IO
Imports System.IO.Compression
Imports MibeRex

''' <summary>Export to Excel, the tax program's screens and the appointment letter by mail.</summary>
Public Class MoreJobsTests
    ' Export: the week's appointments go into the workbook Excel (its stand-in) shows, one row each.
    <Fact>
    Public Sub ExportPutsTheWeeksAppointmentsIntoTheShownWorkbook()
        Dim s As New Sched()
        ' The workbook is written under the test's root, and the variable is cleared in Finally so
        ' that later tests in the process do not write here.
        Environment.SetEnvironmentVariable("OFFICE_STANDIN_FOLDER", s.Root)
        Dim f = s.Open({"pat", "START"})
        Try
            ' Setting the top date to Sched.Monday brings that week into view, and DoEvents lets
            ' the form react before Export reads it.
            f.TopDTP.Value = Sched.Monday
            Application.DoEvents()
            Dim seen = Sched.Answering(Sub() f.ExportBTN.PerformClick(), Sub(d)
                                                                  Dim t = TryCast(d, FrmSelectTimes)
                                                                  If t Is Nothing Then d.Close() : Return
                                                                  ' FrmSelectTimes gets start time index 1 and OK,
                                                                  ' while every other box that appears is closed.
                                                                  t.cbStartTime.SelectedIndex = 1
                                                                  t.OkBTN.PerformClick()
                                                              End Sub)
            Dim book = Path.Combine(s.Root, "Book1.xlsx")
            Assert.True(File.Exists(book), String.Join(" / ", seen))
            ' An .xlsx file is a zip package, so the first sheet's XML is read straight from its
            ' entry and searched as text.
            Using zip = ZipFile.OpenRead(book)
                Dim sheet = New StreamReader(zip.GetEntry("xl/worksheets/sheet1.xml").Open()).ReadToEnd()
                Assert.Contains("ANN", sheet)
                Assert.DoesNotContain("CAROL", sheet)   ' lee's, not checked
            End Using
        Finally
            Environment.SetEnvironmentVariable("OFFICE_STANDIN_FOLDER", Nothing)
            Sched.Close(f)
        End Try
    End Sub

    ' Reports and Data Entry start the tax program (..\FT\Belritec14.exe) with the preparer's login.
    <Fact>
    Public Sub ReportsAndDataEntryStartTheTaxProgramLoggedIn()
        Dim s As New Sched()
        ' The tax program writes the arguments of each start to this log, one line per start.
        Dim log = Path.Combine(s.Root, "FT", "Belritec14.log")
        Dim f = s.Open({"pat", "START"})
        Try
            f.ReportsBTN.PerformClick()
            ' Waiting up to 20 seconds for the started process lets its log line be written before
            ' the next start.
            f.globalP.WaitForExit(20000)
            Sched.Answering(Sub() f.NewApptBTN.PerformClick(),
                            Sub(d)
                                Dim a = TryCast(d, ApptDetail)
                                If a Is Nothing Then Sched.No(d) : Return
                                a.IDTXT.Text = "12345"
                                a.TBDataEntry.PerformClick()   ' not 9 digits: asked for a valid ID
                                a.IDTXT.Text = "222334444"
                                a.TBDataEntry.PerformClick()
                                f.globalP.WaitForExit(20000)
                                a.Close()
                            End Sub)
            ' The log holds exactly two lines, one for Reports and one for the nine-digit ID,
            ' which shows that the five-digit ID started nothing.
            Assert.Equal({"""Reports=Scheduler"" ""LOGIN=pat|pat-pass""", """DataEntry=222334444"" ""LOGIN=pat|pat-pass"""}, File.ReadAllLines(log))
        Finally
            Sched.Close(f)
        End Try
    End Sub

    ' E-mail: the letter from the tax program (GETEMAILLETTER) goes out through Simple MAPI as text.
    <Fact>
    Public Sub AppointmentLetterGoesOutThroughMapiWithTheClientsDetails()
        Dim s As New Sched()
        Dim outbox = Path.Combine(s.Root, "outbox")
        ' Mail sent through Simple MAPI lands as .eml files in this folder, and the variable is
        ' cleared in Finally.
        Environment.SetEnvironmentVariable("SIMPLEMAPI_OUTBOX", outbox)
        Dim f = s.Open({"pat", "START"})
        Try
            ' Turning SMTP off sends the letter down the MAPI route.
            f.settings.EmailUseSMTP = False
            f.settings.EmailSubject = "Your appointment"
            Sched.Answering(Sub() f.NewApptBTN.PerformClick(),
                            Sub(d)
                                Dim a = TryCast(d, ApptDetail)
                                If a Is Nothing Then Sched.No(d) : Return
                                a.FirstNameTXT.Text = "EVE"
                                a.LastNameTXT.Text = "EVANS"
                                a.EmailTXT.Text = "eve@example.com"
                                a.EmailNowBTN.PerformClick()
                                a.Close()
                            End Sub)
            ' Single also asserts that exactly one message was written.
            Dim mail = File.ReadAllText(Directory.GetFiles(outbox, "*.eml").Single())
            Assert.Contains("To: eve@example.com", mail)
            Assert.Contains("Subject: Your appointment", mail)
            Assert.Contains("Dear EVE EVANS", mail)
            ' \par is the RTF paragraph mark, so its absence shows the letter went out as plain
            ' text.
            Assert.DoesNotContain("\par", mail)
        Finally
            Environment.SetEnvironmentVariable("SIMPLEMAPI_OUTBOX", Nothing)
            Sched.Close(f)
        End Try
    End Sub
    ' Client lookup: the tax program's name index (name14.ndx) is searched and the picked client's
    ' ID and name fill the appointment.
    <Fact>
    Public Sub ClientLookupFillsTheAppointmentFromTheTaxIndex()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        Try
            Dim got As New List(Of String)
            Sched.Answering(Sub() f.NewApptBTN.PerformClick(),
                            Sub(d)
                                Dim c = TryCast(d, FrmClientList)
                                If c IsNot Nothing Then
                                    ' Typing in txtFind runs the search, and the hit count is
                                    ' recorded before the pick, which is why it comes first in
                                    ' got.
                                    c.txtFind.Text = "adams"
                                    got.Add(c.lvwItemsFound.Items.Count.ToString())
                                    c.lvwItemsFound.Items(0).Selected = True
                                    c.OkBTN.PerformClick()
                                    Return
                                End If
                                Dim a = TryCast(d, ApptDetail)
                                If a Is Nothing Then Sched.No(d) : Return
                                ' FrmClientList opens inside this click and is answered by the
                                ' branch above, so the ID and names are read after it closes.
                                a.TBFindClient.PerformClick()
                                got.AddRange({a.IDTXT.Text, a.FirstNameTXT.Text, a.LastNameTXT.Text})
                                a.Close()
                            End Sub)
            Assert.Equal({"1", "123456789", "ANN", "ADAMS"}, got)
        Finally
            Sched.Close(f)
        End Try
    End Sub
End Class
