Imports System.IO
Imports System.Net
Imports MibeRex

''' <summary>
''' E-mail the appointment letter with SMTP set up: the letter (GETEMAILLETTER) opens in the
''' message form, and Send hands it to the mail server, or to the Gmail API when the server is Gmail.
''' </summary>
Public Class EmailTests
    ''' <summary>A new appointment for EVE EVANS whose letter is sent from the message form.</summary>
    Private Shared Function SendLetter(f As Form1) As List(Of String)
        ' The SMTP settings are set directly on the form's settings object. The password is read
        ' back below, base64 encoded, in the server's AUTH log.
        f.settings.EmailUseSMTP = True
        f.settings.EmailSubject = "Your appointment"
        f.settings.EmailUserName = "office@example.com"
        f.settings.EmailPassword = "Mail#2"
        f.settings.EmailFromName = "Tax Office"
        Return Sched.Answering(Sub() f.NewApptBTN.PerformClick(),
                               Sub(d)
                                   If TypeOf d Is EmailControl Then
                                       ' BeginInvoke queues the click on the UI thread's message
                                       ' loop, so Send runs only after this handler has returned
                                       ' and the message form is running.
                                       d.BeginInvoke(New Action(AddressOf CType(d, EmailControl).SendBTN.PerformClick))
                                   ElseIf TypeOf d Is ApptDetail Then
                                       Dim a = CType(d, ApptDetail)
                                       a.FirstNameTXT.Text = "EVE"
                                       a.LastNameTXT.Text = "EVANS"
                                       a.EmailTXT.Text = "eve@example.com"
                                       ' The letter is e-mailed from the unsaved appointment, and
                                       ' the dialog is then closed without saving.
                                       a.EmailNowBTN.PerformClick()
                                       a.Close()
                                   Else
                                       ' Every other question is answered "No".
                                       Sched.No(d)
                                   End If
                               End Sub)
    End Function

    <Fact>
    Public Sub LetterGoesToTheSmtpServerWithTheLoginFromSetup()
        Dim s As New Sched()
        Dim server As New SmtpServer(s.Root)
        ' The test server's certificate is made for the test, so certificate validation accepts
        ' anything here. The setting applies to the whole process, which is why Finally resets it.
        ServicePointManager.ServerCertificateValidationCallback = Function(o, c, ch, e) True
        Dim f = s.Open({"pat", "START"})
        Try
            f.settings.EmailServer = "127.0.0.1"
            ' The listener was bound to port 0, so the port it actually got is read from its
            ' endpoint.
            f.settings.EmailPort = DirectCast(server.Listener.LocalEndpoint, IPEndPoint).Port
            Dim seen = SendLetter(f)
            ' The lone "." that ends DATA marks the whole message as received.
            Pump(Function() server.Log.ToString().Contains(vbLf & "." & vbLf) OrElse server.Log.ToString().EndsWith("." & Environment.NewLine), 10)
            Dim log = server.Log.ToString()
            Assert.Contains("RCPT TO:<eve@example.com>", log)
            ' AUTH LOGIN sends the password base64-encoded, and the server logs that line.
            Assert.Contains(Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("Mail#2")), log)
            Assert.Contains("Subject: Your appointment", log)
            Assert.Contains("Dear EVE EVANS", log)
            ' No dialog text may start with "MibeRex:".
            Assert.DoesNotContain(seen, Function(t) t.StartsWith("MibeRex:"))
        Finally
            ServicePointManager.ServerCertificateValidationCallback = Nothing
            Sched.Close(f)
        End Try
    End Sub

    <Fact>
    Public Sub LetterGoesThroughTheGmailApiWhenTheServerIsGmail()
        Dim s As New Sched()
        Dim f = s.Open({"pat", "START"})
        ' exeDir is pointed at the test root, so the dataPak.json that GmailSetup writes there
        ' sits beside the program.
        f.exeDir = s.Root
        Using gmail As New GmailSetup(s.Root, f.exeDir)
            Try
                f.settings.EmailServer = "smtp.gmail.com"
                SendLetter(f)
                Dim mail = gmail.Message()
                Assert.Contains("To: eve@example.com", mail)
                Assert.Contains("From: ""Tax Office"" <office@example.com>", mail)
                Assert.Contains("Dear EVE EVANS", mail)
            Finally
                Sched.Close(f)
            End Try
        End Using
    End Sub
End Class
