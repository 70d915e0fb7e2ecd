Imports System.IO
Public Class CreateFilePassword
    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click
        Me.Close()
    End Sub
    Dim fileToProtect As String
    Public Sub New(ByVal fileName As String)
        InitializeComponent()
        fileToProtect = fileName
    End Sub

    Private Sub SaveBTN_Click(sender As Object, e As EventArgs) Handles SaveBTN.Click
        If NewPass.Text <> NewPass2.Text Then
            MsgBox("Passwords do not match.", +MsgBoxStyle.Critical, "Mismatch")
            NewPass.Text = ""
            NewPass2.Text = ""
            NewPass.Focus()
            Exit Sub
        End If
        Dim remOnly As Long = 0
        If NewPass.Text = "" Then
            Dim q As MsgBoxResult = MsgBox("Do you want to remove any password from this file?", +MsgBoxStyle.YesNo + MsgBoxStyle.Question, "DMS Password")
            If q = vbNo Then
                NewPass.Text = ""
                NewPass2.Text = ""
                NewPass.Focus()
                Exit Sub
            Else
                'remove the password
                remOnly = 1
            End If
        End If
        SetOldPassword(fileToProtect, NewPass.Text, remOnly)
        Me.Close()
    End Sub
    Public Sub SetOldPassword(ByVal fileName As String, ByVal newpass As String, ByVal remove As Long)
        'Create new password for file to be encrypted
        Dim FileNumber As Long
        Dim sFile As String
        Dim enc As System.Text.Encoding
        Dim coded() As Byte
        Dim ikeys() As Long
        Dim sTemp As String
        Dim i As Long
        Dim sInBuffer As String
        Dim myIN(0) As String
        'make the data file name for sFile
        sFile = fileName.Replace(IO.Path.GetExtension(fileName), ".dat")

        ' ANSI, as Encoding.Default is on Windows (on Mono it is UTF-8, which loses the coded bytes over 127).
        enc = System.Text.Encoding.GetEncoding(1252)
        sTemp = Space(8)
        Mid(sTemp, 1, 8) = newpass
        'Make sure the first 256 characters of the file is not readable by a text editor
        coded = enc.GetBytes(sTemp)
        ReDim ikeys(8)
        ikeys = {10, 15, 20, 5, 3, 8, 25, 9}
        For i = 0 To 7
            coded(i) = coded(i) + ikeys(i)
        Next
        sTemp = Space(256)
        Dim coded2() As Byte
        ReDim coded2(4)
        coded2 = {1, 2, 3, 4, 5}
        Mid(sTemp, 1, 8) = enc.GetString(coded2)
        Mid(sTemp, 9, 8) = enc.GetString(coded)
        myIN(0) = sTemp & ",""""," & """"""
        'Make sure the balance of the file is not readable by a text editor
        FileNumber = FreeFile()
        If My.Computer.FileSystem.FileExists(sFile) Then
            FileOpen(FileNumber, sFile, OpenMode.Input)
            Do While Not EOF(FileNumber)
                sInBuffer = LineInput(FileNumber)
                If Not sInBuffer.StartsWith(Chr(1)) Then
                    ReDim Preserve myIN(0 To UBound(myIN) + 1)
                    myIN(UBound(myIN)) = sInBuffer
                End If
            Loop
            FileClose(FileNumber)
        Else
            ReDim Preserve myIN(0 To UBound(myIN) + 1)
            myIN(UBound(myIN)) = """Description"", ""Right click and go to Properties to enter Description"", """""
        End If
        FileOpen(FileNumber, sFile, OpenMode.Output, OpenAccess.Write, OpenShare.LockWrite)
        For i = remove To UBound(myIN)
            PrintLine(FileNumber, myIN(i))
        Next
        FileClose(FileNumber)
    End Sub

End Class
