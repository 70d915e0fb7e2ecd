Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports System.Text

Public Class UploadToPortal
    ''' <summary>
    ''' Win32 INI reader from kernel32; Auto lets the runtime choose the ANSI or Unicode entry
    ''' point, and the result text is written into the StringBuilder up to nSize characters.
    ''' </summary>
    Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Dim fileToUpload As String
    Dim xmlList(0) As String
    ''' <summary>
    ''' These are Shared, so the credentials and account number outlive a single form instance and
    ''' are reused by the next UploadToPortal opened in the same process.
    ''' </summary>
    Private Shared username As String
    Private Shared pwd As String
    Private Shared acctNumber As Integer
    ''' <summary>
    ''' Set once in the constructor. It selects which fields are requested from the service, whether
    ''' login stops after authentication, and which upload branch runs.
    ''' </summary>
    Private calledBy As DDM.PortalCalledBy
    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' The mode must be stored here because the Load handler can press OK automatically, and both
    ''' the OK handler and CallLoginService read calledBy.
    ''' </summary>
    Public Sub New(ByVal cb As DDM.PortalCalledBy)
        ' This call is required by the designer.
        InitializeComponent()
        calledBy = cb
    End Sub

    ''' <summary>
    ''' Validates the account, settles the credentials and the first suggest path, then drives
    ''' CallLoginService in a loop until it returns the "\DONTCALL\" marker.
    ''' </summary>
    Private Sub OKBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBTN.Click
        acctNumber = GetAccountNumber()
        ' Val turns blank or non-numeric text into 0, so a missing account number stops the
        ' process here before any service call.
        If acctNumber = 0 Then
            MsgBox("Please go to Setup->Options and enter a valid Account Number.", MsgBoxStyle.Critical, "No Account Number")
            Exit Sub
        End If
        ' A typed name replaces the one kept on the main form. An empty box falls back to the name
        ' already stored there, for example one set by the Load handler.
        If UserNameTXT.Text <> "" Then
            username = UserNameTXT.Text
            DDM.portalUserName = username
        Else
            username = DDM.portalUserName
        End If
        ' An empty password box keeps the previous shared pwd, which may have come from the stored
        ' preparer record in the Load handler.
        If PasswordTXT.Text <> "" Then
            pwd = PasswordTXT.Text
        End If
        Dim txt As String = ""
        ' In client mode the suggest path is the name, without extension, of whichever *.ddmpsp
        ' file GetFiles returns first. For example, Smith.ddmpsp gives "Smith". If there is no
        ' such file, the selected client folder name is used.
        If calledBy = DDM.PortalCalledBy.UploadClient Then
            Dim DI As New IO.DirectoryInfo(DDM.DdmTree1.GetClientFoldersPathFromNode(DDM.DdmTree1.SelectedNode))
            Dim files() As IO.FileInfo = DI.GetFiles("*.ddmpsp")
            If files.Count > 0 Then
                txt = IO.Path.GetFileNameWithoutExtension(files(0).Name)
            Else
                txt = DDM.DdmTree1.selectedClientFolder
            End If
        Else
            txt = "\NONCLIENT\"
        End If
        Dim retVal As String = CallLoginService(txt)
        ' Each return value becomes the next call's suggest path. For example, a client picked
        ' from the client list is sent back to the service on the next pass, and only "\DONTCALL\"
        ' ends the loop.
        While retVal <> "\DONTCALL\"
            retVal = CallLoginService(retVal)
        End While
        Me.Close()
    End Sub
    ''' <summary>
    ''' Makes one round trip to the portal service. It authenticates when needed, validates the
    ''' selected files against the server limits, then shows the folder or client dialog for the
    ''' mode and possibly uploads. It returns either the next suggest path or "\DONTCALL\".
    ''' </summary>
    Public Function CallLoginService(ByVal suggestPath As String) As String
        'This is the function that connects to the portal service and determine which type of portal is connected and 
        'calls the appropriate form to display.

        Dim SOAPfunction As PortalService.PortalServiceSoapClient = New PortalService.PortalServiceSoapClient
        Dim SOAPFieldList As String = ""
        Dim uf As UploadData

        ' Login state is read only from the main form's label text. The text must match "Logged
        ' In" exactly.
        Dim loggedIn As Boolean
        If DDM.PortalLoginStatusLBL.Text <> "Logged In" Then
            loggedIn = False
        Else
            loggedIn = True
        End If
        ' Login mode asks only for authentication and the domain. Each upload mode adds its own
        ' folder list, portal data and excluded extensions, and client mode also adds the client
        ' lists.
        Select Case calledBy
            Case DDM.PortalCalledBy.Login
                SOAPFieldList = "Authenticate, DomainName"
            Case DDM.PortalCalledBy.UploadClient
                SOAPFieldList = "Authenticate,DomainName,UploadFolders,PortalData,ExcludedExts,ClientList,ClientInfoList"
            Case DDM.PortalCalledBy.UploadPublic
                SOAPFieldList = "Authenticate,DomainName,PublicFolders,PortalData,ExcludedExts"
            Case DDM.PortalCalledBy.UploadPrivate
                SOAPFieldList = "Authenticate,DomainName,PrivateFolders,PortalData,ExcludedExts"
        End Select
        Dim retXML As String = ""
        Dim PXML As PortalXML
        Try
            ' Both the service call and the parsing of its XML sit inside the Try. Any failure
            ' shows a message and returns the marker, so the loop in the OK handler stops.
            retXML = SOAPfunction.ServiceEntry(SOAPFieldList, acctNumber, username, pwd, suggestPath)
            PXML = New PortalXML(retXML)
        Catch ex As EndpointNotFoundException
            MsgBox("An error occured.  Unable to connect to secureFilePro server.  Please check your netowrk connection and any security software that may be preventing communication.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Login Error")
            Return "\DONTCALL\"
        Catch ex As Exception
            MsgBox(ex.Message)
            Return "\DONTCALL\"
        End Try
        ' Authentication results are checked only when not already logged in. A value of 0 means
        ' the credentials were rejected. Any other value below 1 is first checked for the "/NONE/"
        ' domain, which means no portal exists for the account. In both rejection paths the saved
        ' credentials are cleared and the stored preparer record is removed.
        If Not loggedIn And PXML.AuthenPassed < 1 Then
            If PXML.AuthenPassed = 0 Then
                MsgBox("Login failed please check your Username and Password and try again.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Login Failed")
                username = ""
                UserNameTXT.Text = ""
                pwd = ""
                PasswordTXT.Text = ""
                Dim prepXML As New PreparerSFPXML
                prepXML.RemoveSFPPreparer(DDM.preparerName)
                Return "\DONTCALL\"
            Else
                If PXML.DomainName = "/NONE/" Then
                    MsgBox("A portal cannot be found for account number: " + acctNumber.ToString + ".  Please go to Setup>ERO in the Tax Software and verify the account number entered.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Login Failed")
                    Return "\DONTCALL\"
                Else
                    MsgBox("Login failed please check your Username and Password and try again.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Login Failed")
                    username = ""
                    UserNameTXT.Text = ""
                    pwd = ""
                    PasswordTXT.Text = ""
                    Dim prepXML As New PreparerSFPXML
                    prepXML.RemoveSFPPreparer(DDM.preparerName)
                    Return "\DONTCALL\"
                End If
            End If
        End If
        ' Only a successful pass reaches this point. The preparer record is saved only when name,
        ' login and password are all non-empty.
        Dim preparerXML As New PreparerSFPXML
        Dim newPreparer As New SFPPreparer(DDM.preparerName, username, pwd, DDM.acctNum)
        If newPreparer.login <> "" And newPreparer.name <> "" And newPreparer.pwd <> "" Then
            preparerXML.AddSFPPreparer(newPreparer)
        End If
        ' After these labels change, later calls in the loop skip the authentication check.
        DDM.PortalLoginStatusLBL.Text = "Logged In"
        DDM.LogInOutLink.Text = "Log Out"
        ' Login mode ends after authentication, without any file checks or dialogs.
        If calledBy = DDM.PortalCalledBy.Login Then Return "\DONTCALL\"

        Dim fileSize As Long = 0
        ' Column 5 of each selected item holds the file's full path. Each file is checked against
        ' the server's per-file limit in bytes. For example, a MaxFileSize of 10485760 is shown in
        ' the message as 10MB.
        For Each lvi As ListViewItem In DDM.DdmListView1.SelectedItems
            Dim fi As New IO.FileInfo(lvi.SubItems(5).Text)
            fileSize += fi.Length
            If fi.Length > PXML.MaxFileSize Then
                MsgBox("The file you are attempting to upload, " + fi.Name + ", exceeds the max file limit set by the server.  Please select a file samller than " + (PXML.MaxFileSize / (1024 * 1024)).ToString + "MB.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "File Limit Exceeded")
                Return "\DONTCALL\"
            End If
            Dim excExts() = PXML.ExcludedExtensions
            If Not IsNothing(excExts) Then
                ' The extension is compared with its leading dot removed, so ".mp4" is looked up
                ' as "mp4".
                If excExts.Contains(fi.Extension.TrimStart("."c)) Then
                    MsgBox("Audio and video files cannot be shared via portal.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Excluded File Type")
                    Return "\DONTCALL\"
                End If
            End If
        Next

        ' PortalRemaining is treated as megabytes and compared with the total bytes of all
        ' selected files. For example, 5 remaining gives a limit of 5,242,880 bytes.
        If fileSize > PXML.PortalRemaining * 1024 * 1024 Then  'check storage space before going ahead
            MsgBox("You do not have enough space remaining in your portal to upload the selected files.  Plese go to support.softwarevendor.example to purchase more space.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Portal Storage Exceeded")
            Return "\DONTCALL\"
        End If

        ' The presence of a folder list chooses 1 (folder dialog) or 2 (client list). The public
        ' and private modes then override this with 3 or 4.
        Dim fileFolders As String() = PXML.FolderList
        Dim retValue As Long
        If fileFolders IsNot Nothing Then
            retValue = 1
        Else
            retValue = 2
        End If
        If calledBy = DDM.PortalCalledBy.UploadPublic Then retValue = 3
        If calledBy = DDM.PortalCalledBy.UploadPrivate Then retValue = 4
        Dim uploadPath As String = ""
        Select Case retValue
            Case 0 'Finish the servce
                If uf.Status <> -1 Then
                    uf.AddXMLData(PXML.PortalRemaining, PXML.PortalSize, PXML.DomainName)
                    Dim UR As New UploadResult(uf)
                    UR.ShowDialog()
                End If
                Return "\DONTCALL\"
            ' "\CHANGE\" switches to the client list, and its choice is returned as the next
            ' suggest path. Any other real folder uploads the files and ends the loop.
            Case 1 'Get the folder names and select
                Dim pfl As New PortalFolderList(fileFolders)
                pfl.ShowDialog()
                Dim sendEmail As Boolean = pfl.SendEmailCHK.Checked
                uploadPath = pfl.sResult
                If uploadPath = "\CHANGE\" Then
                    Dim prtf As New PortalClientList(PXML.ClientList)
                    prtf.ShowDialog()
                    uploadPath = prtf.sResult
                ElseIf uploadPath <> "" And uploadPath <> "\DONTCALL\" Then
                    uf = UploadFiles(uploadPath, PXML.DomainName, suggestPath, sendEmail)
                    If uf.Status <> -1 Then
                        uf.AddXMLData(PXML.PortalRemaining, PXML.PortalSize, PXML.DomainName)
                        Dim UR As New UploadResult(uf)
                        UR.ShowDialog()
                    End If
                    uploadPath = "\DONTCALL\"
                End If
            ' The chosen client is returned to the OK handler's loop, which calls the service
            ' again with it as the suggest path.
            Case 2 'get the client list
                Dim prtf As New PortalClientList(PXML.ClientList)
                prtf.ShowDialog()
                uploadPath = prtf.sResult
            Case 3 'Upload to Public Folder
                If Not PXML.PublicFolderList Is Nothing Then
                    Dim pubFolders As New PortalPublicFolders(PXML.PublicFolderList)
                    pubFolders.ShowDialog()
                    uploadPath = pubFolders.sResult
                    If uploadPath <> "" And uploadPath <> "\DONTCALL\" Then
                        Dim msgRes As MsgBoxResult
                        ' DefaultButton2 makes No the default button, so pressing Enter cancels
                        ' the public upload.
                        msgRes = MsgBox("You are about to place a file in the public folder, where every Client with access to your SecureFilePro™ portal can view and download it. Are you sure you want to continue the upload?", MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "Public Folders")
                        If msgRes = MsgBoxResult.No Then
                            uploadPath = "\DONTCALL\"
                            Return uploadPath
                        End If
                        ' Public and private uploads pass an empty client folder and never request
                        ' an email.
                        uf = UploadFiles(uploadPath, PXML.DomainName, "", False)
                        If uf.Status <> -1 Then
                            uf.AddXMLData(PXML.PortalRemaining, PXML.PortalSize, PXML.DomainName)
                            Dim UR As New UploadResult(uf)
                            UR.ShowDialog()
                        End If
                        uploadPath = "\DONTCALL\"
                    End If
                Else
                    MsgBox("There are no public folders set up for this portal.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "No Public Folders")
                    Return "\DONTCALL\"
                End If
            Case 4 'Upload to Private Portal Folder
                If Not PXML.PrivateFolderList Is Nothing Then
                    Dim pvtFolders As New PortalPrivateFolders(PXML.PrivateFolderList)
                    pvtFolders.ShowDialog()
                    uploadPath = pvtFolders.sResult
                    If uploadPath <> "" And uploadPath <> "\DONTCALL\" Then

                        uf = UploadFiles(uploadPath, PXML.DomainName, "", False)
                        If uf.Status <> -1 Then
                            uf.AddXMLData(PXML.PortalRemaining, PXML.PortalSize, PXML.DomainName)
                            Dim UR As New UploadResult(uf)
                            UR.ShowDialog()
                        End If
                        uploadPath = "\DONTCALL\"
                    End If
                Else
                    MsgBox("There are no private folders set up for this portal.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "No Private Folders")
                    Return "\DONTCALL\"
                End If
            End Select
        ' Either the marker or a path for the next pass of the loop in OKBTN_Click.
        Return uploadPath
    End Function
    ''' <summary>
    ''' Val reads the leading digits, so "1234" gives 1234 and "" gives 0. CInt throws
    ''' OverflowException for values outside the Integer range.
    ''' </summary>
    Public Function GetAccountNumber() As Integer
        Return CInt(Val(DDM.acctNum))
    End Function
    ''' <summary>
    ''' Uploads every selected file in turn and collects the results. The first file creates the
    ''' result object with a count of 1, and later files are added to it. With no selection the loop
    ''' never runs and Nothing is returned.
    ''' </summary>
    Private Function UploadFiles(ByVal uploadPath As String, ByVal domainName As String, ByVal cFolder As String, ByVal sndEmail As Boolean) As UploadData
        Dim UD As UploadData
        For Each selectedFile As ListViewItem In DDM.DdmListView1.SelectedItems
            Dim selectedFullFile As String = selectedFile.SubItems(5).Text
            Dim selectedFileName As String = IO.Path.GetFileName(selectedFullFile)
            Dim fileStream As IO.FileStream = IO.File.OpenRead(selectedFullFile)
            ' VB array bounds are upper indices, so Length - 1 sizes the buffer to exactly Length
            ' bytes, and the whole file is read into memory.
            Dim fileBytes(fileStream.Length - 1) As Byte
            fileStream.Read(fileBytes, 0, fileStream.Length)
            fileStream.Close()
            Dim SOAPfunction As New PortalService.PortalServiceSoapClient
            ' The StartsWith check keeps the prefix from being added again on later iterations.
            ' For example, "Smith" becomes "users\clients\Smith" once.
            If calledBy = DDM.PortalCalledBy.UploadClient And Not uploadPath.StartsWith("users\clients\") Then
                uploadPath = "users\clients\" + uploadPath
            End If
            Dim uploadRetVal As String = UploadFile(fileBytes, selectedFileName, domainName, uploadPath, username, pwd, cFolder, sndEmail)
            If uploadRetVal = "OK" Then
                ' On "OK" a note is recorded against the file's .dat companion. For example,
                ' C:\a\r.pdf maps to C:\a\r.dat.
                DDM.AddDatInfo(selectedFullFile.Replace(IO.Path.GetExtension(selectedFullFile), ".dat"), 0, "Uploaded to Portal")
            End If
            If IsNothing(UD) Then
                UD = New UploadData(uploadRetVal, selectedFileName, uploadPath, 1)
            Else
                UD.AddFile(selectedFileName, uploadRetVal)
            End If
        Next
        Return UD
    End Function
    ''' <summary>
    ''' Holds a named mutex for the duration of the upload. The name is the executable directory
    ''' uppercased with colons and backslashes removed, plus "BUSY". For example, C:\Apps\Tool gives
    ''' CAPPSTOOLBUSY.
    ''' </summary>
    Public Function UploadFile(ByVal fileBytes As Byte(), ByVal fileName As String, ByVal domainName As String, ByVal uploadPath As String, ByVal userName As String, ByVal password As String, ByVal cFolder As String, ByVal sndEmail As Boolean) As String
        Dim SOAPfunction As PortalService.PortalServiceSoapClient = New PortalService.PortalServiceSoapClient
        DDM.busyMutex = New System.Threading.Mutex(True, DDM.exeDir.ToUpper.Replace(":", "").Replace("\", "") + "BUSY")
        Dim retVal As String = SOAPfunction.UploadFile(fileBytes, fileName, domainName, uploadPath, userName, pwd, cFolder, sndEmail, "YOUR_PORTAL_API_KEY")
        ' Closing the handle ends this form's hold on the busy mutex once the service call
        ' returns.
        DDM.busyMutex.Close()
        Return retVal
    End Function

    ''' <summary>
    ''' When already logged in, or when a stored preparer has a complete login, name and password,
    ''' OK is pressed automatically so the dialog proceeds without input. Otherwise the form waits
    ''' for the user.
    ''' </summary>
    Private Sub UploadToPortal_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If DDM.PortalLoginStatusLBL.Text = "Logged In" Then
            username = DDM.portalUserName
            OKBTN.PerformClick()
        Else
            Dim prepXML As New PreparerSFPXML
            Dim prepSFP As SFPPreparer = prepXML.LookupSFPPreparer(DDM.preparerName)
            If prepSFP Is Nothing Then Exit Sub
            If prepSFP.login <> "" And prepSFP.name <> "" And prepSFP.pwd <> "" Then
                username = prepSFP.login
                DDM.portalUserName = prepSFP.login
                pwd = prepSFP.pwd
                OKBTN.PerformClick()
            End If
        End If
    End Sub

    Private Sub signUpLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles signUpLink.LinkClicked
        ' When the path separator is '/', the link opens through xdg-open. Otherwise the URL is
        ' passed straight to Process.Start.
        If IO.Path.DirectorySeparatorChar = "/"c Then System.Diagnostics.Process.Start("xdg-open", "http://fileportal.example") Else System.Diagnostics.Process.Start("http://fileportal.example") ' Mono: the desktop's opener
    End Sub
End Class
