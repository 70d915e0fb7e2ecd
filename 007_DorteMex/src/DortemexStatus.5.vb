' Runs the main status form's actions. On Shown it reads positional command-line arguments and an
' optional fixed-width setup file into path and account settings. It then starts background
' loading of the client list and pending jobs, and fills the saved-jobs view. Submit zips each
' eligible checked job into its client's DorteMex folder and hands the list to a modal upload
' dialog, which decides what gets renamed. The combo's BeginUpdate in Shown is balanced only by
' EndUpdate in BackgroundWorker2's completion handler, so those two must stay paired.
Imports System.IO
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports Ionic.Zip
Imports System.Text

Partial Public Class DortemexStatus
    Inherits System.Windows.Forms.Form

    Public Enum FileType
        PDF = 1
        DOC = 2
        XLS = 3
    End Enum


    ''' <summary>
    ''' Zips each checked job whose state image is not 2 into the client's DorteMex folder, then
    ''' passes the list to the modal upload dialog. Only jobs it reports as uploaded are renamed
    ''' afterwards.
    ''' </summary>
    Private Sub SubmitBTN_Click(sender As Object, e As System.EventArgs) Handles SubmitBTN.Click

        ' Only checked jobs whose third column reads "True" count here, and one such job is enough
        ' to go on.
        Dim itemCount As Int64 = 0
        For Each sjob As ListViewItem In SavedJobsLVW.CheckedItems

            If sjob.SubItems(2).Text = "True" Then
                itemCount = itemCount + 1
            End If

        Next

        If itemCount = 0 Then
            MsgBox("You must first check a job to be uploaded.", MsgBoxStyle.Critical, "Nothing To Upload")
            Exit Sub
        End If
        Dim fileToSend As String
        Dim jobsToUpload As New List(Of GWJobToSend)
        For Each job As ListViewItem In SavedJobsLVW.CheckedItems

            ' Jobs with state image 2 are skipped without notice, so the dialog can still open
            ' with an empty list.
            If job.StateImageIndex <> 2 Then

                ' Column 7 names a text file listing one file path per line; each path is added at
                ' the zip's root because AddFile gets an empty directory.
                fileToSend = job.SubItems(7).Text
                Dim projectToZip As New GWJobToSend(Path.GetFileName(fileToSend))

                ' FindString matches the client text by prefix and returns the first matching
                ' item.
                Dim klnt As WhichClientCMBItem = WhichClientCMB.Items(WhichClientCMB.FindString(job.SubItems(1).Text))
                ' For an external setup a missing path is looked up from the encoded SSN and
                ' stored on the combo item, so later jobs of the same client reuse it.
                If IsNothing(klnt.Path) And intOrExt = True Then
                    klnt.Path = GetExternalPath(klnt.encSSN)
                End If
                ' A failure to create the folder ends the whole submission, including jobs already
                ' zipped, before any upload dialog appears.
                If Not My.Computer.FileSystem.DirectoryExists(Path.Combine(klnt.Path, "DorteMex")) Then

                    Try

                        My.Computer.FileSystem.CreateDirectory(Path.Combine(klnt.Path, "DorteMex"))
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
                        Exit Sub
                    End Try
                End If
                ' Three-part Combine yields "<client path>\DorteMex\gwtosend.zip".
                Dim uploadZipFilename As String = Path.Combine(klnt.Path, "DorteMex", "gwtosend.zip")
                Try
                    Using projectZip As New ZipFile
                        Dim str As StreamReader = My.Computer.FileSystem.OpenTextFileReader(fileToSend)

                        Do Until str.EndOfStream
                            projectZip.AddFile(str.ReadLine(), "")
                        Loop
                        str.Close()

                        projectZip.Save(uploadZipFilename)
                    End Using
                Catch ex As Exception

                    ' Any failure reading the list or saving the zip also ends the loop, and no
                    ' upload happens.
                    MsgBox("An error occured creating: " & uploadZipFilename & ".  " & vbCrLf & vbCrLf & "Error File = " & ex.Message, MsgBoxStyle.Critical, "File Access Error")
                    Exit Sub
                End Try
                projectToZip.ZipFile = uploadZipFilename
                projectToZip.clientName = getNameFromSSN(projectToZip.encSSN)
                projectToZip.downloadFolder = Path.Combine(getPathFromSSN(projectToZip.encSSN), "DorteMex")
                jobsToUpload.Add(projectToZip)
            End If
        Next job

        ' ShowDialog blocks, so uploaded is read only after the dialog closes; it is checked for
        ' Nothing before renaming.
        Dim GWupl As New GWUpload(jobsToUpload, login, pw)
        GWupl.ShowDialog()
        If Not IsNothing(GWupl.uploaded) Then
            For Each ujob As String In GWupl.uploaded
                renameSentJob(ujob)
            Next
        End If

    End Sub

    Private Sub Button2_Click(sender As Object, e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub ADDMBTN_Click(sender As Object, e As EventArgs) Handles ADDMBTN.Click
        ' intOrExt chooses which of two helper programs in exeDir is started.
        If intOrExt Then
            ' Path.Combine gives exactly one separator: "C:\App\" and "C:\App" both become
            ' "C:\App\drkdms.exe".
            Process.Start(Path.Combine(exeDir, "drkdms.exe"))
        Else
            Process.Start(Path.Combine(exeDir, "ddmcur.exe"))
        End If
    End Sub

    Public Sub selectCleitnInCMB(ssn As String)

        ' The combo is searched for the encrypted SSN; with no match FindString gives -1, which
        ' clears the selection.
        WhichClientCMB.SelectedIndex = WhichClientCMB.FindString(GWDownload.encryptSSN(ssn))


    End Sub

    Private Sub TabControl1_TabIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' The list is reloaded every time the status page becomes the selected tab.
        If TabControl1.SelectedTab.Equals(StatusPAGE) Then
            LoadListView()
        End If
    End Sub

    Private Sub FilestosubmitLBX_DoubleClick(sender As Object, e As EventArgs) Handles FilestosubmitLBX.DoubleClick
        ' Only a single selection is opened, and any error from starting the file is ignored.
        If FilestosubmitLBX.SelectedItems.Count = 1 Then

            Try
                ' Mono starts no document itself; on Linux the desktop's opener (xdg-open) does.
                If Path.DirectorySeparatorChar = "/"c Then
                    ' The quotes keep a path with spaces as one argument to the opener.
                    Process.Start("xdg-open", """" & FilestosubmitLBX.SelectedItem & """")
                Else
                    Process.Start(FilestosubmitLBX.SelectedItem)
                End If
            Catch ex As Exception

            End Try


        End If
    End Sub

    Private Sub BackgroundWorker2_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted
        WhichClientCMB.EndUpdate()
    End Sub

    Private Sub DortemexStatus_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        handleChange = True

        ' Arguments are positional: 0 client SSN, 1 data path, 2 DBF path, 3 preparer name. A
        ' non-empty argument 4 is needed to select the client, and each argument is read only when
        ' all earlier ones exist.
        Dim args() As String = My.Application.CommandLineArgs.ToArray
        If args.Count = 0 Then
        Else
            If args.Count > 1 Then
                dataPath = args(1)
                ' A trailing separator is normalised, so "D:\Data" and "D:\Data\" both become
                ' "D:\Data\". With "#", "D:\Data#" becomes "D:\Data#\" and then "D:\Data", with no
                ' trailing separator.
                dataPath = dataPath.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
                If dataPath.Contains("#") Then
                    dataPath = dataPath.TrimEnd(Path.DirectorySeparatorChar)
                    dataPath = dataPath.TrimEnd("#")


                End If
                ' A drive-less rooted path takes exeDir's root: with exeDir "C:\App", "\Data\"
                ' becomes "C:\Data\".
                If dataPath.StartsWith("\") Then
                    dataPath = System.IO.Path.GetPathRoot(exeDir).TrimEnd("\") & dataPath

                End If

                If args.Count > 2 Then
                    dbfPath = args(2)
                    If args.Count > 3 Then
                        preparerName = args(3)
                        If args.Count > 4 Then
                            If args(0) <> "" And args(4) <> "" Then
                                selectCleitnInCMB(args(0))
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' The path is relative to the working directory; if the file is absent, the p-prefixed
        ' settings are left as they were.
        If My.Computer.FileSystem.FileExists(Path.Combine("..", "cf", "Config.14")) Then
            ReadTaxSetupFile(Path.Combine("..", "cf", "Config.14"))
        End If
        ' Painting of the combo stays suspended until the worker finishes; DoEvents lets the form
        ' draw first.
        WhichClientCMB.BeginUpdate()
        Application.DoEvents()
        BackgroundWorker2.RunWorkerAsync()
        LoadListView()
        edited = False
        saveNow = True
        ' Pending jobs are passed as "first column|second column" strings, for example "A|B".
        Dim jobList As New ArrayList
        For Each li As ListViewItem In JobsLVW.Items
            If li.SubItems(2).Text = "Pending" Then
                jobList.Add(li.SubItems(0).Text & "|" & li.SubItems(1).Text)
            End If
        Next
        ' If the worker is already busy, this list is dropped rather than queued.
        If Not Me.BackgroundWorker1.IsBusy Then
            Application.DoEvents()
            Me.BackgroundWorker1.RunWorkerAsync(jobList)
        End If


    End Sub

    ''' <summary>
    ''' The setup file is fixed-width with fields at character offsets. A file shorter than 4412
    ''' characters makes Substring throw. Its paths are written with "\" and take the system's
    ''' separator as they are read.
    ''' </summary>
    Public Sub ReadTaxSetupFile(taxsetupPath As String)
        Dim TaxSetupStr As StreamReader = Microsoft.VisualBasic.FileIO.FileSystem.OpenTextFileReader(taxsetupPath)
        Dim TaxSetup As String = TaxSetupStr.ReadToEnd()
        TaxSetupStr.Close()
        ' The first 256 characters hold the data path, padded with spaces that Trim removes.
        pdataPath = TaxSetup.Substring(0, 256).Trim().Replace("\"c, Path.DirectorySeparatorChar)
        If pdataPath.Contains("#") Then
            pdataPath = pdataPath.TrimEnd("\")
            pdataPath = pdataPath.TrimEnd("#")

        End If
        If pdataPath.StartsWith("\") Then
            pdataPath = System.IO.Path.GetPathRoot(exeDir).TrimEnd("\") & pdataPath

        End If


        ' A two-character drive such as "D:" becomes "D:\BELRITEC14\DBF\" on Windows.
        pdbfPath = (TaxSetup.Substring(4410, 2).Trim() & "\BELRITEC14\DBF\").Replace("\"c, Path.DirectorySeparatorChar)
        If pdbfPath.StartsWith("\") Then
            pdbfPath = System.IO.Path.GetPathRoot(exeDir).TrimEnd("\") & pdbfPath
        End If

        ' CBool parses the one character: "1" gives True and "0" gives False, while a blank or
        ' other text throws InvalidCastException.
        pIntOrExt = CBool(TaxSetup.Substring(3846, 1).Trim())
        pExtPath = TaxSetup.Substring(3847, 66).Trim().Replace("\"c, Path.DirectorySeparatorChar)
        If pExtPath.StartsWith("\") Then
            pExtPath = System.IO.Path.GetPathRoot(exeDir).TrimEnd("\") & pExtPath
        End If

        acctNum = TaxSetup.Substring(1226, 10).Trim()
        BBSPass = TaxSetup.Substring(4239, 15).Trim()
        Dim MySetting As New StringBuilder(512)

        ' The INI is read from extPath, while pExtPath serves as the default; the value is limited
        ' to the builder's 512-character capacity.
        GetPrivateProfileString("Belritec Document Manager", "Data Path", pExtPath, MySetting, MySetting.Capacity, Path.Combine(extPath, "DMSSetup.INI"))
        ' A blank setting falls back to pExtPath, so pExtDataPath is never left empty by this
        ' step.
        If MySetting.ToString.Trim = "" Then
            pExtDataPath = pExtPath
        Else
            pExtDataPath = MySetting.ToString.Trim.Replace("\"c, Path.DirectorySeparatorChar)
        End If
        If pExtDataPath.StartsWith("\") Then
            pExtDataPath = System.IO.Path.GetPathRoot(exeDir).TrimEnd("\") & pExtDataPath
        End If


    End Sub

    Private Sub VideoBTN_Click(sender As Object, e As EventArgs) Handles VideoBTN.Click
        ' Mono hands no address to a browser itself; on Linux the desktop's opener (xdg-open) does.
        If Path.DirectorySeparatorChar = "/"c Then
            Process.Start("xdg-open", "https://vimeo.com/87804983")
        Else
            Process.Start("https://vimeo.com/87804983")
        End If
    End Sub

    Private Sub OrgLiteRDO_CheckedChanged(sender As Object, e As EventArgs) Handles OrgLiteRDO.CheckedChanged
        ' The Lite option disables the populate and trades boxes; clearing it re-enables them.
        If OrgLiteRDO.Checked Then
            OrgRDO.Checked = False
            PopulateCHK.Enabled = False
            TradesCHK.Enabled = False
        Else
            PopulateCHK.Enabled = True
            TradesCHK.Enabled = True
        End If
    End Sub

    Private Sub OrgRDO_CheckedChanged(sender As Object, e As EventArgs) Handles OrgRDO.CheckedChanged
        ' Together with the Lite handler, this keeps at most one of the two options checked.
        If OrgRDO.Checked Then
            OrgLiteRDO.Checked = False
        End If
    End Sub
End Class
