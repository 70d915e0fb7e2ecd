' Gathers files for a remote processing job, prices it in tokens, zips the files into the selected
' client's folder and hands the job to a modal upload dialog. On load, getLoginInfo reads an
' account number and password from an INI file and trades them with an authorization web service
' for a user ID and password, which are kept in the login and pw fields. GetTokens then uses those
' fields to fetch the token balance, and it is skipped when login is still empty. Two checkboxes
' set both the token cost shown and a numeric job type. Submit checks the cost against the
' balance, then builds a pipe-delimited string for the upload dialog.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text
Imports DocumentManager.DdmTree
Imports DocumentManager.GWAuthorize.WsStatus
Imports DocumentManager.GWAuthorize
Imports Ionic.Zip


Public Class DorteMexJob

    ''' <summary>
    ''' Service credentials returned by the authorization service; they stay empty until
    ''' getLoginInfo succeeds, and SubmitGWJob retries the login when login is empty.
    ''' </summary>
    Dim login As String
    Dim pw As String
    ''' <summary>
    ''' Captured on load from the main window's selected tree node; both go into the submit string,
    ''' and the folder also seeds the scan path.
    ''' </summary>
    Dim selectedClientFolder As String
    Dim selectedClientID As String

    ''' <summary>
    ''' ANSI Win32 INI writer used by SaveSettings; the &amp; and $ type suffixes make it return
    ''' Long and take String arguments.
    ''' </summary>
    Private Declare Function WritePrivateProfileString& Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal AppName$, ByVal KeyName$, ByVal keydefault$, ByVal FileName$)
    ''' <summary>
    ''' Win32 INI reader; copies the value into the StringBuilder up to nSize characters and falls
    ''' back to lpDefault, which is empty at every call here.
    ''' </summary>
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" _
    (ByVal lpAppName As String, ByVal lpKeyName As String, _
    ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, _
    ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Private Sub ExitBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitBTN.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cost is 1 plus one per checked add-on: neither gives 1, one gives 2, both give 3.
    ''' TradesCHK_CheckedChanged uses the same table, so either box leaves the label consistent.
    ''' </summary>
    Private Sub PopulateCHK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopulateCHK.CheckedChanged
        If PopulateCHK.Checked = True Then
            If TradesCHK.Checked Then
                TokensNeededLBL.Text = "3"
            Else
                TokensNeededLBL.Text = "2"
            End If
        Else
            If TradesCHK.Checked Then
                TokensNeededLBL.Text = "2"
            Else
                TokensNeededLBL.Text = "1"
            End If
        End If
    End Sub

    Private Sub SubmitBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubmitBTN.Click
        ' Val turns an empty or non-numeric label into 0, so a cost of 2 against a balance that
        ' never loaded is refused.
        If Val(TokensNeededLBL.Text) > Val(TokensAvailableLBL.Text) Then _
            MsgBox("There are not enough tokens available to complete the job.", MsgBoxStyle.Critical, "Insufficient Tokens") : Exit Sub
        If FilestosubmitLBX.Items.Count = 0 Then _
            MsgBox("You must add files to submit by clicking the 'Add Files' or 'Scan' button.", MsgBoxStyle.Critical, "No Files to Submit") : Exit Sub
        Dim email As String = ""
        If EmailCHK.Checked Then
            email = EmailTXT.Text
            If Not email.Contains("@") Or email = "" Then
                MsgBox("Please enter valid email address.", MsgBoxStyle.Critical, "Invalid Email")
                EmailTXT.Focus()
                Exit Sub
            End If
        End If
        ' Job type works like bits: trades adds 1 and populate adds 2. Both give 3, populate alone
        ' 2, trades alone 1, none 0. Unlike the token cost, the two single add-ons get different
        ' values.
        Dim jobType As Long
        If PopulateCHK.Checked = True Then
            If TradesCHK.Checked Then
                jobType = 3
            Else
                jobType = 2
            End If
        Else
            If TradesCHK.Checked Then
                jobType = 1
            Else
                jobType = 0
            End If
        End If
        Dim files As String = ""
        ' Joins the listed paths with '<' and trims the trailing one, so A.PDF and B.PDF give
        ' 'A.PDF<B.PDF'.
        For Each file In FilestosubmitLBX.Items
            files &= file.ToString & "<"
        Next
        files = files.TrimEnd("<")
        Dim filesPath As String = DDM.DdmTree1.SelectedNode.FullPath
        ' The job folder is a DorteMex subfolder under the selected node's client folder.
        filesPath = DDM.DdmTree1.GetClientFoldersPathFromNode(DDM.DdmTree1.SelectedNode) & "\DorteMex"
        ' Makes the path relative to the data root, compared in upper case. Example: dataPath
        ' "D:\Data" and "D:\DATA\SMITH\DORTEMEX" give "\SMITH\DORTEMEX", then "SMITH\DORTEMEX"
        ' below.
        filesPath = filesPath.ToUpper.Replace(DDM.dataPath.ToUpper, "")
        filesPath = filesPath.TrimStart("\")
        'make directory
        Dim testDir As String = DDM.dataPath.TrimEnd("\") & "\"
        If Not My.Computer.FileSystem.DirectoryExists(DDM.dataPath.TrimEnd("\") & "\" & filesPath) Then
            Try
                ' Creates each missing level in turn below the data root. testDir grows by one
                ' folder plus a backslash per pass, so 'SMITH\DORTEMEX' checks D:\Data\SMITH and
                ' then D:\Data\SMITH\DORTEMEX.
                For Each folder In Split(filesPath, "\")
                    testDir &= folder
                    If Not My.Computer.FileSystem.DirectoryExists(testDir) Then
                        MkDir(testDir)
                    End If
                    testDir &= "\"
                Next
            Catch ex As Exception
                MsgBox(ex.Message)
                Exit Sub
            End Try

        End If


        ' Each file is added with an empty archive folder, so all sit at the zip root under their
        ' own names. Any AddFile or Save failure is shown and ends the submit before anything is
        ' sent.
        Dim zipPath As String = DDM.dataPath.TrimEnd("\") & "\" & filesPath & "\gwtosend.zip"
        Try
            Using zipFile As New ZipFile
                For Each zipItem In FilestosubmitLBX.Items
                    zipFile.AddFile(zipItem, "")
                Next
                zipFile.Save(zipPath)
            End Using
        Catch ex As Exception
            MsgBox("An error occured creating: " & zipPath & ".  " & ex.Message, MsgBoxStyle.Critical, "File Access Error")
            Exit Sub
        End Try

        Dim GWPassString As String = ""
        ' Fields in fixed order: client folder, relative job folder, job type, full zip path,
        ' token cost, email, client ID. The upload dialog receives this string together with the
        ' service credentials.
        GWPassString = selectedClientFolder & "|" & filesPath & "|" & jobType.ToString & "|" & zipPath & "|" & TokensNeededLBL.Text & "|" & email & "|" & selectedClientID
        SubmitGWJob(GWPassString)
        ' Runs only after the upload dialog returns, so a submit that stops earlier keeps the
        ' previously saved email.
        SaveSettings()
        Me.Close()
    End Sub

    Private Sub AddFilesBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFilesBTN.Click
        ' With Resume Next an error skips only the failing statement. If the password check
        ' raises, pwCheck keeps -1, neither branch runs, and that file is neither added nor
        ' reported.
        On Error Resume Next
        AddFilesDLG.InitialDirectory = DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode)
        AddFilesDLG.ShowDialog()
        For Each aFile As String In AddFilesDLG.FileNames
            ' Paths are stored upper-cased, so the duplicate test compares the upper-cased name;
            ' empty names are skipped.
            If FilestosubmitLBX.Items.Contains(aFile.ToUpper) = False And aFile <> "" Then
                ' A count above 9 means ten files are already listed, so the eleventh selection
                ' ends the loop and the rest are dropped.
                If FilestosubmitLBX.Items.Count > 9 Then
                    MsgBox("More than 10 files cannot be submitted in a DorteMex job.  Multiple PDFs can be merged together using the right click menu when two PDFs are selected in the main DDM window.", MsgBoxStyle.Critical, "Too Many Files")
                    Exit For
                End If
                Dim pwCheck As Integer = -1
                pwCheck = If(TypePassword.hasPassword(aFile, DDM.FileType.PDF), 1, 0)
                If pwCheck = 0 Then
                    FilestosubmitLBX.Items.Add(aFile.ToUpper)
                ElseIf pwCheck = 1 Then
                    MsgBox(aFile & " is password protected and cannot be submitted in a DorteMex job.  Please first remove the password and then try to upload.", MsgBoxStyle.Exclamation, "Password Protected")
                End If
            End If
        Next
        ' Clears the remembered selection before the dialog is opened again.
        AddFilesDLG.FileName = ""
    End Sub

    Private Sub TradesCHK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TradesCHK.CheckedChanged
        If TradesCHK.Checked = True Then
            If PopulateCHK.Checked Then
                TokensNeededLBL.Text = "3"
            Else
                TokensNeededLBL.Text = "2"
            End If
        Else
            If PopulateCHK.Checked Then
                TokensNeededLBL.Text = "2"
            Else
                TokensNeededLBL.Text = "1"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reuses one StringBuilder for every INI read; each call overwrites its contents. The stored
    ''' password is decrypted with SetupOptions.UnencryptPW and then encoded again for the service
    ''' call.
    ''' </summary>
    Private Sub getLoginInfo()
        Dim sb As New StringBuilder(512)
        Dim strAccount As String = ""
        Dim pwString As String = ""
        GetPrivateProfileString("PatchManager", "ACCT", "", sb, sb.Capacity, DDM.exeDir & "\PatchManager.INI")
        If sb.ToString.Trim = "" Then
            strAccount = ""
        Else
            strAccount = sb.ToString.Trim
        End If
        GetPrivateProfileString("PatchManager", "PWD", "", sb, sb.Capacity, DDM.exeDir & "\PatchManager.INI")
        If sb.ToString.Trim = "" Then
            pwString = ""
        Else
            pwString = SetupOptions.UnencryptPW(sb.ToString.Trim)
        End If

        ' Val gives 0 for a non-numeric account, so 'ABC' is refused the same way as an empty
        ' account.
        If pwString = "" Or strAccount = "" Or Val(strAccount) = 0 Then
            MsgBox("Missing login information.  Please go to Setup>Options and enter a valid account number and password.", MsgBoxStyle.Exclamation, "Login Error")
            Me.Close()
            Exit Sub
        End If

        ' Prefills the email box with the address saved by SaveSettings on an earlier submit.
        GetPrivateProfileString("Belritec Document Manager", "GWEmail", "", sb, sb.Capacity, DDM.exeDir & "\DMSSetup.INI")
        If sb.ToString.Trim = "" Then
            EmailTXT.Text = ""
        Else
            EmailTXT.Text = sb.ToString.Trim
        End If


        Dim theClient As GWAuthorize.DorteMexAuthorizeServiceClient
        Dim encodedPassword As String
        Dim theResult As GWAuthorize.WsOutput
        Try
            theClient = New GWAuthorize.DorteMexAuthorizeServiceClient
            encodedPassword = DorteMexBatch.Encode(pwString)
            ' The account goes over as an Integer, so '1234' is sent as 1234. A connection failure
            ' shows a message but leaves the form open.
            theResult = theClient.GetGWAuthData(CInt(Val(strAccount)), encodedPassword, "XML")
        Catch ex As Exception
            MsgBox("An error occured.  Unable to connect to DorteMex Authorization server.  Please check your netowrk connection and any security software that may be preventing communication.", MsgBoxStyle.Exclamation, "Login Error")
            Exit Sub
        End Try

        ' Status code 0 means success; any other code shows the service's message and closes the
        ' form.
        If theResult.Status.Code = 0 Then
            login = theResult.GWAuthData.UserID
            pw = theResult.GWAuthData.Password
        Else
            MsgBox("An error occured.  " & theResult.Status.Message & "  If you have setup your account with DorteMex at support.example, please go to Setup>Options and verify your account number and password.", MsgBoxStyle.Exclamation, "Login Error")
            Me.Close()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Leaves before the client fields and token balance are read when no login was obtained;
    ''' getLoginInfo may already have closed the form.
    ''' </summary>
    Private Sub DorteMexJob_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        getLoginInfo()
        If login = "" Then Exit Sub
        selectedClientFolder = DDM.DdmTree1.selectedClientFolder
        selectedClientID = DDM.DdmTree1.GetClientEncSSNFromNode(DDM.DdmTree1.SelectedNode)
        Me.Text = "DorteMex Job For " & selectedClientFolder
        FilestosubmitLBX.Items.Clear()
        GetTokens()
    End Sub

    Private Sub RemoveFilesBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFilesBTN.Click
        FilestosubmitLBX.Items.Remove(FilestosubmitLBX.SelectedItem)
    End Sub

    ''' <summary>
    ''' Shows the upload dialog modally, so the caller saves settings and closes only after it
    ''' returns; any exception is shown with a trailing '7'.
    ''' </summary>
    Sub SubmitGWJob(ByVal passedS As String)

        Try
            If login = "" Then getLoginInfo()
            Dim GWuploadUI As New GWUpload(passedS, login, pw)
            GWuploadUI.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message & "7")
        End Try

    End Sub

    ''' <summary>
    ''' Authenticates with the login and pw fields, so it must run after getLoginInfo. The used
    ''' count is spent plus on hold, while the available count is the service's balance.
    ''' </summary>
    Private Sub GetTokens()

        Dim theClient As New DorteMex.DorteMex.PrimaryServicesClient
        theClient.ClientCredentials.UserName.UserName = login
        theClient.ClientCredentials.UserName.Password = pw

        Dim theResult As DorteMex.DorteMex.tokenInventoryRsp
        Try
            theResult = theClient.getTokenInfo
        Catch ex As Exception
            MsgBox("Unable to connect to DorteMex server.", MsgBoxStyle.Critical, "Connection Error")
            Exit Sub
        End Try

        If theResult.error Then
            MsgBox(theResult.errorDetails)
            Exit Sub
        End If

        Dim theInventory As DorteMex.DorteMex.tokenInventory = theResult.tokenInventory
        TokensAvailableLBL.Text = theInventory.balance.ToString
        TokensBoughtLBL.Text = theInventory.bought.ToString
        TokensUsedLBL.Text = (theInventory.spent + theInventory.onHold).ToString

    End Sub

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Scans to the path from BuildScanPath. If that path is not listed yet but a file already
    ''' exists there, the old file is renamed to the first free numbered name, so with gwScan(1)
    ''' taken it becomes gwScan(2) and the new scan does not overwrite it. If the path is already
    ''' listed, topID is 3 instead of 1.
    ''' </summary>
    Private Sub ScanBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanBTN.Click
        Dim topID As Long = 1
        Dim scanPath As String = DorteMexBatch.BuildScanPath(selectedClientFolder)
        scanPath = scanPath.ToUpper
        ' 'ERROR' from BuildScanPath means no scan is attempted.
        If scanPath = "ERROR" Then

        Else

            If Not FilestosubmitLBX.Items.Contains(scanPath) Then
                If My.Computer.FileSystem.FileExists(scanPath) Then
                    Dim fileNum As Long = 1

                    ' Replace finds 'GWSCAN' only because the path was upper-cased just above.
                    While My.Computer.FileSystem.FileExists(scanPath.Replace("GWSCAN", "gwScan(" & fileNum.ToString & ")"))
                        fileNum += 1
                    End While
                    Try
                        Rename(scanPath, scanPath.Replace("GWSCAN", "gwScan(" & fileNum.ToString & ")"))
                    Catch ex As Exception
                        MsgBox("Unable to rename " & scanPath & " the file may locked or in use.", MsgBoxStyle.Exclamation, "Rename Error")
                        Exit Sub
                    End Try

                End If
            Else
                topID = 3
            End If


            ' CLng of True is -1 and of False is 0, so duplex is -1 or 0.
            Dim duplex As Long = CLng(DuplexCHK.Checked)
            Dim scanner As New Scan
            Dim scanResult As Long = scanner.StartScan(topID, scanPath, duplex)
            ' A result of -1 leaves the list unchanged; any other result adds the path once.
            If scanResult = -1 Then Exit Sub
            If Not FilestosubmitLBX.Items.Contains(scanPath) Then FilestosubmitLBX.Items.Add(scanPath)
        End If

    End Sub

    ''' <summary>
    ''' Writes the email box back to the setup INI, an empty value included, where getLoginInfo
    ''' reads it next time.
    ''' </summary>
    Private Sub SaveSettings()
        Dim forDraketext As TextBox = EmailTXT
        Dim what As String = forDraketext.Text
        WritePrivateProfileString("Belritec Document Manager", "GWEmail", what, DDM.exeDir.TrimEnd("\") & "\DMSSetup.INI")
        forDraketext.Text = what

    End Sub

    Private Sub HelpLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HelpLink.LinkClicked

        MsgBox("Populate add-on: allows you to import a client’s data into Belritec Software. See help text for a list of forms. Cost = 1 token." & vbCrLf & vbCrLf & _
               "Trade add-on: allows you to gather a client’s data from consolidated Forms 1099 and 1099-B and to import that data into Belritec Software. (From the Data Entry, click Import>DorteMex Trades).", _
                MsgBoxStyle.Information, "Job Information")

    End Sub

End Class
