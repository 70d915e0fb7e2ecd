' Collects a client's business name, or last and first name, plus the last four digits of an ID
' number, and creates that client's folder tree under the data path's Clients folder. The click
' handler validates the input and builds the folder name and initial-letter folder. It then calls
' AddClient, which creates the letter folder, the client folder and each subfolder listed in
' DDMFLDRS.CFG. The shared addPath field tells the handler whether the client folder exists, and
' only then does the dialog close with OK.
Imports System.IO

Public Class AddNewClient
    ''' <summary>
    ''' Holds the full client folder path after a successful add and stays Nothing otherwise, so a
    ''' caller can read it once the dialog returns OK.
    ''' </summary>
    Public addPath As String

    Private Sub ADDBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddBTN.Click
        Dim ClientFolderName As String
        Dim LetterFolder As String

        ' A non-blank business name takes precedence, and any typed personal names are then
        ' ignored.
        If EntityTXT.Text.Trim <> "" Then
            If SSNTXT.Text = "" Then
                MessageBox.Show("Last four digits of ID number must be entered.", "Missing Data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                SSNTXT.Focus()
                Exit Sub
            End If

            ' Only the business name is checked for characters that are illegal in file names.
            If EntityTXT.Text.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then
                MessageBox.Show("Business name contains characters that cannot be used in a folder name.", "Invalid Data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                EntityTXT.Focus()
                Exit Sub
            End If

            ' For example, business "Acme" with digits 1234 gives "Acme (1234)" inside letter
            ' folder "A".
            ClientFolderName = EntityTXT.Text.Trim & " (" & SSNTXT.Text & ")"
            LetterFolder = EntityTXT.Text.Trim.Substring(0, 1).ToUpper
        ElseIf FirstNameTXT.Text.Trim <> "" And LastNameTXT.Text.Trim <> "" And SSNTXT.Text <> "" Then
            ClientFolderName = LastNameTXT.Text.Trim & ", " & FirstNameTXT.Text.Trim & " (" & SSNTXT.Text & ")"
            LetterFolder = LastNameTXT.Text.Trim.Substring(0, 1).ToUpper
        Else
            ' Matches the first empty field in the listed order, so only one message is shown per
            ' click.
            Select Case ""
                Case FirstNameTXT.Text.Trim
                    MessageBox.Show("First name must be entered.", "Missing Data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    FirstNameTXT.Focus()
                    Exit Sub
                Case LastNameTXT.Text.Trim
                    MessageBox.Show("Last name must be entered.", "Missing Data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    LastNameTXT.Focus()
                    Exit Sub
                Case SSNTXT.Text
                    MessageBox.Show("Last four digits of ID number must be entered.", "Missing Data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    SSNTXT.Focus()
                    Exit Sub
            End Select
        End If


        ' AddClient assigns addPath only once the client folder exists, so a Nothing here means
        ' the add failed.
        addPath = Nothing
        AddClient(ClientFolderName, LetterFolder)
        If addPath Is Nothing Then
            Exit Sub
        End If


        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        Me.Close()
    End Sub

    Private Sub AddClient(ByVal clientFolderName As String, ByVal letterFolder As String)
        Dim aPath As String = DDM.dataPath.TrimEnd("\"c) & "\Clients"
        Dim possibleSubTypeFoldersLines As String
        Dim possibleSubTypeFolders() As String
        Dim possibleSubTypeFolder As String
        Dim possibleSubTypeFolderAndPath As String
        Dim DirectoryTXTFile As StreamWriter
        Dim lineIndex As Integer

        If My.Computer.FileSystem.DirectoryExists(aPath) Then

            aPath += "\" & letterFolder

            ' A failure here is only reported, and the client folder creation below then fails and
            ' exits.
            If Not My.Computer.FileSystem.DirectoryExists(aPath) Then
                Try
                    MkDir(aPath)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "Make Folder")
                End Try
            End If

            aPath += "\" & clientFolderName

            If Not My.Computer.FileSystem.DirectoryExists(aPath) Then
                Try
                    MkDir(aPath)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "Make Folder")
                    Exit Sub
                End Try
            End If

            ' Trailing backslash lets the template prefix "DDMROOTCLIENTNAMEDDM\" be swapped
            ' wholesale for this path.
            addPath = aPath
            aPath += "\"

            ' The default template lists the root, Tax and a Tax folder for the current tax year.
            If Not My.Computer.FileSystem.FileExists(DDM.dataPath.TrimEnd("\"c) & "\DDMFLDRS.CFG") Then
                DirectoryTXTFile = My.Computer.FileSystem.OpenTextFileWriter(DDM.dataPath.TrimEnd("\"c) & "\DDMFLDRS.CFG", False, System.Text.Encoding.ASCII)
                DirectoryTXTFile.WriteLine("DDMROOTCLIENTNAMEDDM")
                DirectoryTXTFile.WriteLine("DDMROOTCLIENTNAMEDDM\Tax")
                DirectoryTXTFile.WriteLine("DDMROOTCLIENTNAMEDDM\Tax\<CURYEAR>")
                DirectoryTXTFile.Close()
            End If

            possibleSubTypeFolderAndPath = "DDMROOTCLIENTNAMEDDM" & "\"

            possibleSubTypeFoldersLines = My.Computer.FileSystem.ReadAllText(DDM.dataPath.TrimEnd("\"c) & "\DDMFLDRS.CFG")
            possibleSubTypeFolders = Split(possibleSubTypeFoldersLines, vbCrLf)
            ' Starts at index 1, skipping the root template line, because the client folder itself
            ' already exists.
            For lineIndex = 1 To UBound(possibleSubTypeFolders)
                possibleSubTypeFolder = possibleSubTypeFolders(lineIndex)

                ' For example, "DDMROOTCLIENTNAMEDDM\Tax\<CURYEAR>" becomes the client path, then
                ' "Tax\", then the value of DDM.TAXYEAR.
                possibleSubTypeFolder = possibleSubTypeFolder.Replace("<CURYEAR>", DDM.TAXYEAR)
                ' MkDir errors, such as an already existing folder or the empty string left by a
                ' trailing line break, are swallowed so the remaining lines still run.
                Try
                    MkDir((possibleSubTypeFolder.Replace(possibleSubTypeFolderAndPath, aPath)))
                Catch ex As Exception

                End Try
            Next
        Else
            ' Nothing is created unless the Clients folder already exists, and addPath stays
            ' Nothing.
            MsgBox("Clients folder not found: " & aPath, MsgBoxStyle.Critical, "Make Folder")
        End If
    End Sub

End Class
