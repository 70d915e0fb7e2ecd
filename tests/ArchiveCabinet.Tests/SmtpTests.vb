Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports DocumentManager

''' <summary>
''' Job 15 over SMTP: the mail server is a small one here on 127.0.0.1 that speaks the part of SMTP
''' the program's SmtpClient uses (EHLO, STARTTLS with a certificate made for the test, AUTH LOGIN,
''' MAIL, RCPT, DATA) and keeps what it was given.
''' </summary>
Public Class SmtpTests
    Private ReadOnly cab As New Cabinet()

    Private Class SmtpServer
        Public ReadOnly Listener As New TcpListener(IPAddress.Loopback, 0)
        Public ReadOnly Log As New Text.StringBuilder
        Private ReadOnly cert As X509Certificate2

        Public Sub New(folder As String)
            Dim pfx = Path.Combine(folder, "smtp.pfx")
            Dim sh = Sub(args As String) Process.Start(New ProcessStartInfo("openssl", args) With {.UseShellExecute = False, .WorkingDirectory = folder}).WaitForExit()
            sh("req -x509 -newkey rsa:2048 -nodes -keyout k.pem -out c.pem -subj /CN=localhost -days 1")
            sh("pkcs12 -export -out smtp.pfx -inkey k.pem -in c.pem -passout pass:t -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1") ' a form Mono reads
            cert = New X509Certificate2(pfx, "t")
            Listener.Start()
            Dim t As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
            t.Start()
        End Sub

        Private Sub Serve()
            Using client = Listener.AcceptTcpClient()
                Dim stream As Stream = client.GetStream()
                Dim r As New StreamReader(stream), w As New StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
                w.WriteLine("220 localhost")
                Dim line = r.ReadLine()
                While line IsNot Nothing
                    SyncLock Log
                        Log.AppendLine(line)
                    End SyncLock
                    Dim verb = line.Split(" "c)(0).ToUpper
                    If verb = "EHLO" Then
                        w.WriteLine("250-localhost" & vbCrLf & If(TypeOf stream Is SslStream, "", "250-STARTTLS" & vbCrLf) & "250 AUTH LOGIN")
                    ElseIf verb = "STARTTLS" Then
                        w.WriteLine("220 go ahead")
                        Dim ssl As New SslStream(stream)
                        ssl.AuthenticateAsServer(cert)
                        stream = ssl
                        r = New StreamReader(ssl)
                        w = New StreamWriter(ssl) With {.AutoFlush = True, .NewLine = vbCrLf}
                    ElseIf verb = "AUTH" Then
                        w.WriteLine("334 VXNlcm5hbWU6")
                        Log.AppendLine(r.ReadLine())
                        w.WriteLine("334 UGFzc3dvcmQ6")
                        Log.AppendLine(r.ReadLine())
                        w.WriteLine("235 ok")
                    ElseIf verb = "DATA" Then
                        w.WriteLine("354 go ahead")
                        Do
                            line = r.ReadLine()
                            Log.AppendLine(line)
                        Loop Until line = "."
                        w.WriteLine("250 kept")
                    ElseIf verb = "QUIT" Then
                        w.WriteLine("221 bye")
                        Exit While
                    Else
                        w.WriteLine("250 ok")
                    End If
                    line = r.ReadLine()
                End While
            End Using
        End Sub
    End Class

    ' Job 15: with SMTP set, E-mail opens the message form with the selected documents attached
    ' and Send hands it to the server over TLS with the login from the settings; the .dat logs it.
    <Fact>
    Public Sub EmailThroughSmtp()
        Dim server As New SmtpServer(cab.Root)
        Dim s = DocumentManager.My.Settings
        Dim before = {s.emailusesmtp, s.emailserver, s.emailport, s.emailusername, s.emailpassword, s.emailfromName}
        ServicePointManager.ServerCertificateValidationCallback = Function(o, c, ch, e) True
        Dim ddm = cab.Open()
        Try
            s.emailusesmtp = True
            s.emailserver = "127.0.0.1"
            s.emailport = DirectCast(server.Listener.LocalEndpoint, IPEndPoint).Port
            s.emailusername = "jdoe@example.com"
            s.emailpassword = "Mail#1"
            s.emailfromName = "J Doe"
            cab.Node(ddm, "OFFICE\Policies\2014")
            ddm.DdmListView1.Items(0).Selected = True
            Dim shown = Dialogs.WhileShowing(Sub() ddm.TSB_Email.PerformClick(),
                                             Sub(d)
                                                 If TypeOf d IsNot EmailControl Then d.Close() : Return
                                                 Dim f = DirectCast(d, EmailControl)
                                                 Assert.Equal("Office policy; ", f.AttachTXT.Text)
                                                 f.ToTXT.Text = "client@example.com"
                                                 f.SubjectTXT.Text = "Policy"
                                                 f.BodyTXT.Text = "Attached."
                                                 f.SendBTN.PerformClick()
                                             End Sub)
            Assert.Equal(1, shown.Count)
            Pump(Function() server.Log.ToString().Contains(vbLf & "." & vbLf) OrElse server.Log.ToString().EndsWith("." & Environment.NewLine), 10)
            Dim log = server.Log.ToString()
            Assert.Contains("RCPT TO:<client@example.com>", log)
            Assert.Contains(Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("Mail#1")), log)
            Assert.Contains("Office policy.txt", log)
            Assert.Contains("Document E-mailed", File.ReadAllText(Path.Combine(cab.Data, "OFFICE", "Policies", "2014", "Office policy.dat")))
        Finally
            ddm.Dispose()
            ServicePointManager.ServerCertificateValidationCallback = Nothing
            s.emailusesmtp = before(0) : s.emailserver = before(1) : s.emailport = before(2)
            s.emailusername = before(3) : s.emailpassword = before(4) : s.emailfromName = before(5)
        End Try
    End Sub
End Class
