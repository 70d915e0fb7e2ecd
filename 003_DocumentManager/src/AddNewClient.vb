' Builds a client's folder on disk from either a business name or a first and last name, plus a
' four-character ID suffix, filed under a letter folder taken from the name's first character.
' AddClient finds the Clients folder under DDM.dataPath and creates the letter and client folders.
' It sets addPath, then creates the subfolders listed in DDMFLDRS.CFG, writing a default list if
' that file is missing. The click handler returns OK only once addPath has been set.
Imports System.Text

Public Class AddNewClient
    ''' <summary>
    ''' Stays Nothing unless AddClient reaches or creates the client folder; the click handler
    ''' treats Nothing as failure and keeps the form open.
    ''' </summary>
    Public addPath As String
    Private Sub ADDBTN_Click(sender As Object, e As EventArgs) Handles AddBTN.Click

        ' A non-blank business name takes precedence, and the first and last name boxes are then
        ' ignored.
        If EntityTXT.Text.Trim <> "" Then

            ' Only the length is checked, so any four characters pass, not just digits.
            If SSNTXT.Text = "" Or SSNTXT.Text.Length <> 4 Then
                MessageBox.Show("Last four digits of ID number must be entered.", "Missing Data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                SSNTXT.Focus()
                Exit Sub
            End If
            If EntityTXT.Text.IndexOfAny(IO.Path.GetInvalidFileNameChars()) >= 0 Then
                MessageBox.Show("Business name contains characters that cannot be used in a folder name.", "Invalid Data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                EntityTXT.Focus()
                Exit Sub
            End If
            ' For example, " Acme " with "1234" gives "Acme (1234)" filed under letter folder "A".
            Dim folder As String = EntityTXT.Text.Trim & " (" & SSNTXT.Text & ")"
            Dim letterFld As String = EntityTXT.Text.Trim.Substring(0, 1).ToUpper
            AddClient(folder, letterFld)
            If addPath Is Nothing Then Exit Sub
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        ElseIf FirstNameTXT.Text.Trim <> "" And LastNameTXT.Text.Trim <> "" And SSNTXT.Text.Length = 4 Then

            ' For example, "Doe" and "Jane" with "1234" give "Doe, Jane (1234)" under "D".
            Dim folder As String = LastNameTXT.Text.Trim & ", " & FirstNameTXT.Text.Trim & " (" & SSNTXT.Text & ")"
            Dim letterFld As String = LastNameTXT.Text.Trim.Substring(0, 1).ToUpper
            AddClient(folder, letterFld)
            If addPath Is Nothing Then Exit Sub
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            ' Reports only the first missing field, checked in the order first name, last name,
            ' ID.
            Dim empty As String = ""
            If empty = FirstNameTXT.Text.Trim Then
                MessageBox.Show("First name must be entered.", "Missing Data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                FirstNameTXT.Focus()
            ElseIf empty = LastNameTXT.Text.Trim Then
                MessageBox.Show("Last name must be entered.", "Missing Data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                LastNameTXT.Focus()
            ElseIf SSNTXT.Text.Length <> 4 Then
                MessageBox.Show("Last four digits of ID number must be entered.", "Missing Data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                SSNTXT.Focus()
            End If
        End If

    End Sub

    Private Sub AddClient(ByVal clientFolderName As String, ByVal letterFolder As String)

        Dim dataRoot As String = DocumentManager.DDM.dataPath

        Dim sBaseFolder As String = IO.Path.Combine(dataRoot, "Clients")
        ' Windows finds the cabinet in any case; Linux only in the case it has on disk.
        If IO.Directory.Exists(dataRoot) Then sBaseFolder = If(IO.Directory.GetDirectories(dataRoot).FirstOrDefault(Function(d) IO.Path.GetFileName(d).ToUpper = "CLIENTS"), sBaseFolder)

        ' When no Clients folder exists under the data root, nothing is created and addPath stays
        ' Nothing.
        If My.Computer.FileSystem.DirectoryExists(sBaseFolder) Then
            'Does the letter folder (A, B...Z) exist?
            sBaseFolder = IO.Path.Combine(sBaseFolder, letterFolder)
            ' A failure here is reported but does not stop the method; creating the client folder
            ' inside it then fails and exits.
            If Not My.Computer.FileSystem.DirectoryExists(sBaseFolder) Then
                Try
                    MkDir(sBaseFolder)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "Make Folder")
                End Try
            End If

            ' Does Client Name Folder Exist
            sBaseFolder = IO.Path.Combine(sBaseFolder, clientFolderName)
            If Not My.Computer.FileSystem.DirectoryExists(sBaseFolder) Then
                Try
                    MkDir(sBaseFolder)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "Make Folder")
                    Exit Sub
                End Try
            End If
            ' Set before the subfolder step, so failures creating subfolders still count as
            ' success.
            addPath = sBaseFolder
            ' The trailing separator takes the place of the backslash in the root token when the
            ' token is replaced below.
            sBaseFolder = sBaseFolder & IO.Path.DirectorySeparatorChar

            'If DDMFLDRS doesn't exist, create one
            If Not My.Computer.FileSystem.FileExists(IO.Path.Combine(dataRoot, "DDMFLDRS.CFG")) Then
                ' Each line is a relative path starting with the root token, which stands for the
                ' client folder; <CURYEAR> marks where the tax year goes.
                With My.Computer.FileSystem.OpenTextFileWriter(IO.Path.Combine(dataRoot, "DDMFLDRS.CFG"), False, Encoding.ASCII)
                    .WriteLine("DDMROOTCLIENTNAMEDDM")
                    .WriteLine("DDMROOTCLIENTNAMEDDM\Tax")
                    .WriteLine("DDMROOTCLIENTNAMEDDM\Tax\<CURYEAR>")
                    .Close()
                End With
            End If


            Dim sreplaceroop As String = "DDMROOTCLIENTNAMEDDM\"

            Dim sFoldersFile As String = My.Computer.FileSystem.ReadAllText(IO.Path.Combine(dataRoot, "DDMFLDRS.CFG"))
            Dim saFolders() As String = Split(sFoldersFile, vbCrLf, , vbBinaryCompare)
            ' Starts at index 1 and skips the first entry, the bare root token, because the client
            ' folder already exists.
            For x As Integer = 1 To UBound(saFolders)
                Dim sSubFolder As String = saFolders(x)
                ' For example, "DDMROOTCLIENTNAMEDDM\Tax\<CURYEAR>" becomes the client path, then
                ' Tax, then DDM.TAXYEAR.
                sSubFolder = sSubFolder.Replace("<CURYEAR>", DDM.TAXYEAR)

                Try
                    ' Backslashes become the platform separator only after the token is replaced.
                    ' Errors, including those from empty entries, are ignored so the remaining
                    ' entries are still tried.
                    MkDir(sSubFolder.Replace(sreplaceroop, sBaseFolder).Replace("\", IO.Path.DirectorySeparatorChar))
                Catch ex As Exception

                End Try

            Next

        Else
            MsgBox("Clients folder not found: " & sBaseFolder, MsgBoxStyle.Critical, "Make Folder")
        End If

    End Sub

    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click

        ' Closing a modal form without setting DialogResult returns Cancel to the caller of
        ' ShowDialog.
        Me.Close()

    End Sub
End Class
