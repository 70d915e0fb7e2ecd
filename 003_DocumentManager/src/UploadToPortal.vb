Public Class UploadToPortal
    Dim fileToUpload As String
    Dim xmlList(0) As String
    Shared username As String
    Shared pwd As String

    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, _
    ByVal lpKeyName As String, ByVal lpDefault As String, _
    ByVal lpReturnedString As System.Text.StringBuilder, _
    ByVal nSize As Int32, ByVal lpFileName As String) As Int32

    ' Close the form canceling the Login 
    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        Me.Close()
    End Sub

    Shared acctNumber As Integer
    Private calledBy As DDM.PortalCalledBy

    Public Sub New(ByVal cb As DDM.PortalCalledBy)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        calledBy = cb

    End Sub

    ' Start the upload or login process depending on what the form was called by, either 
    ' logging in or attempting to upload a file.
    Private Sub OKBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBTN.Click
        Dim logMess As String

        acctNumber = GetAccountNumber()
        If acctNumber = 0 Then
            MsgBox("Please go to Setup->Options and enter a valid Account Number.", MsgBoxStyle.Critical, "No Account Number")
            Exit Sub
        End If

        If UserNameTXT.Text <> "" Then
            username = UserNameTXT.Text
            DDM.portalUserName = username
        Else
            username = DDM.portalUserName
        End If

        ' A blank box keeps the password of the login already made (Load's or an earlier one).
        If PasswordTXT.Text <> "" Then pwd = PasswordTXT.Text

        Dim calledPath As String = ""

        If calledBy = DDM.PortalCalledBy.UploadClient Then
            Dim dirInfo As New IO.DirectoryInfo(DDM.DdmTree1.GetClientFoldersPathFromNode(DDM.DdmTree1.SelectedNode))
            Dim portCfgFiles() As IO.FileInfo = dirInfo.GetFiles("*.ddmpsp")
            If portCfgFiles.Count > 0 Then
                calledPath = IO.Path.GetFileNameWithoutExtension(portCfgFiles(0).Name)
            Else
                calledPath = DDM.DdmTree1.selectedClientFolder
            End If
        Else
            calledPath = "\NONCLIENT\"
        End If

        logMess = CallLoginService(calledPath)
        While logMess <> "\DONTCALL\"
            logMess = CallLoginService(logMess)
        End While

        Me.Close()
    End Sub

    Public Function CallLoginService(ByVal suggestPath As String) As String
        Dim uploadStatus As UploadData
        Dim mess As String
        Dim serviceCalls As String

        ' Creae a new object to handle the upload.
        Dim ValService As New PortalService.PortalServiceSoapClient

        ' Get the services that the service is calling depending on what called the form.
        serviceCalls = ""
        Dim ploginStatus As Boolean
        If DDM.PortalLoginStatusLBL.Text <> "Logged In" Then
            ploginStatus = False
        Else
            ploginStatus = True
        End If

        Select Case calledBy
            Case DDM.PortalCalledBy.Login
                serviceCalls = "Authenticate, DomainName"
            Case DDM.PortalCalledBy.UploadClient
                serviceCalls = "Authenticate,DomainName,UploadFolders,PortalData,ExcludedExts,ClientList"
            Case DDM.PortalCalledBy.UploadPublic
                serviceCalls = "Authenticate,DomainName,PublicFolders,PortalData,ExcludedExts"
            Case DDM.PortalCalledBy.UploadPrivate
                serviceCalls = "Authenticate,DomainName,PrivateFolders,PortalData,ExcludedExts"
        End Select

        ' Make the web service call to authenticate the user. 
        Dim loginResponse As String = ""
        Dim accountXML As PortalXML
        Try
            loginResponse = ValService.ServiceEntry(serviceCalls, acctNumber, username, pwd, suggestPath)
            accountXML = New PortalXML(loginResponse)
        Catch ex As ServiceModel.EndpointNotFoundException
            MsgBox("An error occured.  Unable to connect to secureFilePro server.  Please check your netowrk connection and any security software that may be preventing communication.", MsgBoxStyle.Exclamation, "Login Error")
            Return "\DONTCALL\"
        Catch ex As Exception
            MsgBox(ex.Message)
            Return "\DONTCALL\"
        End Try


        ' If the authentication failed then notify the user and return, else do the rest.
        If ploginStatus = False And (accountXML.AuthenPassed < 1) Then

            If accountXML.AuthenPassed = 0 Then
                MsgBox("Login failed please check your Username and Password and try again.", MsgBoxStyle.Critical, "Login Failed")

                username = ""
                UserNameTXT.Text = ""
                pwd = ""
                PasswordTXT.Text = ""
                Dim preps As New PreparerSFPXML
                preps.RemoveSFPPreparer(DDM.preparerName)
                Return "\DONTCALL\"

            ElseIf accountXML.DomainName = "/NONE/" Then
                MsgBox("A portal cannot be found for account number: " & acctNumber.ToString() & ".  Please go to Setup>Options and verify the account number entered.", MsgBoxStyle.Critical, "Login Failed")
                Return "\DONTCALL\"
            Else
                MsgBox("Login failed please check your Username and Password and try again.", MsgBoxStyle.Critical, "Login Failed")

                username = ""
                UserNameTXT.Text = ""
                pwd = ""
                PasswordTXT.Text = ""
                Dim preps As New PreparerSFPXML
                preps.RemoveSFPPreparer(DDM.preparerName)
                Return "\DONTCALL\"
            End If
        End If


        ' User was successfully authenticated.

        'Save the login information to a file for a "save password" feature
        Dim preparerXML As New PreparerSFPXML
        Dim preparer = New SFPPreparer(DDM.preparerName, username, pwd, acctNumber.ToString())

        If preparer.login <> "" And preparer.name <> "" And preparer.pwd <> "" Then
            preparerXML.AddSFPPreparer(preparer)
        End If

        ' Set the info text.
        DDM.PortalLoginStatusLBL.Text = "Logged In"
        DDM.LogInOutLink.Text = "Log Out"

        ' If the form was called for a login then return, else continue.
        If calledBy = DDM.PortalCalledBy.Login Then
            Return "\DONTCALL\"
        End If

        ' Loop throught the DDM grid of files to add up the total file size.  If any file is 
        ' found to be larger than the allowed size, notify the user and return.  Also check
        ' for any excluded file types.
        Dim totFileSize As Long
        For Each item As ListViewItem In DDM.DdmListView1.SelectedItems
            Dim cFile As New IO.FileInfo(item.SubItems(5).Text)
            totFileSize += cFile.Length

            If cFile.Length > accountXML.MaxFileSize Then
                MsgBox("The file you are attempting to upload, " & cFile.Name & ", exceeds the max file limit set by the server.  Please select a file samller than " & (accountXML.MaxFileSize / (1024 * 1024)).ToString & "MB.", MsgBoxStyle.Critical, "File Limit Exceeded")
                Return "\DONTCALL\"
            End If

            Dim excludeFileExts() As String
            excludeFileExts = accountXML.ExcludedExtensions
            If Not IsNothing(excludeFileExts) Then
                If excludeFileExts.Contains((cFile.Extension).TrimStart("."c)) Then
                    MsgBox("Audio and video files cannot be shared via portal.", MsgBoxStyle.Critical, "Excluded File Type")
                    Return "\DONTCALL\"
                End If
            End If
        Next

        ' Check to see that the total file size is below the users allocated portal space,
        ' if not, let the user know and return. 
        If totFileSize > accountXML.PortalRemaining * 1024 * 1024 Then
            MsgBox("You do not have enough space remaining in your portal to upload the selected files.  Plese go to support.vendor.example to purchase more space.", MsgBoxStyle.Critical, "Portal Storage Exceeded")
            Return "\DONTCALL\"
        End If


        ' Call the service to upload the file.

        ' Call the appropriate Uupload service.
        Dim fileFolders() As String = accountXML.FolderList
        Dim cService As Long
        If Not fileFolders Is Nothing Then
            cService = 1
        Else
            cService = 2
        End If

        If calledBy = DDM.PortalCalledBy.UploadPublic Then
            cService = 3
        End If
        If calledBy = DDM.PortalCalledBy.UploadPrivate Then
            cService = 4
        End If

        ' Call the service appropriate to the file to be uploaded.
        mess = ""
        Select Case cService
            Case 0
                If CDbl(uploadStatus.Status) <> -1 Then
                    uploadStatus.AddXMLData(accountXML.PortalRemaining, accountXML.PortalSize, accountXML.DomainName)
                    Dim uresult As New UploadResult(uploadStatus)
                    uresult.ShowDialog()
                End If
                mess = "\DONTCALL\"
            Case 1
                Dim pFolderList As New PortalFolderList(fileFolders)
                pFolderList.ShowDialog()
                Dim sndEmail As Boolean = pFolderList.SendEmailCHK.Checked
                mess = pFolderList.sResult

                If mess = "\CHANGE\" Then
                    ' If the the user choose to change the client then call the client list form.
                    Dim clientList As New PortalClientList(accountXML.ClientList)
                    clientList.ShowDialog()
                    mess = clientList.sResult
                ElseIf mess <> "" And mess <> "\DONTCALL\" Then
                    ' Else try to upload the file, displaying any resulting message.
                    uploadStatus = UploadFile(mess, accountXML.DomainName, suggestPath, sndEmail)
                    If CDbl(uploadStatus.Status) <> -1 Then
                        uploadStatus.AddXMLData(accountXML.PortalRemaining, accountXML.PortalSize, accountXML.DomainName)
                        Dim uresult As New UploadResult(uploadStatus)
                        uresult.ShowDialog()
                    End If
                    mess = "\DONTCALL\"
                End If
            Case 2
                Dim clientList As New PortalClientList(accountXML.ClientList)
                clientList.ShowDialog()
                mess = clientList.sResult
            Case 3
                ' Public Folder
                If Not accountXML.PublicFolderList Is Nothing Then
                    Dim pubFolders As New PortalPublicFolders(accountXML.PublicFolderList)
                    pubFolders.ShowDialog()
                    mess = pubFolders.sResult
                    If mess <> "" And mess <> "\DONTCALL\" Then
                        ' Ask if the user is sure they want to place a file in a public folder.
                        Dim mResult As MsgBoxResult = MsgBox("You are about to place a file in the public folder, where every Client with access to your SecureFilePro™ portal can view and download it. Are you sure you want to continue the upload?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Public Folders")
                        If mResult = MsgBoxResult.No Then
                            mess = "\DONTCALL\"
                            Return mess
                        End If

                        uploadStatus = UploadFile(mess, accountXML.DomainName, "", False)
                        If CDbl(uploadStatus.Status) <> -1 Then
                            uploadStatus.AddXMLData(accountXML.PortalRemaining, accountXML.PortalSize, accountXML.DomainName)
                            Dim uresult As New UploadResult(uploadStatus)
                            uresult.ShowDialog()
                        End If
                        mess = "\DONTCALL\"
                    End If
                Else
                    ' No public folders were specified.
                    MsgBox("There are no public folders set up for this portal.", MsgBoxStyle.Critical, "No Public Folders")
                    Return "\DONTCALL\"
                End If
            Case 4
                ' Private Folder
                If Not accountXML.PrivateFolderList Is Nothing Then
                    Dim pvtFolders As New PortalPrivateFolders(accountXML.PrivateFolderList)
                    pvtFolders.ShowDialog()
                    mess = pvtFolders.sResult

                    If mess <> "" And mess <> "\DONTCALL\" Then
                        uploadStatus = UploadFile(mess, accountXML.DomainName, "", False)
                        If CDbl(uploadStatus.Status) <> -1 Then
                            uploadStatus.AddXMLData(accountXML.PortalRemaining, accountXML.PortalSize, accountXML.DomainName)
                            Dim uresult As New UploadResult(uploadStatus)
                            uresult.ShowDialog()
                        End If
                        mess = "\DONTCALL\"
                    End If
                Else
                    ' No private folders were specified.
                    MsgBox("There are no private folders set up for this portal.", MsgBoxStyle.Critical, "No Private Folders")
                    Return "\DONTCALL\"
                End If
        End Select

        Return mess
    End Function

    Public Function GetAccountNumber() As Integer
        ' Function to read the account number from the INI file.
        Dim account As System.Text.StringBuilder = New System.Text.StringBuilder(512)
        Dim acctstring As String
        Dim acct As Integer
        acctstring = ""

        GetPrivateProfileString("PatchManager", "ACCT", acctstring, account, account.Capacity, IO.Path.Combine(DDM.exeDir, "PtchMgr12.INI"))
        If account.ToString().Trim() = "" Then
            acct = 0
        Else
            acct = CInt(Val(account.ToString().Trim()))
        End If

        Return acct
    End Function

    Private Function UploadFile(ByVal uploadPath As String, ByVal domainName As String, ByVal cFolder As String, ByVal sndEmail As Boolean) As UploadData
        Dim fs As IO.FileStream
        Dim fileData() As Byte
        Dim fileName As String
        Dim filePath As String
        Dim portUpload As PortalService.PortalServiceSoapClient
        Dim uploadString As String
        Dim uploadInfo As UploadData

        For Each item As ListViewItem In DDM.DdmListView1.SelectedItems
            filePath = item.SubItems(5).Text
            fileName = IO.Path.GetFileName(filePath)
            fs = IO.File.OpenRead(filePath)
            ReDim fileData(CInt(fs.Length) - 1)
            fs.Read(fileData, 0, CInt(fs.Length))
            fs.Close()
            portUpload = New PortalService.PortalServiceSoapClient

            ' If this is an upload from a client, then add the client folder to the path
            If calledBy = DDM.PortalCalledBy.UploadClient And Not uploadPath.StartsWith("users\clients\") Then
                uploadPath = "users\clients\" & uploadPath
            End If

            uploadString = portUpload.UploadFile(fileData, fileName, domainName, uploadPath, username, pwd, cFolder, sndEmail, "UPLOAD_KEY_PLACEHOLDER")

            If uploadString = "OK" Then
                DDM.AddDatInfo(filePath.Replace(IO.Path.GetExtension(filePath), ".dat"), 0, "Uploaded to Portal")
            End If

            If IsNothing(uploadInfo) Then
                uploadInfo = New UploadData(uploadString, fileName, uploadPath, 1)
            Else
                uploadInfo.AddFile(fileName, uploadString)
            End If
        Next

        Return uploadInfo
    End Function

    Private Sub UploadToPortal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If DDM.PortalLoginStatusLBL.Text = "Logged In" Then
            Me.OKBTN.PerformClick()
        Else
            Dim preparerXML As New PreparerSFPXML
            Dim addedPrep As SFPPreparer = preparerXML.LookupSFPPreparer(DDM.preparerName)
            If addedPrep Is Nothing Then
                Exit Sub
            End If
            If addedPrep.login <> "" And addedPrep.name <> "" And addedPrep.pwd <> "" Then
                username = addedPrep.login
                DDM.portalUserName = addedPrep.login
                Me.PasswordTXT.Text = addedPrep.pwd
                Me.OKBTN.PerformClick()
            End If
        End If
    End Sub

    ' Launch the secureFilePro sign up screen via a web browser
    Private Sub signUpLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles signUpLink.LinkClicked
        If IO.Path.DirectorySeparatorChar = "/"c Then Process.Start("xdg-open", "http://portal-signup.example") Else Process.Start("http://portal-signup.example") ' Mono: the desktop's opener
    End Sub
End Class
