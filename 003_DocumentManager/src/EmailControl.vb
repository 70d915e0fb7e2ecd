' Sends the given files as attachments in an email built from the form's To, Subject and Body
' boxes. The constructor that takes file paths lists their names in a disabled box and loads
' server, port and login from settings; the parameterless constructor sets none of these. On Send,
' a server setting containing "gmail" routes the message through the Gmail API, using MIME bytes
' from ConvertMailMessageToMemoryStream. Any other server gets a direct SMTP send over SSL. Either
' way the form closes afterward, even after an error has been shown.
Imports System.Web

Public Class EmailControl
    Dim AttachFiles() As String
    Dim newmsg As System.Net.Mail.MailMessage
    Dim server As String
    Dim port As Long
    Dim username As String
    Dim password As String

    Sub New(ByVal pAttachFiles() As String)
        InitializeComponent()
        AttachFiles = pAttachFiles
        For Each file As String In AttachFiles
            ' Each name loses its folder and extension and is followed by "; ", so
            ' "C:\docs\report.pdf" adds "report; ".
            AttachTXT.Text = AttachTXT.Text & System.IO.Path.GetFileNameWithoutExtension(file) & "; "
        Next
        AttachTXT.Enabled = False
        server = My.Settings.emailserver
        port = My.Settings.emailport
        username = My.Settings.emailusername
        password = My.Settings.emailpassword
    End Sub

    Sub New()
        InitializeComponent()
    End Sub

    Private Sub SendBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendBTN.Click
        Try
            ' Contains is case-sensitive, so a server setting of "Gmail.com" takes the SMTP path
            ' instead.
            If server.Contains("gmail") Then

                Dim snd As New System.Net.Mail.MailAddress(My.Settings.emailusername, My.Settings.emailfromName)
                Dim rec As New System.Net.Mail.MailAddress(ToTXT.Text)
                newmsg = New System.Net.Mail.MailMessage(snd, rec)

                For Each file As String In AttachFiles
                    Dim attach = New System.Net.Mail.Attachment(file)
                    newmsg.Attachments.Add(attach)
                Next

                newmsg.Subject = SubjectTXT.Text
                newmsg.Body = BodyTXT.Text

                Dim email1 As New Google.Apis.Gmail.v1.Data.Message()
                ' The Raw field takes the full MIME message as URL-safe Base64, which
                ' UrlTokenEncode produces from the stream's bytes.
                email1.Raw = HttpServerUtility.UrlTokenEncode(ConvertMailMessageToMemoryStream(newmsg).ToArray())

                Dim scope As IList(Of [String]) = New List(Of [String])()
                scope.Add(Google.Apis.Gmail.v1.GmailService.Scope.GmailCompose)

                Dim credential As Google.Apis.Auth.OAuth2.UserCredential
                Using stream = New System.IO.FileStream(System.IO.Path.Combine(DDM.exeDir, "dataPak.json"), System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    ' Blocks on the async authorization and requests only the compose scope, with
                    ' client secrets read from the JSON file in the executable's folder.
                    credential = Google.Apis.Auth.OAuth2.GoogleWebAuthorizationBroker.AuthorizeAsync(Google.Apis.Auth.OAuth2.GoogleClientSecrets.Load(stream).Secrets, scope, "me", System.Threading.CancellationToken.None, Nothing).Result
                End Using

                'Create Gmail API service.
                Dim service = New Google.Apis.Gmail.v1.GmailService(New Google.Apis.Services.BaseClientService.Initializer() With { _
                                        .HttpClientInitializer = credential, _
                                        .ApplicationName = "Sample Scheduler" _
                                    })

                service.Users.Messages.Send(email1, credential.UserId).Execute() 'send in your email id whose auth token you have received above.
                service.Dispose()
                ' Jumps past the SMTP path so the message is not sent a second time.
                GoTo closing
            End If


            Dim send As New System.Net.Mail.MailAddress(My.Settings.emailusername, My.Settings.emailfromName)
            Dim rec2 As New System.Net.Mail.MailAddress(ToTXT.Text)
            newmsg = New System.Net.Mail.MailMessage(send, rec2)

            For Each file As String In AttachFiles
                Dim attach = New System.Net.Mail.Attachment(file)
                newmsg.Attachments.Add(attach)
            Next

            newmsg.Subject = SubjectTXT.Text
            newmsg.Body = BodyTXT.Text

            ' The port is stored as Long, so a value outside Integer range makes CInt throw; the
            ' Catch below reports it.
            Dim smtp As New System.Net.Mail.SmtpClient(server, CInt(port))
            smtp.UseDefaultCredentials = False

            smtp.Credentials = New System.Net.NetworkCredential(username, password)
            smtp.EnableSsl = True

            smtp.Send(newmsg)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
closing:
        Me.Close()
    End Sub

    Private Function ConvertMailMessageToMemoryStream(ByVal message As System.Net.Mail.MailMessage) As System.IO.MemoryStream
        ' SmtpClient writes the full MIME message as a file into a pickup folder instead of to a
        ' server; the file is read back into memory for the Gmail API.
        Dim folder As String = System.IO.Directory.CreateDirectory(System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName())).FullName
        Dim writer As New System.Net.Mail.SmtpClient() With {.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.SpecifiedPickupDirectory, .PickupDirectoryLocation = folder}
        writer.Send(message)
        ' The folder is new and randomly named, so its first file is the message just written.
        Dim mainMemStream As New System.IO.MemoryStream(System.IO.File.ReadAllBytes(System.IO.Directory.GetFiles(folder)(0)))
        ' Removes the folder and message file once the bytes are held in memory.
        System.IO.Directory.Delete(folder, True)
        Return mainMemStream 'returning stream for gmail API
    End Function
End Class
