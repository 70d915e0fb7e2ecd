' Stand-in for SendFileTo.MAPI, the Simple MAPI helper that hands a new message with attachments
' to the mail program. There is no mail program here: SendMailPopup writes the message as a MIME
' .eml file into the outbox folder (SIMPLEMAPI_OUTBOX, else SimpleMAPI/Outbox in the user's local
' application data), where a mail program could pick it up.
Imports System.IO
Imports System.Text

Namespace SendFileTo

    Public Class MAPI
        Private ReadOnly attachments As New List(Of String)
        Private ReadOnly recipients As New List(Of String)

        Public Sub New()
        End Sub

        ' The scheduler (002) gives the handle of the window the mail dialog belongs to.
        Public Sub New(ByVal hwnd As IntPtr)
        End Sub

        Public Function AddRecipientTo(ByVal email As String) As Boolean
            recipients.Add(email)
            Return True
        End Function

        Public Function AddAttachment(ByVal strAttachmentFileName As String) As Boolean
            attachments.Add(strAttachmentFileName)
            Return True
        End Function

        ''' <summary>Writes the message and returns 0, or a MAPI failure code (2) when it cannot.</summary>
        Public Function SendMailPopup(ByVal strSubject As String, ByVal strBody As String) As Integer
            Try
                Dim outbox = Environment.GetEnvironmentVariable("SIMPLEMAPI_OUTBOX")
                If String.IsNullOrEmpty(outbox) Then outbox = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SimpleMAPI", "Outbox")
                Directory.CreateDirectory(outbox)
                Dim boundary = "=_" & Guid.NewGuid().ToString("N")
                Dim sb As New StringBuilder()
                If recipients.Count > 0 Then sb.Append("To: ").Append(String.Join(", ", recipients)).Append(vbCrLf)
                sb.Append("Subject: ").Append(strSubject).Append(vbCrLf)
                sb.Append("MIME-Version: 1.0").Append(vbCrLf)
                sb.Append("Content-Type: multipart/mixed; boundary=""").Append(boundary).Append("""").Append(vbCrLf).Append(vbCrLf)
                sb.Append("--").Append(boundary).Append(vbCrLf)
                sb.Append("Content-Type: text/plain; charset=utf-8").Append(vbCrLf).Append(vbCrLf)
                sb.Append(strBody).Append(vbCrLf)
                For Each a In attachments
                    sb.Append("--").Append(boundary).Append(vbCrLf)
                    sb.Append("Content-Type: application/octet-stream; name=""").Append(Path.GetFileName(a)).Append("""").Append(vbCrLf)
                    sb.Append("Content-Transfer-Encoding: base64").Append(vbCrLf)
                    sb.Append("Content-Disposition: attachment; filename=""").Append(Path.GetFileName(a)).Append("""").Append(vbCrLf).Append(vbCrLf)
                    sb.Append(Convert.ToBase64String(File.ReadAllBytes(a), Base64FormattingOptions.InsertLineBreaks)).Append(vbCrLf)
                Next
                sb.Append("--").Append(boundary).Append("--").Append(vbCrLf)
                File.WriteAllText(Path.Combine(outbox, DateTime.Now.ToString("yyyyMMdd-HHmmss-fff") & ".eml"), sb.ToString())
                attachments.Clear()
                recipients.Clear()
                Return 0
            Catch ex As IOException
                Return 2
            End Try
        End Function
    End Class
End Namespace
