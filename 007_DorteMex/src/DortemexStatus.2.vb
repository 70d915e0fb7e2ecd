' Keeps one saved job per client as a text file in a DorteMex folder under dbfPath, found by a
' file name that starts with the client's encrypted SSN. LoadSavedJob reads the first matching
' file back into the form: the file's lines fill the files-to-submit list, and the job parsed from
' its name sets the check boxes and email field. SaveTheJob builds a job from those controls,
' deletes the old file and writes the list again under the job's file name. A loaded job that is
' marked ready is saved again at once through SaveTheJob(True). The shared properties let other
' code set the paths and settings for every instance.
Imports System.IO

Partial Public Class DortemexStatus
    Inherits System.Windows.Forms.Form

#Region "Properties"
    Private Property handleChange As Boolean
    ''' <summary>
    ''' Set back to False at the end of SaveTheJob, once the list has been written.
    ''' </summary>
    Private Property edited As Boolean
    Private Property saveNow As Boolean

    ''' <summary>
    ''' Each shared property only passes its value to or from a backing field, so every form
    ''' instance and any other code see the same value.
    ''' </summary>
    Public Shared Property extPath() As String
        Get
            Return pExtPath
        End Get
        Set(ByVal value As String)
            pExtPath = value
        End Set
    End Property

    Public Shared Property extDataPath() As String
        Get
            Return pExtDataPath
        End Get
        Set(ByVal value As String)
            pExtDataPath = value
        End Set
    End Property

    Public Shared Property intOrExt() As Boolean
        Get
            Return pIntOrExt
        End Get
        Set(ByVal value As Boolean)
            pIntOrExt = value
        End Set
    End Property

    Public Shared Property dataPath() As String
        Get
            Return pdataPath
        End Get
        Set(ByVal value As String)
            pdataPath = value
        End Set
    End Property

    Public Shared Property preparerName() As String
        Get
            Return pPreparerName
        End Get
        Set(ByVal value As String)
            pPreparerName = value
        End Set
    End Property

    Public Shared Property dbfPath() As String
        Get
            Return pdbfPath
        End Get
        Set(ByVal value As String)
            pdbfPath = value
        End Set
    End Property

    Public Shared Property acctNum() As String
        Get
            Return pacctNum
        End Get
        Set(ByVal value As String)
            pacctNum = value
        End Set
    End Property

    Public Shared Property BBSPass() As String
        Get
            Return pBBSPass
        End Get
        Set(ByVal value As String)
            pBBSPass = value
        End Set
    End Property

#End Region

    Sub New()
        ' gwLite is set before the designer code runs.
        gwLite = False
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' GetExternalPath later takes the drive from this startup folder.
        exeDir = System.Windows.Forms.Application.StartupPath
        EZTwain.SetVendorKey("Example Vendor Inc.", 0)
    End Sub

    ''' <summary>
    ''' Decrypts the SSN into a client ID and looks up that client's path with EDMMGR. A path that
    ''' starts with "\" has no drive, so the first two characters of exeDir are put in front: with
    ''' exeDir "C:\App", "\Docs" becomes "C:\Docs".
    ''' </summary>
    Private Function GetExternalPath(ByVal encSSN As String) As String
        Dim EDM_APP As String
        Dim clientID As String = GWDownload.decryptSSN(encSSN)
        EDM_APP = EDMMGR(clientID)

        If EDM_APP.StartsWith("\") Then EDM_APP = exeDir.Substring(0, 2) & EDM_APP

        Return EDM_APP
    End Function
    Private Sub SavedJobsLVW_DrawColumnHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles SavedJobsLVW.DrawColumnHeader
        e.DrawDefault = True
    End Sub

    Private Sub SavedJobsLVW_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewItemEventArgs) Handles SavedJobsLVW.DrawItem
        e.DrawDefault = True
        ' Rows whose third column is not "True" get state image 2 in place of the normal check
        ' image.
        If e.Item.SubItems(2).Text <> "True" Then e.Item.StateImageIndex = 2
    End Sub


    Private Sub SavedJobsLVW_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles SavedJobsLVW.ItemChecked
        ' With check boxes on, checking an item changes its state image, so image 2 is set again
        ' here.
        If e.Item.SubItems(2).Text <> "True" Then e.Item.StateImageIndex = 2
    End Sub

    Private Sub LoadSavedJob(ByVal wci As WhichClientCMBItem)
        Dim gwPath As String
        Dim job As GWJobToSend
        Dim r As StreamReader
        ' Path.Combine gives the same path whether or not dbfPath ends in a separator.
        gwPath = Path.Combine(dbfPath, "DorteMex")

        ' Job files are found by the encrypted SSN as a file name prefix, and only the first match
        ' is used. Before the first job is saved there is no job folder.
        If My.Computer.FileSystem.DirectoryExists(gwPath) AndAlso My.Computer.FileSystem.GetFiles(gwPath, FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN & "*").Count > 0 Then
            ClearJobScreen(True)
            ' The constructor parses the first matching file name, and toFilename below rebuilds
            ' that name to open the file.
            job = New GWJobToSend(Path.GetFileName(My.Computer.FileSystem.GetFiles(gwPath, FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN & "*")(0)))
            FilestosubmitLBX.Items.Clear()
            r = My.Computer.FileSystem.OpenTextFileReader(Path.Combine(dbfPath, "DorteMex", job.toFilename))
            Do While r.EndOfStream = False
                FilestosubmitLBX.Items.Add(r.ReadLine)
            Loop

            r.Close()

            ' Job type "4" only selects OrgLiteRDO and leaves both check boxes as ClearJobScreen
            ' set them. Any value not listed changes no control.
            Select Case job.jobType
                Case "0" ' tax only
                    PopulateCHK.Checked = False
                    TradesCHK.Checked = False
                Case "1" ' tax with trades
                    PopulateCHK.Checked = False
                    TradesCHK.Checked = True
                Case "2" ' tax with data entry
                    PopulateCHK.Checked = True
                    TradesCHK.Checked = False
                Case "3" ' tax with trades and data entry
                    PopulateCHK.Checked = True
                    TradesCHK.Checked = True
                Case "4" ' organizer only
                    OrgLiteRDO.Checked = True
            End Select

            EmailTXT.Text = job.emailAddress
            ' An empty address leaves EmailCHK unchanged.
            If job.emailAddress <> "" Then EmailCHK.Checked = True

            ' The ready job is written again from the controls that were just filled in, with the
            ' current user name and the ready flag still set.
            If job.readyToSend = True Then SaveTheJob(True)
        Else
            ClearJobScreen(False)
        End If
    End Sub

    Private Sub SaveTheJob(ByVal isReady As Boolean)
        ' A client must be selected, because the file name prefix comes from that client's
        ' encrypted SSN.
        If IsNothing(WhichClientCMB.SelectedItem) Then
            MsgBox("You must select a client to build a job for before saving.", MsgBoxStyle.Critical, "No Client Selected")
            Exit Sub
        End If

        Dim wci As WhichClientCMBItem = WhichClientCMB.SelectedItem
        Dim oldJob As GWJobToSend = Nothing
        Dim job As GWJobToSend
        Dim jobType As Int64
        Dim jobCreatedDate As String
        Dim toemailAddress As String
        Dim gwPath As String
        Dim w As StreamWriter
        Dim s As String

        ' An older file for the client is parsed only so that its created date can be kept.
        If My.Computer.FileSystem.DirectoryExists(Path.Combine(dbfPath, "DorteMex")) AndAlso My.Computer.FileSystem.GetFiles(Path.Combine(dbfPath, "DorteMex"), FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN & "*").Count > 0 Then
            oldJob = New GWJobToSend(Path.GetFileName(My.Computer.FileSystem.GetFiles(Path.Combine(dbfPath, "DorteMex"), FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN & "*")(0)))
        End If

        ' Data entry adds 2 and trades add 1, so both boxes checked gives 3 and neither gives 0.
        ' The organizer option gives 4 whatever the boxes show.
        If OrgLiteRDO.Checked Then
            jobType = 4
        Else
            If PopulateCHK.Checked Then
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
        End If

        toemailAddress = ""

        If EmailCHK.Checked = True Then
            toemailAddress = EmailTXT.Text

            ' The only check is for an "@" in the text, and an empty box fails that check as well.
            If toemailAddress.Contains("@") = False Or toemailAddress = "" Then
                MsgBox("Please enter valid email address.", MsgBoxStyle.Critical, "Invalid Email")
                EmailTXT.Focus()
                Exit Sub
            End If
        End If

        ' The short date follows the current culture, and any slashes in it become dashes.
        jobCreatedDate = System.DateTime.Today.ToString("d").Replace("/", "-")


        job = New GWJobToSend()
        job.encSSN = wci.encSSN
        job.jobType = jobType.ToString
        job.emailAddress = toemailAddress
        job.userName = Environment.UserName
        If Not IsNothing(oldJob) Then
            job.createdDate = oldJob.createdDate
            job.readyToSend = oldJob.readyToSend
        Else
            job.createdDate = jobCreatedDate
            job.readyToSend = False
        End If

        ' isReady sets the flag in every case, so from the old job only createdDate is kept.
        job.readyToSend = isReady

        ' The job folder is created on the first save.
        If Not My.Computer.FileSystem.DirectoryExists(Path.Combine(dbfPath, "DorteMex")) Then
            MkDir(Path.Combine(dbfPath, "DorteMex"))
        End If

        gwPath = Path.Combine(dbfPath, "DorteMex")

        ' Only the first match is deleted, the same file that loading would have picked.
        If My.Computer.FileSystem.GetFiles(gwPath, FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN & "*").Count > 0 Then
            My.Computer.FileSystem.DeleteFile(My.Computer.FileSystem.GetFiles(gwPath, FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN & "*")(0))
        End If

        ' False opens the file to overwrite it, not to append.
        w = My.Computer.FileSystem.OpenTextFileWriter(Path.Combine(dbfPath, "DorteMex", job.toFilename), False)

        For Each s In FilestosubmitLBX.Items
            w.WriteLine(s)
        Next

        w.Close()
        ' After the file is written, the job is added to the list view and edited is cleared.
        AddJobtoListview(job)
        edited = False
    End Sub


End Class
