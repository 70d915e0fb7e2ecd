Imports System.IO
Imports System.Net
Imports DocumentManager

''' <summary>E-mail the selected documents, over SMTP (tests/Mail.vb's server) and the Gmail API (its stand-in).</summary>
Public Class EmailTests
    Private ReadOnly cab As New Cabinet()

    ' With SMTP set, E-mail opens the message form with the selected documents attached
    ' and Send hands it to the server over TLS with the login from the settings; the .dat logs it.
    <Fact>
    Public Sub EmailThroughSmtp()
        Dim server As New SmtpServer(cab.Root)
        Dim s = DocumentManager.My.Settings
        ' My.Settings is shared by every test in the process, so the fields this test changes are
        ' saved here and written back in the Finally block, in the same order.
        Dim before = {s.emailusesmtp, s.emailserver, s.emailport, s.emailusername, s.emailpassword, s.emailfromName}
        ' The callback accepts any certificate so the TLS handshake with the local test server
        ' succeeds; ServicePointManager is process-wide, so the Finally block puts it back to
        ' Nothing.
        ServicePointManager.ServerCertificateValidationCallback = Function(o, c, ch, e) True
        Dim ddm = cab.Open()
        Try
            s.emailusesmtp = True
            s.emailserver = "127.0.0.1"
            ' The port is read from the endpoint the test server's listener is bound to, so the
            ' settings point at that listener.
            s.emailport = DirectCast(server.Listener.LocalEndpoint, IPEndPoint).Port
            s.emailusername = "jdoe@example.com"
            s.emailpassword = "Mail#1"
            s.emailfromName = "J Doe"
            cab.Node(ddm, "OFFICE\Policies\2014")
            ddm.DdmListView1.Items(0).Selected = True
            ' Clicking E-mail opens the message form; the lambda answers each window that opens
            ' while the click runs.
            Dim shown = Dialogs.WhileShowing(Sub() ddm.TSB_Email.PerformClick(),
                                             Sub(d)
                                                 ' Any window other than the message form is closed
                                                 ' and skipped, so only the form is filled in.
                                                 If TypeOf d IsNot EmailControl Then d.Close() : Return
                                                 Dim f = DirectCast(d, EmailControl)
                                                 ' The selected document's title appears in the
                                                 ' attachment field followed by "; ".
                                                 Assert.Equal("Office policy; ", f.AttachTXT.Text)
                                                 f.ToTXT.Text = "client@example.com"
                                                 f.SubjectTXT.Text = "Policy"
                                                 f.BodyTXT.Text = "Attached."
                                                 f.BeginInvoke(New Action(AddressOf f.SendBTN.PerformClick))   ' from the message loop, so a message box it shows is answered too
                                             End Sub)
            ' There is exactly one window, the message form, so sending raised no further message
            ' box.
            Assert.Equal(1, shown.Count)
            ' This waits for the SMTP end-of-data line, a single "." with either LF or platform
            ' line endings, before the log is read.
            Pump(Function() server.Log.ToString().Contains(vbLf & "." & vbLf) OrElse server.Log.ToString().EndsWith("." & Environment.NewLine), 10)
            Dim log = server.Log.ToString()
            Assert.Contains("RCPT TO:<client@example.com>", log)
            ' This holds when the password is sent as a base64 line of its own, as SMTP AUTH LOGIN
            ' does.
            Assert.Contains(Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("Mail#1")), log)
            Assert.Contains("Office policy.txt", log)
            ' Sending also appends an entry to the document's .dat file, which sits beside the
            ' document in the data folder.
            Assert.Contains("Document E-mailed", File.ReadAllText(Path.Combine(cab.Data, "OFFICE", "Policies", "2014", "Office policy.dat")))
        Finally
            ddm.Dispose()
            ServicePointManager.ServerCertificateValidationCallback = Nothing
            s.emailusesmtp = before(0) : s.emailserver = before(1) : s.emailport = before(2)
            s.emailusername = before(3) : s.emailpassword = before(4) : s.emailfromName = before(5)
        End Try
    End Sub

    ' With a Gmail server set: the message goes through the Gmail API as its whole MIME
    ' text, attachment included.
    <Fact>
    Public Sub EmailThroughGmail()
        Dim s = DocumentManager.My.Settings
        ' Only these four settings are saved, because this test leaves the port and password
        ' untouched.
        Dim before = {s.emailusesmtp, s.emailserver, s.emailusername, s.emailfromName}
        Dim ddm = cab.Open()
        Using gmail As New GmailSetup(cab.Root, cab.Prog)
            Try
                s.emailusesmtp = True
                ' With smtp.gmail.com as the server, the message goes through the Gmail API
                ' instead of an SMTP session.
                s.emailserver = "smtp.gmail.com"
                s.emailusername = "jdoe@example.com"
                s.emailfromName = "J Doe"
                cab.Node(ddm, "OFFICE\Policies\2014")
                ddm.DdmListView1.Items(0).Selected = True
                Dim shown = Dialogs.WhileShowing(Sub() ddm.TSB_Email.PerformClick(),
                                                 Sub(d)
                                                     If TypeOf d IsNot EmailControl Then d.Close() : Return
                                                     Dim f = DirectCast(d, EmailControl)
                                                     f.ToTXT.Text = "client@example.com"
                                                     f.SubjectTXT.Text = "Policy"
                                                     f.BodyTXT.Text = "Attached."
                                                     f.BeginInvoke(New Action(AddressOf f.SendBTN.PerformClick))   ' from the message loop, so a message box it shows is answered too
                                                 End Sub)
                ' The titles show that only the E-mail form opened, with no error box from the
                ' send.
                Assert.Equal({"Email"}, shown)
                Dim mail = gmail.Message()
                Assert.Contains("To: client@example.com", mail)
                Assert.Contains("Subject: Policy", mail)
                Assert.Contains("Office policy.txt", mail)
            Finally
                ddm.Dispose()
                s.emailusesmtp = before(0) : s.emailserver = before(1) : s.emailusername = before(2) : s.emailfromName = before(3)
            End Try
        End Using
    End Sub
End Class
