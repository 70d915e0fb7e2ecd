Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' A small mail server here on 127.0.0.1 that speaks the part of SMTP the programs' SmtpClient uses
''' (EHLO, STARTTLS with a certificate made for the test, AUTH LOGIN, MAIL, RCPT, DATA) and keeps
''' what it was given.
''' </summary>
Public Class SmtpServer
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

''' <summary>
''' The Gmail path as a test sets it up: the OAuth client file dataPak.json beside the program, a
''' token for "me" in Google.Apis.Auth's own store (APPDATA), so no browser sign-in is asked for,
''' and the Gmail stand-in's folder. Dispose puts the environment back.
''' </summary>
Public Class GmailSetup
    Implements IDisposable
    Public ReadOnly Sent As String

    Public Sub New(root As String, programFolder As String)
        File.WriteAllText(Path.Combine(programFolder, "dataPak.json"), "{""installed"":{""client_id"":""test.apps.googleusercontent.com"",""client_secret"":""s"",""redirect_uris"":[""http://localhost""]}}")
        Dim store = Directory.CreateDirectory(Path.Combine(root, "appdata", "Google.Apis.Auth")).FullName
        File.WriteAllText(Path.Combine(store, "Google.Apis.Auth.OAuth2.Responses.TokenResponse-me"),
                          "{""access_token"":""t"",""token_type"":""Bearer"",""expires_in"":3600,""refresh_token"":""r"",""IssuedUtc"":""" & Date.UtcNow.ToString("s") & "Z""}")
        Environment.SetEnvironmentVariable("APPDATA", Path.Combine(root, "appdata"))
        Environment.SetEnvironmentVariable("GMAIL_STANDIN_FOLDER", Path.Combine(root, "gmail"))
        Sent = Path.Combine(root, "gmail", "me", "sent")
    End Sub

    ''' <summary>The one message the stand-in kept.</summary>
    Public Function Message() As String
        Return File.ReadAllText(Directory.GetFiles(Sent, "*.eml").Single())
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("APPDATA", Nothing)
        Environment.SetEnvironmentVariable("GMAIL_STANDIN_FOLDER", Nothing)
    End Sub
End Class
