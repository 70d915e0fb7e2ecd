' A Windows form that collects files for a remote processing job, zips them into a per-client
' folder and passes a job description to a GWUpload dialog. On load, getLoginInfo reads stored
' account details from INI files and exchanges them with an authorization web service for the user
' ID and password kept in login and pw. GetTokens then uses those credentials to show the token
' balance. Files come from a file picker or a scanner and are stored upper-cased in the list box.
' Submit checks the token cost set by the two add-on boxes against that balance before zipping.
Imports System.Text
Imports Microsoft.Win32
Public Class DorteMexJob
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal AppName As String, ByVal KeyName As String, ByVal keydefault As String, ByVal FileName As String) As Long
    ''' <summary>
    ''' Fills the caller's StringBuilder with the INI value, or with lpDefault when the key or file
    ''' is absent.
    ''' </summary>
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Filled only when the authorization service returns status 0; Load and SubmitGWJob both treat
    ''' an empty login as not yet authorized.
    ''' </summary>
    Private login As String
    Private pw As String
    ''' <summary>
    ''' Set in Load from the tree selection and reused by Submit's job string and by the scan path.
    ''' </summary>
    Private selectedClientFolder As String
    Private Sub ExitBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitBTN.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The cost is one token plus one for each checked add-on, giving 1, 2 or 3;
    ''' TradesCHK_CheckedChanged repeats this table and must stay consistent with it.
    ''' </summary>
    Private Sub PopulateCHK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopulateCHK.CheckedChanged
        If PopulateCHK.Checked = True Then
            If TradesCHK.Checked = True Then
                TokensNeededLBL.Text = "3"
            Else
                TokensNeededLBL.Text = "2"
            End If
        Else
            If TradesCHK.Checked = True Then
                TokensNeededLBL.Text = "2"
            Else
                TokensNeededLBL.Text = "1"
            End If
        End If
    End Sub

    Private Sub SubmitBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubmitBTN.Click

        Dim clientFolder, PATH, passedS, relativePath, VALIDATED_EMAIL As String
        Dim populateToken As Long

        ' Val reads leading digits and yields 0 for non-numeric text, so the comparison never
        ' throws on odd label contents.
        If Val(TokensNeededLBL.Text) > Val(TokensAvailableLBL.Text) Then
            MsgBox("There are not enough tokens available to complete the job.", MsgBoxStyle.Critical, "Insufficient Tokens")
            Exit Sub
        End If
        If FilestosubmitLBX.Items.Count = 0 Then
            MsgBox("You must add files to submit by clicking the 'Add Files' or 'Scan' button.", MsgBoxStyle.Critical, "No Files to Submit")
            Exit Sub
        End If

        VALIDATED_EMAIL = ""
        If EmailCHK.Checked = True Then
            VALIDATED_EMAIL = EmailTXT.Text
            ' The only validation is a non-empty value containing "@".
            If Not VALIDATED_EMAIL.Contains("@") Or VALIDATED_EMAIL = "" Then
                MsgBox("Please enter valid email address.", MsgBoxStyle.Critical, "Invalid Email")
                EmailTXT.Focus()
                Exit Sub
            End If
        End If


        ' Encodes the add-on choice for the job string: 3 for both, 2 for populate only, 1 for
        ' trades only, 0 for neither.
        If PopulateCHK.Checked = True Then
            If TradesCHK.Checked = True Then
                populateToken = 3
            Else
                populateToken = 2
            End If
        Else
            If TradesCHK.Checked = True Then
                populateToken = 1
            Else
                populateToken = 0
            End If

        End If

        Dim passedFilestoSubmit As String = ""
        For Each item In FilestosubmitLBX.Items
            passedFilestoSubmit = passedFilestoSubmit & item.ToString & "<"

        Next
        passedFilestoSubmit = passedFilestoSubmit.TrimEnd("<")

        ' Cuts the tree path back to the client folder; e.g. "A\Smith\Docs" with client "Smith"
        ' gives InStr 3 + 5 = 8, Mid keeps "A\Smith\", TrimEnd leaves "A\Smith", then the fixed
        ' subfolder chain is appended.
        relativePath = DDM.DdmTree1.SelectedNode.FullPath
        clientFolder = DDM.DdmTree1.GetClientFolderFromPath(relativePath)
        relativePath = Mid(relativePath, 1, InStr(relativePath, clientFolder) + clientFolder.Length)
        relativePath = relativePath.TrimEnd("\")
        relativePath = relativePath & "\TAX\2014\DorteMex"

        ' Walks the relative path one segment at a time under dataPath, creating each missing
        ' level; any failure shows the message and abandons the submit before a zip is written.
        If Not My.Computer.FileSystem.DirectoryExists(DDM.dataPath.TrimEnd("\") + "\" + relativePath) Then
            Try
                Dim path2 As String = DDM.dataPath.TrimEnd("\") & "\"

                ' Check for each newFolder if it exists, create if not.
                Dim newFolder As String
                For Each newFolder In Split(relativePath, "\")
                    path2 = path2 & newFolder
                    If Not My.Computer.FileSystem.DirectoryExists(path2) Then
                        MkDir(path2)
                    End If
                    path2 = path2 & "\"
                Next
            Catch err As Exception
                MsgBox(err.Message)
                Exit Sub
            End Try
        End If

        PATH = DDM.dataPath.TrimEnd("\") & "\" & relativePath & "\gwtosend.zip"
        Try

            ' Using disposes the archive even when Save throws, so a failed save is reported
            ' without leaving the ZipFile open.
            Using zip1 As New Ionic.Zip.ZipFile

                For Each item In FilestosubmitLBX.Items
                    ' An empty directory argument puts each file at the archive root, so the
                    ' original folder paths are not stored.
                    zip1.AddFile(CStr(item), "")

                Next

                zip1.Save(PATH)

            End Using

        Catch err As Exception
            MsgBox("An error occured creating: " & PATH & ".  " & err.Message, MsgBoxStyle.Critical, "File Access Error")
            Exit Sub
        End Try

        ' Pipe-delimited fields in this order: client folder, relative path, add-on code, zip
        ' path, token cost, and email, which is empty when the email box is unchecked.
        passedS = ""
        passedS = selectedClientFolder & "|"
        passedS = passedS & relativePath & "|"
        passedS = passedS & populateToken.ToString & "|"
        passedS = passedS & PATH & "|"
        passedS = passedS & TokensNeededLBL.Text & "|"
        passedS = passedS & VALIDATED_EMAIL


        SubmitGWJob(passedS)
        ' Saving after submission stores the email so that getLoginInfo pre-fills it the next time
        ' the form opens.
        SaveSettings()
        Me.Close()
    End Sub

    Private Sub AddFilesBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFilesBTN.Click
        ' Any error, such as an unusable initial directory, is skipped and execution continues
        ' with the next statement.
        On Error Resume Next
        AddFilesDLG.InitialDirectory = DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode)
        AddFilesDLG.ShowDialog()


        Dim fileName As String
        For Each fileName In AddFilesDLG.FileNames
            ' Items are stored upper-cased, so duplicate checks ignore case; the empty check
            ' covers a cancelled dialog.
            If Not FilestosubmitLBX.Items.Contains(fileName.ToUpper) And Not fileName = "" Then
                ' A count above 9 means ten files are already listed, so the rest of the selection
                ' is dropped.
                If FilestosubmitLBX.Items.Count > 9 Then
                    MsgBox("More than 10 files cannot be submitted in a DorteMex job.  Multiple PDFs can be merged together using the right click menu when two PDFs are selected in the main DDM window.", MsgBoxStyle.Critical, "Too Many Files")
                    Exit For
                End If
                Dim pwCheck As Integer = -1
                ' Only files reported as unprotected are added; protected ones are announced and
                ' skipped.
                pwCheck = If(TypePassword.hasPassword(fileName, DDM.FileType.PDF), 1, 0)
                If pwCheck = 0 Then
                    FilestosubmitLBX.Items.Add(fileName.ToUpper)
                ElseIf pwCheck = 1 Then
                    MsgBox(fileName & " is password protected and cannot be submitted in a DorteMex job.  Please first remove the password and then try to upload.", MsgBoxStyle.Critical, "Password Protected")
                End If


            End If
        Next
        AddFilesDLG.FileName = ""
    End Sub

    Private Sub TradesCHK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TradesCHK.CheckedChanged
        If TradesCHK.Checked = True Then
            If PopulateCHK.Checked = True Then
                TokensNeededLBL.Text = "3"
            Else
                TokensNeededLBL.Text = "2"
            End If
        Else
            If PopulateCHK.Checked = True Then
                TokensNeededLBL.Text = "2"
            Else
                TokensNeededLBL.Text = "1"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the account and password from one INI file and the saved email from another, then asks
    ''' the authorization service for the working credentials. Any failure leaves login empty.
    ''' </summary>
    Private Sub getLoginInfo()
        Dim strAccount As String
        Dim StrAnswer As New StringBuilder(512)
        Dim strPassword As String
        Dim objWS As GWAuthorize.WsOutput
        Dim encodedPassword As String

        ' The same buffer is reused for each read because every call overwrites its contents.
        GetPrivateProfileString("PatchManager", "ACCT", "", StrAnswer, StrAnswer.Capacity, DDM.exeDir & "\PtchMgr12.INI")
        If StrAnswer.ToString.Trim = "" Then
            strAccount = ""
        Else
            strAccount = StrAnswer.ToString.Trim
        End If
        GetPrivateProfileString("PatchManager", "PWD", "", StrAnswer, StrAnswer.Capacity, DDM.exeDir & "\PtchMgr12.INI")
        If StrAnswer.ToString.Trim = "" Then
            strPassword = ""
        Else
            strPassword = DorteMexBatch.Encode(StrAnswer.ToString.Trim)
        End If
        ' Val returns 0 for a non-numeric account, so such values are rejected along with empty
        ' ones.
        If strPassword = "" Or strAccount = "" Or Val(strAccount) = 0 Then 'display error page and get login info
            MsgBox("Missing login information.  Please go to Setup>Options and enter a valid account number and password.", MsgBoxStyle.Exclamation, "Login Error")
            Me.Close()
            Exit Sub
        End If
        GetPrivateProfileString("Belritec Document Manager", "GWEmail", "", StrAnswer, StrAnswer.Capacity, DDM.exeDir & "\DMSSetup.INI")
        If StrAnswer.ToString.Trim = "" Then
            EmailTXT.Text = ""
        Else
            EmailTXT.Text = StrAnswer.ToString.Trim
        End If
        Try
            Dim client As New GWAuthorize.DorteMexAuthorizeServiceClient()
            encodedPassword = DorteMexBatch.Encode(strPassword)
            ' The account is sent as an integer built from Val of the stored text.
            objWS = client.GetGWAuthData(CInt(Val(strAccount)), encodedPassword, "XML")
        Catch ex As Exception
            MsgBox("An error occured.  Unable to connect to DorteMex Authorization server.  Please check your netowrk connection and any security software that may be preventing communication.", MsgBoxStyle.Exclamation, "Login Error")
            Exit Sub
        End Try

        ' Status code 0 is treated as success; any other code shows the service's message and
        ' closes the form.
        If objWS.Status.Code = 0 Then
            login = objWS.GWAuthData.UserID
            pw = objWS.GWAuthData.Password
        Else
            MsgBox("An error occured.  " & objWS.Status.Message & "  If you have setup your account with DorteMex at support.drakesoftware.com, please go to Setup>Options and verify your account number and password.", MsgBoxStyle.Exclamation, "Login Error")
            Me.Close()
            Exit Sub
        End If
    End Sub

    Private Sub DorteMexJob_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Credentials must be fetched first because GetTokens authenticates with login and pw.
        getLoginInfo()

        If login = "" Then
            Exit Sub
        End If
        selectedClientFolder = DDM.DdmTree1.selectedClientFolder()

        Me.Text = "DorteMex Job For " & selectedClientFolder


        FilestosubmitLBX.Items.Clear()

        GetTokens()


    End Sub

    Private Sub RemoveFilesBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFilesBTN.Click
        FilestosubmitLBX.Items.Remove(FilestosubmitLBX.SelectedItem)
    End Sub

    ''' <summary>
    ''' Retries authorization when login is still empty, then shows the upload dialog modally with
    ''' the job string and credentials.
    ''' </summary>
    Public Sub SubmitGWJob(ByVal passedS As String)
        Try
            If login = "" Then
                getLoginInfo()
            End If
            Dim gwUp As New GWUpload(passedS, login, pw)
            gwUp.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message & "7")
        End Try

    End Sub


    ''' <summary>
    ''' Authenticates with the credentials from getLoginInfo. On a connection error or a
    ''' service-reported error, it returns without changing the token labels.
    ''' </summary>
    Private Sub GetTokens()
        Dim client = New DorteMex.DorteMex.PrimaryServicesClient()

        client.ClientCredentials.UserName.UserName = login
        client.ClientCredentials.UserName.Password = pw

        Dim ti As DorteMex.DorteMex.tokenInventoryRsp
        Try
            ti = client.getTokenInfo()
        Catch ex As Exception
            MsgBox("Unable to connect to DorteMex server.", MsgBoxStyle.Critical, "Connection Error")
            Exit Sub
        End Try

        If ti.error = True Then
            MsgBox(ti.errorDetails)
            Exit Sub
        End If

        Dim info As DorteMex.DorteMex.tokenInventory = ti.tokenInventory
        TokensAvailableLBL.Text = info.balance.ToString
        TokensBoughtLBL.Text = info.bought.ToString
        ' Tokens on hold count as used; e.g. 5 spent and 2 on hold show 7.
        TokensUsedLBL.Text = (info.spent + info.onHold).ToString
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Scans into a per-client file and adds it to the list. An existing scan file that is not yet
    ''' listed is renamed first, so the new scan can take the base name.
    ''' </summary>
    Private Sub ScanBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanBTN.Click
        Dim option1 As Long
        Dim scanCode As Long
        option1 = 1

        Dim scanFile As String = ""
        ' The folder passed is the client folder prefixed by its first character, e.g. "Smith"
        ' becomes "S\Smith".
        scanFile = DorteMexBatch.BuildScanPath(Mid(selectedClientFolder, 1, 1) & "\" & selectedClientFolder)

        scanFile = scanFile.ToUpper
        ' The upper-cased result "ERROR" is the signal that no scan path could be built.
        If scanFile = "ERROR" Then
            Exit Sub
        End If


        If Not FilestosubmitLBX.Items.Contains(scanFile) Then
            If My.Computer.FileSystem.FileExists(scanFile) Then
                Dim fileNum As Long = 1
                ' Finds the first free numbered name; e.g. with gwScan(1) already present, fileNum
                ' ends at 2 and the old file becomes gwScan(2).
                While My.Computer.FileSystem.FileExists(scanFile.Replace("GWSCAN", "gwScan(" & fileNum.ToString & ")"))
                    fileNum = fileNum + 1
                End While

                Try
                    Rename(scanFile, scanFile.Replace("GWSCAN", "gwScan(" & fileNum.ToString & ")"))
                Catch ex As Exception
                    MsgBox("Unable to rename " & scanFile & " the file may locked or in use.", MsgBoxStyle.Exclamation, "Rename Error")
                    Exit Sub
                End Try

            End If
        Else
            ' When the scan file is already listed, it is left in place and option 3 is passed
            ' instead of 1.
            option1 = 3
        End If
        ' Converting a Boolean with CLng gives -1 for checked and 0 for unchecked.
        scanCode = CLng(DuplexCHK.Checked)

        Dim scanner As New Scan

        scanCode = scanner.StartScan(option1, scanFile, scanCode)


        ' A result of -1 from StartScan ends the handler without adding the file.
        If scanCode = -1 Then
            Exit Sub
        End If


        If Not FilestosubmitLBX.Items.Contains(scanFile) Then
            FilestosubmitLBX.Items.Add(scanFile)
        End If

    End Sub
    Private Sub SaveSettings()
        'save these settings
        WritePrivateProfileString("Belritec Document Manager", "GWEmail", EmailTXT.Text, DDM.exeDir.TrimEnd("\") & "\" & "DMSSetup.INI")

    End Sub

    Private Sub HelpLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HelpLink.LinkClicked
        MsgBox("Populate add-on: allows you to import a client’s data into Belritec Software. See help text for a list of forms. Cost = 1 token." & vbCrLf & vbCrLf & "Trade add-on: allows you to gather a client’s data from consolidated Forms 1099 and 1099-B and to import that data into Belritec Software. (From the Data Entry, click Import>DorteMex Trades).", MsgBoxStyle.Information, "Job Information")

    End Sub
End Class
