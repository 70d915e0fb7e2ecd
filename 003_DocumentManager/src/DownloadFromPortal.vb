' Logs into the portal web service and downloads chosen files into the folder of the tree node
' selected on the main form. OKBTN_Click reads the account number from an INI file and takes
' credentials from the text boxes or from logins kept earlier. It picks a starting path, then
' calls CallLoginService again and again, feeding each returned path into the next call until
' "\DONTCALL\" comes back. Each call authenticates and then shows either the file list or a folder
' or client picker; the picker's choice becomes the next path. The Shared username, pwd and
' acctNumber fields keep their values across instances of this form within the process.
Imports System.Text
Imports System.IO
Public Class DownloadFromPortal
    Inherits System.Windows.Forms.Form
    Dim fileToUpload As String
    Dim xmlList(0) As String
    ''' <summary>
    ''' Shared, so a login made through one instance of this form is still there when the next
    ''' instance opens; blank text boxes fall back to these values.
    ''' </summary>
    Shared username, pwd As String
    Shared acctNumber As Integer
    ''' <summary>
    ''' Decides which service list CallLoginService sends and which picker is shown when no files
    ''' come back.
    ''' </summary>
    Dim calledBy As DDM.PortalCalledBy

    'getPrivateProfileString
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, _
    ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, _
    ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Public Sub New(ByVal cb As DDM.PortalCalledBy)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        calledBy = cb

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub OKBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBTN.Click
        Dim suggestPath, respText As String

        ' A result of 0 covers a missing or blank ACCT key and any value that Val cannot read as a
        ' number.
        acctNumber = GetAccountNumber()

        If acctNumber = 0 Then
            MsgBox("Please go to Setup->Options and enter a valid Account Number.", MsgBoxStyle.Critical, _
                   "No Account Number")
            Exit Sub
        End If

        ' Blank boxes keep the login already made (Load's saved one or an earlier one).
        If UserNameTXT.Text <> "" Then
            username = UserNameTXT.Text
        ElseIf username = "" Then
            ' The first fallback for a blank box is the user name held on the main form, used only
            ' when no login is kept here yet.
            username = DDM.portalUserName
        End If
        If PasswordTXT.Text <> "" Then
            pwd = PasswordTXT.Text
        ElseIf pwd = "" Then
            ' Logged in through another form: the login kept for this preparer.
            Dim kept As SFPPreparer = New PreparerSFPXML().LookupSFPPreparer(DDM.preparerName)
            If kept IsNot Nothing Then pwd = kept.pwd
        End If

        'save the suggested folder for the portal.
        If calledBy = DDM.PortalCalledBy.DownloadClient Then
            ' If the client folder of the selected node holds a .ddmpsp file, that file's base
            ' name is sent as the client number, so "1234.ddmpsp" gives "1234". Otherwise the
            ' selected client folder name is sent.
            Dim cf As New IO.DirectoryInfo(DDM.DdmTree1.GetClientFoldersPathFromNode(DDM.DdmTree1.SelectedNode))
            Dim cFiles As IO.FileInfo() = cf.GetFiles("*.ddmpsp")
            If cFiles.Count > 0 Then
                suggestPath = Path.GetFileNameWithoutExtension(cFiles(0).Name) 'get the client number
            Else
                suggestPath = DDM.DdmTree1.selectedClientFolder
            End If

        Else
            ' This marker means no folder was chosen yet; CallLoginService suppresses its "no
            ' files in the selected folder" message for it.
            suggestPath = "\NONCLIENT\"
        End If

        'this calls what is actually shown in the method above because of multiple call to the
        'web service if there are options to choose from.
        respText = CallLoginService(suggestPath)
        ' Each call returns either "\DONTCALL\" or whatever the dialogs produced, including an
        ' empty string. Any value other than the marker is sent back as the next suggestPath, so
        ' the loop ends only on the marker.
        Do Until respText = "\DONTCALL\"
            respText = CallLoginService(respText)
        Loop

        Me.Close()
    End Sub

    ''' <summary>
    ''' Makes one ServiceEntry call and parses the reply with PortalXML. It then handles the login
    ''' result and shows the matching dialog. It returns the next path to request, or "\DONTCALL\"
    ''' to stop the loop in OKBTN_Click.
    ''' </summary>
    Public Function CallLoginService(ByVal suggestPath As String) As String
        Dim portalClient = New PortalService.PortalServiceSoapClient
        Dim responseText As String

        Dim serviceList As String = ""
        Dim result As String
        Dim xmlB As PortalXML
        Dim validLogin As Boolean
        Dim picFiles(), docFiles() As String
        Dim uplData As UploadData
        Dim tlfv As Long

        ' When the main form already shows "Logged In", the authentication result in the reply is
        ' ignored below.
        If DDM.PortalLoginStatusLBL.Text <> "Logged In" Then
            validLogin = False
        Else
            validLogin = True
        End If

        'choose the calls to the login portal
        Select Case calledBy
            Case DDM.PortalCalledBy.DownloadClient
                ' The server receives all requested services in one comma-separated string. Only
                ' the client variant asks for ClientList and ClientDownloadFiles.
                serviceList = "Authenticate,DomainName,ClientList,PublicFolders,PrivateFolders,ClientDownloadFiles,PortalData"
            Case DDM.PortalCalledBy.DownloadPublic
                serviceList = "Authenticate,DomainName,PublicFolders,NonClientDownloadFiles,PortalData"
            Case DDM.PortalCalledBy.DownloadPrivate
                serviceList = "Authenticate,DomainName,PrivateFolders,NonClientDownloadFiles,PortalData"
        End Select

        responseText = ""

        Try
            responseText = portalClient.ServiceEntry(serviceList, acctNumber, username, pwd, suggestPath)
            xmlB = New PortalXML(responseText)

        Catch ex As System.ServiceModel.EndpointNotFoundException
            MsgBox("An error occured.  Unable to connect to secureFilePro server.  " &
                   "Please check your netowrk connection and any security software " &
                   "that may be preventing communication.", MsgBoxStyle.Exclamation, "Login Error")
            ' Returning the marker on any failure stops the retry loop in OKBTN_Click.
            Return "\DONTCALL\"

        Catch ex As Exception
            MsgBox(ex.Message)
            Return "\DONTCALL\"
        End Try

        ' An AuthenPassed below 1 counts as a failed login only if the user was not already logged
        ' in.
        If validLogin = False And xmlB.AuthenPassed < 1 Then 'could not log into the portal
            If xmlB.AuthenPassed = 0 Then
                MsgBox("Login failed please check your Username and Password and try again.", _
                       MsgBoxStyle.Critical, "Login Failed")
                ' Clearing the Shared credentials and the saved preparer record stops Load from
                ' logging in again automatically with the rejected login.
                username = ""
                UserNameTXT.Text = ""
                pwd = ""
                PasswordTXT.Text = ""
                Dim pp As New PreparerSFPXML
                pp.RemoveSFPPreparer(DDM.preparerName)


                Return "\DONTCALL\"
            Else
                MsgBox("Login failed please check your Username and Password and try again.", _
                       MsgBoxStyle.Critical, "Login Failed")
                username = ""
                UserNameTXT.Text = ""
                pwd = ""
                PasswordTXT.Text = ""

                Dim pp As New PreparerSFPXML
                pp.RemoveSFPPreparer(DDM.preparerName)

                Return "\DONTCALL\"

            End If

        Else

            ' The login is saved for this preparer only when the name, login and password are all
            ' non-empty. The account number is stored as text.
            Dim sfpp = New SFPPreparer(DDM.preparerName, username, pwd, acctNumber.ToString())
            Dim lfps As New PreparerSFPXML
            If sfpp.login <> "" And sfpp.name <> "" And sfpp.pwd <> "" Then
                lfps.AddSFPPreparer(sfpp)
            End If

            ' Updating the main form lets the next opening of this form click OK by itself from
            ' Load.
            DDM.PortalLoginStatusLBL.Text = "Logged In"
            DDM.LogInOutLink.Text = "Log Out"

            ' Nothing means the reply listed no files, so tlfv picks the picker that matches
            ' calledBy instead of the file list.
            picFiles = xmlB.DownloadFilesList

            If Not picFiles Is Nothing Then
                tlfv = DlFileValues.DOWNLOAD_FILES
            Else
                If calledBy = DDM.PortalCalledBy.DownloadClient Then
                    MsgBox("There are no files available to download for this client.", MsgBoxStyle.Critical, _
                           "No Files Available")
                    tlfv = DlFileValues.NO_FILES_CLIENT
                ElseIf calledBy = DDM.PortalCalledBy.DownloadPublic Then
                    ' On the first pass with "\NONCLIENT\" no folder was chosen yet, so the picker
                    ' opens without an error message.
                    If suggestPath <> "\NONCLIENT\" Then
                        MsgBox("There are no files available to download the selected folder.", MsgBoxStyle.Critical, _
                        "No Files Available")
                    End If
                    tlfv = DlFileValues.NO_FILES_PUBLIC
                ElseIf calledBy = DDM.PortalCalledBy.DownloadPrivate Then
                    If suggestPath <> "\NONCLIENT\" Then
                        MsgBox("There are no files available to download the selected folder.", MsgBoxStyle.Critical, _
                        "No Files Available")
                    End If
                        tlfv = DlFileValues.NO_FILES_PRIVATE
                End If
            End If


            result = ""
            Select Case tlfv
                Case DlFileValues.DOWNLOAD_FILES
                    Dim dlf As New DownloadFilesList(picFiles)
                    dlf.ShowDialog()

                    result = dlf.sResult
                    docFiles = dlf.getFiles

                    ' "\CHANGE\" from the file list means the user wants another location; the
                    ' picker's sResult becomes the next suggestPath.
                    If result = "\CHANGE\" Then
                        Select Case calledBy
                            Case DDM.PortalCalledBy.DownloadPublic
                                Dim cpf As New PortalDownloadFolders(xmlB.PublicFolderList)

                                cpf.ShowDialog()

                                result = cpf.sResult

                            Case DDM.PortalCalledBy.DownloadPrivate
                                Dim cpf As New PortalDownloadFolders(xmlB.PrivateFolderList)

                                cpf.ShowDialog()
                                result = cpf.sResult

                            Case DDM.PortalCalledBy.DownloadClient
                                Dim cfl As New PortalClientList(xmlB.ClientList)

                                cfl.ShowDialog()

                                result = cfl.sResult
                        End Select

                    ElseIf result <> "" And result <> "\DONTCALL\" Then
                        ' Any other non-empty result downloads the checked files and then ends the
                        ' loop.
                        uplData = DownloadFile(docFiles, xmlB.DomainName)

                        If uplData.Success = "OK" Then
                            MsgBox("Download successful.", MsgBoxStyle.Information, "File Downloaded")
                        End If

                        result = "\DONTCALL\"
                    End If

                ' With no client files, the client list lets the user choose another client; that
                ' choice is requested on the next pass.
                Case DlFileValues.NO_FILES_CLIENT
                    Dim cfl As New PortalClientList(xmlB.ClientList)

                    cfl.ShowDialog()

                    result = cfl.sResult

                Case DlFileValues.NO_FILES_PUBLIC
                    Dim cpf As New PortalDownloadFolders(xmlB.PublicFolderList)

                    cpf.ShowDialog()

                    result = cpf.sResult

                Case DlFileValues.NO_FILES_PRIVATE
                    Dim cpf As New PortalDownloadFolders(xmlB.PrivateFolderList)

                    cpf.ShowDialog()

                    result = cpf.sResult

            End Select

            Return result

        End If

    End Function

    ''' <summary>
    ''' Reads the ACCT key from the PatchManager section of PtchMgr12.INI in DDM.exeDir through the
    ''' kernel32 API, with an empty default. Val reads leading digits, so "00123" gives 123, "12ab"
    ''' gives 12 and "abc" gives 0.
    ''' </summary>
    Public Function GetAccountNumber() As Integer
        Dim sBuf As StringBuilder = New StringBuilder(512)
        Dim test As String
        Dim tNum As Integer
        test = ""

        GetPrivateProfileString("PatchManager", "ACCT", test,
        sBuf, sBuf.Capacity, Path.Combine(DDM.exeDir, "PtchMgr12.INI"))

        If sBuf.ToString.Trim = "" Then
            tNum = 0
        Else
            tNum = Val(sBuf.ToString.Trim) 'User leads with Zeros in case tool not used
        End If

        Return tNum

    End Function

    ''' <summary>
    ''' Fetches each portal path through the DownloadFile service and writes its bytes into the
    ''' folder of the selected tree node. Existing files are never overwritten. The UploadData
    ''' returned describes the last file handled.
    ''' </summary>
    Private Function DownloadFile(ByVal filePath() As String, ByVal domainName As String) As UploadData
        Dim dlUpload As UploadData
        Dim fileName, tFilePath As String
        Dim fileBuffer() As Byte
        Dim adjName As String
        Dim vCpy As Integer

        'comb thru each file selsected for download
        For Each tFilePath In filePath
            'get just the file name
            fileName = Path.GetFileName(tFilePath.Replace("\", Path.DirectorySeparatorChar)) ' a portal path, joined with \

            'if file exists in client folder rename it.
            Dim portalClient = New PortalService.PortalServiceSoapClient

            ' The folder argument is the path with the file name removed, so "\Docs\a.pdf" gives
            ' "\Docs\". fileBuffer is filled by the call.
            Dim retStatus As String = portalClient.DownloadFile(domainName, username, pwd, tFilePath.Replace(fileName, ""), fileName, fileBuffer, "YOUR_SERVICE_KEY")
            vCpy = 0
            adjName = fileName

            ' On a name clash the loop tries "a(0).pdf", then "a(1).pdf", and so on until a free
            ' name is found.
            Do While My.Computer.FileSystem.FileExists(Path.Combine(DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode), adjName))
                adjName = Path.GetFileNameWithoutExtension(fileName) & "(" & vCpy.ToString & ")" & Path.GetExtension(fileName)
                vCpy = vCpy + 1
            Loop

            File.WriteAllBytes(Path.Combine(DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode), adjName), fileBuffer)
            dlUpload = New UploadData(retStatus, fileName, tFilePath, DlFileValues.DOWNLOAD_FILES)
        Next

        Return dlUpload

    End Function

    ''' <summary>
    ''' When already logged in, or when a complete saved login exists for this preparer, Load clicks
    ''' OK straight away. Otherwise the form waits for the user to type a login.
    ''' </summary>
    Private Sub DownloadFromPortal_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DDM.PortalLoginStatusLBL.Text = "Logged In" Then
            OKBTN.PerformClick()
        Else
            Dim pp As New PreparerSFPXML
            Dim sfpp As SFPPreparer

            sfpp = pp.LookupSFPPreparer(DDM.preparerName)

            If sfpp Is Nothing Then
                Exit Sub
            End If

            If sfpp.login <> "" And sfpp.name <> "" And sfpp.pwd <> "" Then
                username = sfpp.login
                pwd = sfpp.pwd

                OKBTN.PerformClick()
            End If
        End If

    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        'nothing to do yet
        Me.Close()
    End Sub

End Class
