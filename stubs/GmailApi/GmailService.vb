' Stand-in for the Gmail API client (Google.Apis.Gmail.v1): Users.Messages.Send takes the message
' in Gmail's Raw form (URL-safe base64 of the whole MIME message) and keeps it as an .eml file in
' the sender's sent folder (GMAIL_STANDIN_FOLDER, else GmailStandIn in the user's local application
' data, then <user>/sent/). There is no network here.
Imports System.IO

Namespace Google.Apis.Gmail.v1

    Public Class GmailService
        Implements IDisposable

        Public NotInheritable Class Scope
            Public Const GmailCompose As String = "https://www.googleapis.com/auth/gmail.compose"
        End Class

        Public ReadOnly Property Users As UsersResource
        Public ReadOnly Property ApplicationName As String

        Public Sub New(ByVal initializer As Google.Apis.Services.BaseClientService.Initializer)
            ApplicationName = initializer.ApplicationName
            Users = New UsersResource()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class UsersResource
        Public ReadOnly Property Messages As New MessagesResource()

        Public Class MessagesResource
            Public Function Send(ByVal body As Data.Message, ByVal userId As String) As SendRequest
                Return New SendRequest(body, userId)
            End Function

            Public Class SendRequest
                Private ReadOnly body As Data.Message
                Private ReadOnly userId As String
                Public Sub New(ByVal body As Data.Message, ByVal userId As String)
                    Me.body = body
                    Me.userId = userId
                End Sub

                Public Function Execute() As Data.Message
                    Dim raw = body.Raw.Replace("-"c, "+"c).Replace("_"c, "/"c)
                    ' The URL-token form ends in the count of "=" it dropped.
                    If raw.Length > 0 AndAlso Char.IsDigit(raw(raw.Length - 1)) Then raw = raw.Substring(0, raw.Length - 1) & New String("="c, AscW(raw(raw.Length - 1)) - AscW("0"c))
                    While raw.Length Mod 4 <> 0
                        raw &= "="
                    End While
                    Dim root = Environment.GetEnvironmentVariable("GMAIL_STANDIN_FOLDER")
                    If String.IsNullOrEmpty(root) Then root = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "GmailStandIn")
                    Dim sent = Directory.CreateDirectory(Path.Combine(root, userId, "sent")).FullName
                    Dim id = Guid.NewGuid().ToString("N").Substring(0, 16)
                    File.WriteAllBytes(Path.Combine(sent, id & ".eml"), Convert.FromBase64String(raw))
                    Return New Data.Message With {.Id = id}
                End Function
            End Class
        End Class
    End Class
End Namespace

Namespace Google.Apis.Gmail.v1.Data
    Public Class Message
        Public Property Id As String
        Public Property Raw As String
    End Class
End Namespace
