' Stand-in for the Word and Excel host programs (Microsoft.Office.Interop.Word / .Excel): the file
' form both stand-ins share. A document or workbook the stand-in saves is its content bytes as the
' program put them in (a file opened from disk keeps its bytes), led, when saved with a password,
' by one header line: "OFFICE-STAND-IN PASSWORD <base64 of the SHA-256 of the password>" and a
' line feed. Opening such a file needs that password; a file without the line opens with any.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Friend Module OfficeFile

    Private Const Magic As String = "OFFICE-STAND-IN PASSWORD "

    ' The value of an optional argument: Nothing for an argument left out (Type.Missing).
    Friend Function Given(ByVal value As Object) As String
        If value Is Nothing OrElse TypeOf value Is System.Reflection.Missing Then Return Nothing
        Return CStr(value)
    End Function

    Private Function Hash(ByVal password As String) As String
        Using sha As SHA256 = SHA256.Create()
            Return Convert.ToBase64String(sha.ComputeHash(Encoding.UTF8.GetBytes(password)))
        End Using
    End Function

    ' Reads a file; raises errorNumber (the host's "wrong password" error) when its password line
    ' asks for another password than the one given.
    Friend Function Load(ByVal fileName As String, ByVal password As String, ByVal errorNumber As Integer, ByVal source As String) As Byte()
        If Not File.Exists(fileName) Then
            Err.Raise(53, source, "File not found: " & fileName)
        End If
        Dim bytes() As Byte = File.ReadAllBytes(fileName)
        Dim head() As Byte = Encoding.ASCII.GetBytes(Magic)
        If bytes.Length < head.Length OrElse Not bytes.Take(head.Length).SequenceEqual(head) Then Return bytes
        Dim eol As Integer = Array.IndexOf(bytes, CByte(10))
        If eol < 0 Then Return bytes
        Dim stored As String = Encoding.ASCII.GetString(bytes, head.Length, eol - head.Length)
        If stored <> Hash(If(password, "")) Then
            Err.Raise(errorNumber, source, "The password is incorrect: " & Path.GetFileName(fileName))
        End If
        Return bytes.Skip(eol + 1).ToArray()
    End Function

    ' Writes the content, led by a password line when a password is given.
    Friend Sub Save(ByVal fileName As String, ByVal content() As Byte, ByVal password As String)
        Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
            If Not String.IsNullOrEmpty(password) Then
                Dim line() As Byte = Encoding.ASCII.GetBytes(Magic & Hash(password) & vbLf)
                fs.Write(line, 0, line.Length)
            End If
            fs.Write(content, 0, content.Length)
        End Using
    End Sub

End Module
