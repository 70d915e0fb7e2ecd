' Logs the user in to the portal web service and downloads chosen files into the folder of the
' tree node selected in the main form. OKBTN_Click works out the account number, username and
' password, and picks a starting path. It then calls CallLoginService over and over, passing each
' returned path into the next call, until a call returns "\DONTCALL\". Each pass authenticates,
' saves the preparer's login, and then shows either the file list or a client or folder picker
' whose choice becomes the next path. The credentials are Shared, so they carry over to later
' instances of the form, and the Load handler fills them from the saved login and clicks OK by
' itself.
Imports System.ServiceModel
Imports DocumentManager.PortalService
Imports System.IO

Public Class DownloadFromPortal
    Private fileToUpload As String
    Private xmlList(0) As String
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, _
             ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder,
             ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Shared, so a username given once is reused by later instances of this form when the textbox
    ''' is left empty.
    ''' </summary>
    Private Shared username As String
    Private Shared pwd As String
    ''' <summary>
    ''' Set in OKBTN_Click before any service call, and CallLoginService reads it without checking
    ''' it again.
    ''' </summary>
    Private Shared acctNumber As Integer
    ''' <summary>
    ''' Chooses the service list sent to the server and the picker shown when no files come back.
    ''' </summary>
    Private calledBy As DDM.PortalCalledBy

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        Me.Close()

    End Sub

    Public Sub New(ByVal cb As DDM.PortalCalledBy)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        calledBy = cb

    End Sub

    Private Sub OKBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBTN.Click
        acctNumber = Me.GetAccountNumber
        ' GetAccountNumber gives 0 for a blank or non-numeric setting, so the form stops here
        ' without making any service call.
        If acctNumber = 0 Then
            MsgBox("Please go to Setup->Options and enter a valid Account Number.", MsgBoxStyle.Critical, "No Account Number")
            Exit Sub
        End If

        ' A typed name takes priority; the shared name falls back to DDM.portalUserName only while
        ' it is still empty.
        If UserNameTXT.Text <> "" Then
            username = UserNameTXT.Text
            DDM.portalUserName = username
        ElseIf username = "" Then
            username = DDM.portalUserName
        End If

        ' A typed password takes priority; otherwise a cached one is kept, and the saved preparer
        ' login is read only when nothing is cached.
        If PasswordTXT.Text <> "" Then
            pwd = PasswordTXT.Text
        ElseIf pwd = "" Then
            ' Logged in through another form: the login kept for this preparer.
            Dim kept As SFPPreparer = New PreparerSFPXML().LookupSFPPreparer(DDM.preparerName)
            If kept IsNot Nothing Then pwd = kept.pwd
        End If

        Dim suggestedPath As String
        ' Client downloads start from a path tied to the selected client folder; the other modes
        ' start from the "\NONCLIENT\" marker, which also silences the first "no files" message.
        If calledBy = DDM.PortalCalledBy.DownloadClient Then
            'get the folder path and client name for the currently selected node
            Dim clientFoldersPath As String = DDM.DdmTree1.GetClientFoldersPathFromNode(DDM.DdmTree1.SelectedNode)
            Dim dir As New DirectoryInfo(clientFoldersPath)
            'if we were called from a client we want to check for an existing preparer entry for the client
            Dim files() As FileInfo = dir.GetFiles("*.ddmpsp")
            ' When a .ddmpsp file exists, the base name of the first one listed is sent, e.g.
            ' "Smith.ddmpsp" gives "Smith"; otherwise the selected client folder name is sent.
            If files.Count > 0 Then
                'lets try to locate the same clients folder on the server called by the preparer name from the existing entry
                suggestedPath = Path.GetFileNameWithoutExtension(files(0).Name)
            Else
                suggestedPath = DDM.DdmTree1.selectedClientFolder
            End If

        Else
            suggestedPath = "\NONCLIENT\"
        End If
        Dim result As String = CallLoginService(suggestedPath)
        ' Each pass returns either a path chosen in a picker, which drives the next request, or
        ' "\DONTCALL\" to stop; any other value keeps the loop running.
        Do While result <> "\DONTCALL\"
            result = CallLoginService(result)
        Loop
        Me.Close()

    End Sub
    Public Function CallLoginService(ByVal suggestPath As String) As String
        Dim LogInService As New PortalServiceSoapClient
        Dim services As String = ""
        Dim downloads() As String

        Dim wasLoggedIn As Boolean
        ' Login state is read from the main form's label text; when already logged in, a failing
        ' AuthenPassed value is not checked.
        If DDM.PortalLoginStatusLBL.Text <> "Logged In" Then
            wasLoggedIn = False
        Else : wasLoggedIn = True
        End If

        'Determine the services required
        Select Case calledBy
            ' The comma-separated list is the first service argument; only client mode asks for
            ' ClientList and ClientDownloadFiles, and the other two differ only in public versus
            ' private folders.
            Case DDM.PortalCalledBy.DownloadClient
                services = "Authenticate,DomainName,ClientList,PublicFolders,PrivateFolders,ClientDownloadFiles,PortalData"
            Case DDM.PortalCalledBy.DownloadPublic
                services = "Authenticate,DomainName,PublicFolders,NonClientDownloadFiles,PortalData"
            Case DDM.PortalCalledBy.DownloadPrivate
                services = "Authenticate,DomainName,PrivateFolders,NonClientDownloadFiles,PortalData"
        End Select

        'call service
        Dim result As String = ""
        Dim ir As PortalXML
        Try
            ' A failed connection or any other exception, including one from parsing the reply in
            ' PortalXML, shows a message and returns "\DONTCALL\", which ends the loop in
            ' OKBTN_Click.
            result = LogInService.ServiceEntry(services, acctNumber, username, pwd, suggestPath)

            ir = New PortalXML(result)
        Catch ex As EndpointNotFoundException
            MsgBox("An error occured.  Unable to connect to secureFilePro server.  Please check your netowrk connection and any security software that may be preventing communication.", MsgBoxStyle.Exclamation, "Login Error")
            Return "\DONTCALL\"
        Catch ex As Exception
            MsgBox(ex.Message)
            Return "\DONTCALL\"
        End Try
        'check if logged in successfully
        If Not wasLoggedIn And ir.AuthenPassed < 1 Then
            If ir.AuthenPassed = 0 Then
                MsgBox("Login failed please check your Username and Password and try again.", MsgBoxStyle.Critical, "Login Failed")
                username = ""
                UserNameTXT.Text = ""
                pwd = ""
                PasswordTXT.Text = ""
                Dim preparerXMLHelper As New PreparerSFPXML
                preparerXMLHelper.RemoveSFPPreparer(DDM.preparerName)
                Return "\DONTCALL\"
            Else
                MsgBox("Login failed please check your Username and Password and try again.", MsgBoxStyle.Critical, "Login Failed")
                username = ""
                UserNameTXT.Text = ""
                pwd = ""
                PasswordTXT.Text = ""
                Dim prepSFPXML As New PreparerSFPXML
                prepSFPXML.RemoveSFPPreparer(DDM.preparerName)
                Return "\DONTCALL\"
            End If

        End If
        'save preparer login prefs
        'add sfp element
        Dim preparerSFP As New PreparerSFPXML
        ' The login is saved only when login, name and password are all non-empty, so a blank
        ' preparer name skips saving.
        Dim sfp As New SFPPreparer(DDM.preparerName, username, pwd, DDM.acctNum)
        If sfp.login <> "" And sfp.name <> "" And sfp.pwd <> "" Then
            preparerSFP.AddSFPPreparer(sfp)
        End If


        'set the home form to logged in if we are not already logged in
        DDM.PortalLoginStatusLBL.Text = "Logged In"
        DDM.LogInOutLink.Text = "Log Out"
        downloads = ir.DownloadFilesList
        Dim state As Long
        ' state chooses the next step: 1 shows the file list, and 2, 3 and 4 show the client,
        ' public-folder or private-folder picker when nothing came back.
        If downloads IsNot Nothing Then
            state = 1
        Else
            Select Case calledBy
                Case DDM.PortalCalledBy.DownloadClient
                    MsgBox("There are no files available to download for this client.", MsgBoxStyle.Critical, "No Files Available")
                    state = 2

                Case DDM.PortalCalledBy.DownloadPublic
                    ' With the "\NONCLIENT\" start path an empty result is expected on the first
                    ' pass, so only passes for a chosen folder warn.
                    If suggestPath <> "\NONCLIENT\" Then
                        MsgBox("There are no files available to download the selected folder.", MsgBoxStyle.Critical, "No Files Available")
                    End If
                    state = 3
                Case DDM.PortalCalledBy.DownloadPrivate
                    If suggestPath <> "\NONCLIENT\" Then
                        MsgBox("There are no files available to download the selected folder.", MsgBoxStyle.Critical, "No Files Available")
                    End If
                    state = 4
            End Select
        End If

        Dim sResult As String = ""

        Select Case state
            Case 1 ' Files to download
                Dim downloadFiles As New DownloadFilesList(downloads)
                ' After the dialog, downloads is replaced by the file list the dialog returns, and
                ' sResult decides what happens next.
                downloadFiles.ShowDialog()
                sResult = downloadFiles.sResult
                downloads = downloadFiles.getFiles
                ' "\CHANGE\" opens the picker for this mode, and the picker's choice becomes the
                ' next path: folders for public and private, clients for client mode.
                If sResult = "\CHANGE\" Then
                    ' change destination folder
                    Select Case calledBy
                        Case DDM.PortalCalledBy.DownloadPublic
                            Dim pf As New PortalDownloadFolders(ir.PublicFolderList)
                            pf.ShowDialog()
                            sResult = pf.sResult
                        Case DDM.PortalCalledBy.DownloadPrivate
                            Dim pf As New PortalDownloadFolders(ir.PrivateFolderList)
                            pf.ShowDialog()
                            sResult = pf.sResult
                        Case DDM.PortalCalledBy.DownloadClient
                            Dim cf As New PortalClientList(ir.ClientList)
                            cf.ShowDialog()
                            sResult = cf.sResult
                    End Select
                Else
                    ' download file(s)
                    If sResult <> "" And sResult <> "\DONTCALL\" Then
                        ' Any non-empty result other than "\DONTCALL\" starts the download, after
                        ' which "\DONTCALL\" is returned so the loop ends.
                        Dim result2 As UploadData = DownloadFile(downloads, ir.DomainName)
                        ' Only the last file's status is checked, because DownloadFile returns the
                        ' UploadData from its final iteration.
                        If result2.Success = "OK" Then
                            MsgBox("Download successful.", MsgBoxStyle.Information, "File Downloaded")
                        End If
                        sResult = "\DONTCALL\"
                    End If
                End If

            Case 2 ' pick client
                ' process download from a selected client
                Dim pc As New PortalClientList(ir.ClientList)
                pc.ShowDialog()
                sResult = pc.sResult

            Case 3 ' pick public folder
                ' process download in selected public folder
                Dim pf As New PortalDownloadFolders(ir.PublicFolderList)
                pf.ShowDialog()
                sResult = pf.sResult

            Case 4 ' pick private folder
                ' process download in selected private folder
                Dim pf As New PortalDownloadFolders(ir.PrivateFolderList)
                pf.ShowDialog()
                sResult = pf.sResult
        End Select

        ' The dialog's result is returned unchanged, so an empty string makes OKBTN_Click call
        ' again with an empty path.
        Return sResult
    End Function
    Public Function GetAccountNumber() As Integer
        'Check for  a valid account number
        Dim intAccountNumber As Integer
        ' Val reads leading digits, so "123abc" gives 123 and "abc" gives 0; the Double is
        ' converted to Integer on return.
        intAccountNumber = Val(DDM.acctNum)
        Return intAccountNumber
    End Function
    Private Function DownloadFile(ByVal filePath() As String, ByVal domainName As String) As UploadData
        Dim downloadResult As UploadData = Nothing
        Dim fileBytes() As Byte = Nothing
        ' The mutex name comes from the executable folder, e.g. "C:\App\" becomes "CAPPBUSY". The
        ' mutex is created owned, stored on DDM.busyMutex, and closed only after every file has
        ' been written.
        Dim mHandle As New Threading.Mutex(True, DDM.exeDir.ToUpper.Replace(":", "").Replace("\", "") & "BUSY")
        DDM.busyMutex = mHandle
        For Each p In filePath
            ' Portal paths are joined with "\"; GetFileName takes the last segment, and
            ' p.Replace(fName, "") leaves the folder part for the service call.
            Dim fName As String = IO.Path.GetFileName(p.Replace("\", IO.Path.DirectorySeparatorChar)) ' a portal path, joined with \
            Dim LogInService As New PortalServiceSoapClient
            Dim result As String = LogInService.DownloadFile(domainName, username, pwd, p.Replace(fName, ""), fName, fileBytes, "YOUR_PORTAL_KEY")
            Dim sfx As Integer = 0
            Dim newName As String = fName
            ' Clashing names get a counter, always built from the original name: if report.pdf
            ' exists, report(0).pdf is tried, then report(1).pdf, and so on.
            Do While My.Computer.FileSystem.FileExists(IO.Path.Combine(DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode), newName))
                newName = IO.Path.GetFileNameWithoutExtension(fName) & "(" & sfx.ToString & ")" & IO.Path.GetExtension(fName)
                sfx += 1
            Loop
            IO.File.WriteAllBytes(IO.Path.Combine(DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode), newName), fileBytes)
            ' Overwritten on each pass, so only the last file's status is returned, and an empty
            ' array returns Nothing.
            downloadResult = New UploadData(result, fName, p, 1)
        Next
        DDM.busyMutex.Close()
        Return downloadResult
    End Function


    Private Sub DownloadFromPortal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' When already logged in, OK runs at once with the cached credentials.
        If DDM.PortalLoginStatusLBL.Text = "Logged In" Then
            OKBTN.PerformClick()
        Else
            'first we try to get preparer from xml
            Dim sp As New PreparerSFPXML
            Dim sfp As SFPPreparer = sp.LookupSFPPreparer(DDM.preparerName)

            ' With no saved login the form stays open for the user to type one.
            If sfp Is Nothing Then Exit Sub

            ' All three saved fields must be non-empty before they replace the shared credentials
            ' and OK is clicked automatically.
            If sfp.login <> "" And sfp.name <> "" And sfp.pwd <> "" Then
                username = sfp.login
                pwd = sfp.pwd
                OKBTN.PerformClick()
            End If
        End If


    End Sub
End Class
