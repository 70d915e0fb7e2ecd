''' <summary>
''' Stores a password for one file in a companion .dat record, after collecting it twice. The
''' constructor keeps the target file name, and the save handler checks that the two entries match.
''' It treats an empty entry as a request to remove the password, but only once the user confirms.
''' It then calls SetOldPassword, which rewrites the record with a new password line first, followed
''' by every earlier line except the old password line.
''' </summary>
Public Class CreateFilePassword
    Dim fileToProtect As String

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        Me.Close()
    End Sub

    Sub New(ByVal fileName As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


        fileToProtect = fileName

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub SaveBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBTN.Click
        Dim remove As Long 'should we remove

        ' A mismatch clears both boxes and leaves the form open for another try.
        If NewPass.Text <> NewPass2.Text Then
            MsgBox("Passwords do not match.", MsgBoxStyle.Critical, "Mismatch")
            NewPass.Text = ""
            NewPass2.Text = ""
            NewPass.Focus()
        Else
            remove = 0
            ' An empty entry stores no new password; remove = 1 makes SetOldPassword skip the
            ' password line it builds.
            If NewPass.Text = "" Then
                'there is no password given
                'don't sure if they want remove old password
                'I think user mis-typed
                If (MsgBox("Do you want to remove password from this file?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                    "DMS Password") = vbNo) Then
                    NewPass.Text = ""
                    NewPass2.Text = ""
                    NewPass.Focus()
                    Exit Sub
                Else
                    remove = 1
                End If

            End If


            SetOldPassword(fileToProtect, NewPass.Text, remove)
            Me.Close()
        End If

    End Sub
    Public Sub SetOldPassword(ByVal fileName As String, ByVal newpass As String, ByVal remove As Long)

        ' The record sits beside the file with its extension swapped, so report.doc gives
        ' report.dat.
        Dim datafile As String = fileName.Replace(System.IO.Path.GetExtension(fileName), ".dat")

        Dim arrText(0) As String
        ' ANSI, as Encoding.Default is on Windows (on Mono it is UTF-8, which loses the coded bytes over 127).
        Dim encode As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
        Dim ch As String
        Dim password() As Byte
        Dim thedata() As Long
        Dim idx As Long

        Dim encodingSale() As Byte
        Dim f1 As Long
        Dim aline As String
        ch = Space(8)
        ' Fits the password into exactly 8 characters: longer input is cut and shorter input is
        ' padded with spaces, so "abc" becomes "abc     ".
        Mid(ch, 1, 8) = newpass
        password = encode.GetBytes(ch)
        ReDim thedata(8)
        thedata = {10, 15, 20, 5, 3, 8, 25, 9}
        For idx = 0 To 7
            ' Each byte is raised by the table value at the same position, so "a" (97) plus 10
            ' gives 107.
            password(idx) = password(idx) + thedata(idx)
        Next
        ch = Space(256)
        ReDim encodingSale(4)
        encodingSale = {1, 2, 3, 4, 5}
        ' Starting the line with byte 1 is how the reading loop below recognises an earlier
        ' password line and drops it.
        Mid(ch, 1, 8) = encode.GetString(encodingSale)
        Mid(ch, 9, 8) = encode.GetString(password)
        arrText(0) = ch & ",""""" + ",""""" + ""


        f1 = FreeFile()
        If My.Computer.FileSystem.FileExists(datafile) Then
            FileOpen(f1, datafile, OpenMode.Input)
            Do While Not EOF(f1)
                aline = LineInput(f1)
                ' Every other line is kept, so description lines survive a password change.
                If Not aline.StartsWith(Chr(1)) Then
                    'we have previous line here
                    ReDim Preserve arrText(arrText.GetUpperBound(0) + 1)
                    arrText(arrText.GetUpperBound(0)) = aline
                End If
            Loop

            FileClose(f1)
        Else
            ' A file with no record yet gets a default description line after the password line.
            ReDim Preserve arrText(arrText.GetUpperBound(0) + 1)
            arrText(arrText.GetUpperBound(0)) = """Description"", ""Right click and go to Properties to enter Description"", """""

        End If

        ' Output mode empties the record before the kept lines are written back.
        FileOpen(f1, datafile, OpenMode.Output, OpenAccess.Write, OpenShare.LockWrite)

        ' Starting at remove leaves out index 0, the new password line, when the password is being
        ' removed.
        For idx = remove To arrText.GetUpperBound(0)
            PrintLine(f1, arrText(idx))
        Next
        FileClose(f1)
    End Sub
    
End Class
