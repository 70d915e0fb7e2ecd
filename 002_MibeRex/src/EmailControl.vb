' Provides a window for writing and sending one email, prefilled with a recipient, the subject
' from settings and an RTF body. On send it checks the setup flag and the recipient. If the server
' name mentions Gmail or Google, it renders the message as MIME through a temporary pickup folder,
' base64url-encodes it and sends it through the Gmail API with OAuth. Otherwise it sends over SMTP
' with SSL. Errors appear in a message box, and the window closes in every case.
Imports System.Net
Imports System.Net.Mail
Imports Google.Apis.Auth.OAuth2
Imports Google.Apis.Gmail.v1
Imports Google.Apis.Services
Imports Google.Apis.Gmail.v1.Data
Imports Google.Apis.Util.Store
Imports System.IO
Imports System.Reflection

Public Class EmailControl

    Dim AttachFiles() As String
    Dim newmsg As MailMessage
    ''' <summary>
    ''' Connection values are copied from Form1.settings when the form is built, so the SMTP path
    ''' uses them even if settings change later. The From address, however, is read from settings
    ''' again at send time.
    ''' </summary>
    Dim server As String
    Dim port As Long
    Dim username As String
    Dim password As String

    ''' <summary>
    ''' Form1.settings must already exist, because the first lines dereference it.
    ''' </summary>
    Public Sub New(ByVal toEmail As String, ByVal body As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        server = Form1.settings.EmailServer
        port = Form1.settings.EmailPort
        username = Form1.settings.EmailUserName
        password = Form1.settings.EmailPassword

        ToTXT.Text = toEmail

        If Not IsNothing(Form1.settings) Then
            SubjectTXT.Text = Form1.settings.EmailSubject
        End If
        ' The body is loaded as RTF for display, but both send paths take BodyTXT.Text, so only
        ' the plain text is sent.
        BodyTXT.Rtf = body
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        server = Form1.settings.EmailServer
        port = Form1.settings.EmailPort
        username = Form1.settings.EmailUserName
        password = Form1.settings.EmailPassword
    End Sub

    Private Sub SendBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendBTN.Click
        ' This flag gates both paths, including the Gmail API one.
        If Form1.settings.EmailUseSMTP = False Then
            MsgBox("Email has not yet been setup.", MsgBoxStyle.Information, "Setup")
            Exit Sub
        End If
        If ToTXT.Text.Trim = "" Then
            MsgBox("Please enter a valid email address.", MsgBoxStyle.Information, "MibeRex")
            Exit Sub
        End If
        Try
            ' This is a case-insensitive substring test. For example, "smtp.gmail.com" takes the
            ' Gmail API path, and any other host falls through to plain SMTP.
            If server.ToLower.Contains("gmail") Or server.ToLower.Contains("google") Then
                Dim from As New MailAddress(Form1.settings.EmailUserName, Form1.settings.EmailFromName)
                Dim sendTo As New MailAddress(ToTXT.Text)
                newmsg = New MailMessage(from, sendTo)
                newmsg.Subject = SubjectTXT.Text
                newmsg.Body = BodyTXT.Text
                'Create a new message to send and convert the MailMessage to an email message        
                Dim msg As New Message()
                ' The Gmail API raw field takes the whole MIME message as base64url text.
                msg.Raw = base64UrlEncode(ConvertMailMessageToMemoryStream(newmsg).ToArray)
                Dim scopes As IList(Of String) = New List(Of String)()
                scopes.Add(GmailService.Scope.GmailCompose)
                Dim credential As UserCredential
                Using stream = New FileStream(Path.Combine(Form1.exeDir, "dataPak.json"), FileMode.Open, FileAccess.Read)
                    ' .Result blocks the UI thread until authorization finishes, which can include
                    ' browser consent on first use. The JSON file is read as OAuth client secrets.
                    credential = GoogleWebAuthorizationBroker.AuthorizeAsync(GoogleClientSecrets.Load(stream).Secrets,
                                                                             scopes,
                                                                             "me",
                                                                             Threading.CancellationToken.None,
                                                                             Nothing).Result
                End Using
                Dim service As GmailService = New GmailService(New BaseClientService.Initializer() With {
                    .HttpClientInitializer = credential,
                    .ApplicationName = "MibeRex"
                })
                ' Gmail treats the user id "me" as the authenticated account.
                service.Users.Messages.Send(msg, credential.UserId).Execute()
                service.Dispose()
                Exit Try
            End If

            Dim from2 As New MailAddress(Form1.settings.EmailUserName, Form1.settings.EmailFromName)
            Dim sendTo2 As New MailAddress(ToTXT.Text)
            newmsg = New MailMessage(from2, sendTo2)
            newmsg.Subject = SubjectTXT.Text
            newmsg.Body = BodyTXT.Text

            Dim client As New SmtpClient(server, port)
            client.UseDefaultCredentials = False
            client.Credentials = New NetworkCredential(username, password)
            client.EnableSsl = True
            ' With EnableSsl set, the server must accept TLS on the configured port, or Send
            ' throws into the Catch below.
            client.Send(newmsg)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' This runs after success and after a shown error alike, so a failed send discards the
        ' draft.
        Close()
    End Sub
    Private Function base64UrlEncode(ByVal input() As Byte) _
As String
        ' The three replacements turn standard Base64 into the URL-safe alphabet without padding.
        ' For example, 2 input bytes give 4 characters ending in "=", which leaves 3 characters.
        Return Convert.ToBase64String(input) _
          .Replace("+", "-") _
          .Replace("/", "_") _
          .Replace("=", "")
    End Function
    ''' <summary>
    ''' Writes the message as MIME: SmtpClient puts it as a file into a pickup folder instead of
    ''' sending it to a server, and the file is read back.
    ''' </summary>
    Private Function ConvertMailMessageToMemoryStream(ByVal message As MailMessage) As MemoryStream
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim writer As New SmtpClient() With {.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory, .PickupDirectoryLocation = folder}
        writer.Send(message)
        ' Only one message is written into a fresh, randomly named folder, so the first file found
        ' is that message.
        Dim stream As MemoryStream = New MemoryStream(File.ReadAllBytes(Directory.GetFiles(folder)(0)))
        ' The bytes are already in memory, so removing the folder does not affect the returned
        ' stream.
        Directory.Delete(folder, True)
        Return stream
    End Function

    Private Sub SetupBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The setup dialog opens modally, so this form waits until it closes.
        Dim setup As New EmailSetup
        setup.ShowDialog()
    End Sub

End Class
