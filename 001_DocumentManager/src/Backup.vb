' Backs up the document data folder, or one folder inside it, to a chosen location, and restores
' such backups. On load and whenever the location changes, the form reads the location from an INI
' file, shows the drive's free space, and lists each subfolder there that holds a BKUPINFO.BAK
' file as a restorable backup. Choosing full or selected backup names the backup and starts a
' thread that totals the source size, which Start then checks against free space. Start hands the
' copy to BackgroundWorker1 (backup) or BackgroundWorker2 (restore). Both walk the folder tree
' breadth-first into an array, report progress with 999 and 998 as phase codes, and copy files
' folder by folder. BKUPINFO.BAK is written last by a backup and carries the relative node path
' that a restore uses to find its target under DDM.dataPath.
Imports System.IO
Imports System.text

Public Class Backup

    ''' <summary>
    ''' Summary handed from a worker to its RunWorkerCompleted handler. For a backup, basePath is
    ''' the source data folder and backupPath the new backup folder. For a restore, basePath is the
    ''' backup folder and backupPath the target under DDM.dataPath. NumberOfFolders is kept as text
    ''' so it can be joined straight into the status message.
    ''' </summary>
    Private Structure ResultStruct
        Dim NumberOfFolders As String
        Dim backupPath As String
        Dim basePath As String
    End Structure

    ''' <summary>
    ''' Windows INI-file reader. It fills lpReturnedString with the value of lpKeyName, or with
    ''' lpDefault when the key is absent, truncated to nSize characters.
    ''' </summary>
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileString" (ByVal lpAppName As String, _
    ByVal lpKeyName As String, _
    ByVal lpDefault As String, _
    ByVal lpReturnedString As System.Text.StringBuilder, _
    ByVal nSize As Integer, _
    ByVal lpFileName As String) As Integer

    Private Declare Auto Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileString" (ByVal lpAppName As String, _
    ByVal lpKeyName As String, _
    ByVal lpString As String, _
    ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Shared across instances: set to True in Backup_Shown and back to False in Backup_FormClosed,
    ''' so other code can tell whether a Backup form is on screen.
    ''' </summary>
    Public Shared isOpen As Boolean
    ''' <summary>
    ''' Folder the most recent size calculation should measure. It is written on the UI thread
    ''' before a calcSize thread starts, and re-read by that thread at the end to tell whether its
    ''' result is still wanted.
    ''' </summary>
    Private curSizepath As String = ""
    ''' <summary>
    ''' Folder being backed up, relative to DDM.dataPath, or empty for a full backup. BackupProcess
    ''' reads it and writes it as the first line of BKUPINFO.BAK.
    ''' </summary>
    Private nodepath As String


    ''' <summary>
    ''' Picks a new backup location, then refreshes both the free-space figure and the restore list
    ''' for that location.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim returnval As DialogResult
        returnval = FolderBrowserDialog1.ShowDialog
        If returnval = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        Else
            LocationLBL.Text = FolderBrowserDialog1.SelectedPath
            SetFreeSpace()
            GetRestoreItems()
        End If

    End Sub

    Private Sub Backup_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        isOpen = False

    End Sub

    ''' <summary>
    ''' Loads the saved location first, because SetFreeSpace and GetRestoreItems both read
    ''' LocationLBL.
    ''' </summary>
    Private Sub Backup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        getsettings()

    End Sub

    ''' <summary>
    ''' Reads BackupLocation from the "Belritec Document Manager" section of DMSSetup.INI in
    ''' DDM.exeDir, using a 512-character buffer. The default is the root of the drive the program
    ''' runs from plus DDMBackup; for example, a start-up path of C:\Apps\DM gives C:\DDMBackup\. A
    ''' blank stored value also falls back to the default.
    ''' </summary>
    Private Sub getsettings()

        Dim siniSB As New StringBuilder(512)
        Dim defaultData As String

        defaultData = Path.GetPathRoot(Application.StartupPath) + "DDMBackup" + Path.DirectorySeparatorChar
        GetPrivateProfileString("Belritec Document Manager", "BackupLocation", defaultData, siniSB, siniSB.Capacity, Path.Combine(DDM.exeDir, "DMSSetup.INI"))

        If siniSB.ToString.Trim = "" Then
            LocationLBL.Text = defaultData
        Else
            LocationLBL.Text = siniSB.ToString.Trim
        End If
        SetFreeSpace()
        GetRestoreItems()

    End Sub

    Private Sub CloseBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBTN.Click
        ' While a job runs this button reads "&Cancel". The backup and the restore worker both
        ' receive the cancel request.
        If CloseBTN.Text = "&Cancel" Then
            BackgroundWorker1.CancelAsync()
            BackgroundWorker2.CancelAsync()
        Else
            ' Saves the location only when the form is closed through this button, so the next
            ' getsettings call starts from it.
            WritePrivateProfileString("Belritec Document Manager", "BackupLocation", LocationLBL.Text, Path.Combine(DDM.exeDir, "DMSSetup.INI"))
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Shows the free space of the drive holding LocationLBL. If the drive lookup throws (for
    ''' example, a path with no root or a drive that is not ready), the label keeps whatever it
    ''' showed before.
    ''' </summary>
    Private Sub SetFreeSpace()

        Try
            Dim drives = My.Computer.FileSystem.GetDriveInfo(IO.Path.GetPathRoot(LocationLBL.Text))

            FreeSpaceLBL.Text = FormatSpace(drives.AvailableFreeSpace)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Turns a byte count into MB text, switching to GB above 1024 MB, with one decimal place. For
    ''' example, 524,288,000 bytes gives 500.0 MB, and 3,221,225,472 bytes gives 3072 MB, which
    ''' becomes 3.0 GB. StartBTN_Click parses this exact format back, so the two must stay in step.
    ''' </summary>
    Private Function FormatSpace(ByVal space As Double) As String

        Dim ending As String
        space = space / 1024
        space = space / 1024
        ending = " MB"
        If space > 1024 Then
            space = space / 1024
            ending = " GB"
        End If
        Return FormatNumber(space, 1, TriState.True, TriState.UseDefault, TriState.UseDefault) & ending

    End Function

    Private Sub HelpBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpBTN.Click

        ' Opens the help file from the program folder at the "Backup" keyword.
        Help.ShowHelp(Me, DDM.exeDir.TrimEnd("\") + "\DMS.CHM", HelpNavigator.KeywordIndex, "Backup")

    End Sub

    ''' <summary>
    ''' Rebuilds the restore list from the immediate subfolders of the backup location that contain
    ''' BKUPINFO.BAK. Each entry is the folder name, then 100 spaces, then "|" and the size from
    ''' line three of the info file. The spaces push the size out of view in the box, while the "|"
    ''' lets RestoreCMB_SelectedIndexChanged and StartBTN_Click split the two parts apart again.
    ''' </summary>
    Private Sub GetRestoreItems()

        Dim fileContents As String
        Dim backupNumber As String, backupSize As String, backupdate As String
        Dim currentPath As String

        RestoreCMB.Items.Clear()
        Dim restorePath As String = LocationLBL.Text
        If My.Computer.FileSystem.DirectoryExists(restorePath) Then
            For Each currentPath In My.Computer.FileSystem.GetDirectories(restorePath)
                If My.Computer.FileSystem.FileExists(Path.Combine(currentPath, "BKUPINFO.BAK")) Then
                    fileContents = My.Computer.FileSystem.ReadAllText(Path.Combine(currentPath, "BKUPINFO.BAK"))
                    backupNumber = Split(fileContents, vbNewLine)(0)
                    backupdate = Split(fileContents, vbNewLine)(1)
                    ' A backup written without a known size still has this third element: its two
                    ' WriteLine calls end in vbNewLine, so the split yields an empty third string.
                    backupSize = Split(fileContents, vbNewLine)(2)
                    ' The entry is labelled with the folder name, because StartBTN_Click combines
                    ' that name with the location to find the backup.
                    backupNumber = IO.Path.GetFileName(currentPath)

                    RestoreCMB.Items.Add(backupNumber + Space(100) + "|" + backupSize)

                End If
            Next
        End If

        ' With nothing found, a placeholder entry keeps the box non-empty. If Start is pressed on
        ' it, the folder it names holds no BKUPINFO.BAK, so the restore stops with the "No backup
        ' information found" message.
        If RestoreCMB.Items.Count = 0 Then
            RestoreCMB.Items.Add("No Backups were found at " + restorePath + Space(100) + "|" + "  ")
            ' Setting SelectedIndex raises SelectedIndexChanged, which fills RestoreSizeLBL from
            ' the text after "|". Here that text is then cleared on the next line.
            RestoreCMB.SelectedIndex = 0
            RestoreSizeLBL.Text = ""
        Else
            RestoreCMB.SelectedIndex = 0
        End If


    End Sub

    ''' <summary>
    ''' Shows the size part of the selected entry. Every entry built by GetRestoreItems contains
    ''' "|", so index 1 exists.
    ''' </summary>
    Private Sub RestoreCMB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreCMB.SelectedIndexChanged

        Dim item As String
        item = RestoreCMB.GetItemText(RestoreCMB.SelectedItem)
        RestoreSizeLBL.Text = Split(item, "|")(1)

    End Sub

    ''' <summary>
    ''' Names a selected-folder backup after the last path segment plus today's date. For example,
    ''' Clients\Acme gives Acme- followed by the date. A backslash only at position 0 is not
    ''' stripped.
    ''' </summary>
    Private Sub SelectedRDO_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectedRDO.CheckedChanged

        If SelectedRDO.Checked = True Then
            Dim node As String = FolderNameLBL.Text
            If node.LastIndexOf("\") > 0 Then
                node = node.Substring(node.LastIndexOf("\") + 1)
            End If
            BackupNameTXT.Text = node + "-" + Date.Today.ToString("MMddyyyy")
            Dim t As New Threading.Thread(AddressOf calcSize)
            EstimatedSizeLBL.Text = "Calculating..."
            ' curSizepath is set before the thread starts, so the new thread measures this folder.
            ' Any older calcSize thread still running will see the change and drop its result.
            curSizepath = Path.Combine(DDM.dataPath, FolderNameLBL.Text.Replace("\"c, Path.DirectorySeparatorChar))
            t.Start()
        End If
    End Sub

    Private Sub EntireRDO_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EntireRDO.CheckedChanged
        If EntireRDO.Checked = True Then
            BackupNameTXT.Text = "FULL-" + Date.Today.ToString("MMddyyyy")

            Dim t As New Threading.Thread(AddressOf calcSize)
            EstimatedSizeLBL.Text = "Calculating..."
            ' A full backup measures the whole data folder.
            curSizepath = DDM.dataPath.TrimEnd("\")
            t.Start()
        End If
    End Sub

    ''' <summary>
    ''' Runs on its own thread. It sums the length of every file under the folder captured at its
    ''' start, including subfolders.
    ''' </summary>
    Private Sub calcSize()

        Dim totalSize As Double = 0
        Dim curFolder As String = curSizepath
        Dim fileNames As IEnumerator(Of String)
        Dim fileInfo As System.IO.FileInfo
        Dim currentFile As String

        Try
            fileNames = My.Computer.FileSystem.GetFiles(curFolder, FileIO.SearchOption.SearchAllSubDirectories, "*.*").GetEnumerator
            While fileNames.MoveNext
                currentFile = fileNames.Current
                fileInfo = New IO.FileInfo(currentFile)
                totalSize = totalSize + fileInfo.Length
            End While
        Catch ex As Exception
            ' A folder that is gone or can't be read leaves the label at "Calculating...", so
            ' Start asks before going on.
            Return
        Finally
            If Not fileNames Is Nothing Then fileNames.Dispose()
        End Try

        ' Publishes the total only if no newer calculation has replaced curSizepath in the
        ' meantime. Otherwise a slow, stale thread could overwrite a newer estimate.
        If curFolder = curSizepath Then
            updateEstimate(FormatSpace(totalSize))
        End If
    End Sub

    Public Delegate Sub SetEstimateCallback(ByVal [text] As String)
    ''' <summary>
    ''' Called from the calcSize thread. Invoke re-enters this method on the form's UI thread, where
    ''' the label can be set.
    ''' </summary>
    Private Sub updateEstimate(ByVal size As String)

        If EstimatedSizeLBL.InvokeRequired Then
            Dim d As New SetEstimateCallback(AddressOf updateEstimate)
            Me.Invoke(d, New Object() {size})
        Else
            EstimatedSizeLBL.Text = size
        End If

    End Sub

    ''' <summary>
    ''' Starts whichever job the selected tab calls for. Each job disables Start and turns Close
    ''' into Cancel until its RunWorkerCompleted handler undoes both.
    ''' </summary>
    Private Sub StartBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartBTN.Click

        Dim basepath As String
        Dim restoreItem As String
        Dim estimatedRequirement As Long, remainingSpace As Long

        If TabControl1.SelectedTab.Equals(BackupTAB) Then
            'Determine space needed for backup

            If EstimatedSizeLBL.Text = "Calculating..." Then
                If MsgBox("The size of the backup has not yet been determined.  The backup may not be able to finish.  Are you sure you want to continue?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Backup Size Is Not Known") = MsgBoxResult.No Then
                    Exit Sub
                End If
            Else
                ' Both labels are converted back to MB before comparing. For example, "2.5 GB"
                ' becomes 2560. The number before the unit is read as FormatSpace wrote it, with its
                ' thousands separators ("1,234.5 GB").
                If EstimatedSizeLBL.Text.Trim.EndsWith("GB") Then
                    estimatedRequirement = CDbl(EstimatedSizeLBL.Text.Trim.Split(" "c)(0)) * 1024
                Else
                    estimatedRequirement = CDbl(EstimatedSizeLBL.Text.Trim.Split(" "c)(0))
                End If
                If FreeSpaceLBL.Text.Trim.EndsWith("GB") Then
                    remainingSpace = CDbl(FreeSpaceLBL.Text.Trim.Split(" "c)(0)) * 1024
                Else
                    remainingSpace = CDbl(FreeSpaceLBL.Text.Trim.Split(" "c)(0))
                End If
                ' For example, an estimate of 2.5 GB (2560 MB) against 1.9 GB free (about 1945 MB)
                ' stops the backup here.
                If estimatedRequirement > remainingSpace Then
                    MsgBox("There is not enough free space in the backup location.  Please select a different location.", MsgBoxStyle.Critical, "Not Enough Free Space")
                    Exit Sub
                End If
            End If

            If My.Computer.FileSystem.DirectoryExists(LocationLBL.Text.TrimEnd("\")) = False Then
                Try
                    MkDir(LocationLBL.Text.TrimEnd("\"))
                Catch ex As Exception
                    MsgBox("An error occured while trying to create " + LocationLBL.Text.TrimEnd("\") + ".  " + ex.Message + "  Backup Failed.", MsgBoxStyle.Critical, "Backup Failed")
                    Exit Sub
                End Try

            End If

            ' Finds a folder name not yet used at the location. If NAME and NAME-01 both exist,
            ' NAME-02 is chosen. The text box is updated because BackupProcess reads the name from
            ' it.
            Dim backupname As String = BackupNameTXT.Text
            Dim extendnum As Long = 0
            Do While My.Computer.FileSystem.DirectoryExists(Path.Combine(LocationLBL.Text, backupname))
                extendnum = extendnum + 1
                backupname = BackupNameTXT.Text + "-" + extendnum.ToString("00")
            Loop
            BackupNameTXT.Text = backupname


            If My.Computer.FileSystem.DirectoryExists(Path.Combine(LocationLBL.Text, BackupNameTXT.Text)) = False Then
                Try
                    MkDir(Path.Combine(LocationLBL.Text, BackupNameTXT.Text))
                Catch ex As Exception
                    MsgBox("An error occured while trying to create " + Path.Combine(LocationLBL.Text, BackupNameTXT.Text) + ".  " + ex.Message + ".  Backup Failed.", MsgBoxStyle.Critical, "Backup Failed")
                    Exit Sub
                End Try
            End If

            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 100
            ProgressBar1.Value = 0
            CloseBTN.Text = "&Cancel"
            StartBTN.Enabled = False
            ' nodepath must be set before the worker starts, because BackupProcess builds its
            ' source path from it.
            If EntireRDO.Checked Then
                nodepath = ""
            Else
                nodepath = FolderNameLBL.Text
            End If
            BackgroundWorker1.RunWorkerAsync(EntireRDO.Checked)

        Else
            If RestoreCMB.GetItemText(RestoreCMB.SelectedItem) = "" Then
                MsgBox("Nothing selected to restore", MsgBoxStyle.Critical, "Restore Error")
                Exit Sub
            End If
            basepath = LocationLBL.Text
            ' Takes the folder name before "|". Trim removes the 100 padding spaces.
            restoreItem = Split(RestoreCMB.GetItemText(RestoreCMB.SelectedItem), "|")(0).Trim
            basepath = Path.Combine(basepath, restoreItem)
            If My.Computer.FileSystem.FileExists(Path.Combine(basepath, "BKUPINFO.BAK")) Then
                Dim bkinfo As String
                Dim nodepath As String

                bkinfo = My.Computer.FileSystem.ReadAllText(Path.Combine(basepath, "BKUPINFO.BAK"), Encoding.ASCII)
                ' Only the first line, the relative node path saved by the backup, is needed. This
                ' local variable hides the field of the same name.
                nodepath = Split(bkinfo, vbNewLine)(0)
                If nodepath.StartsWith(Chr(239)) Then
                    nodepath = nodepath.Replace(Chr(239) + Chr(187) + Chr(191), "")
                End If
                CloseBTN.Text = "&Cancel"
                StartBTN.Enabled = False
                ' The restore worker gets both values in one string, "nodepath|folder", and
                ' RestoreProcess splits them back apart.
                BackgroundWorker2.RunWorkerAsync(nodepath + "|" + restoreItem)
            Else
                MsgBox("No backup information found to restore.", MsgBoxStyle.Critical, "Restore Error")
            End If


        End If

    End Sub

    ''' <summary>
    ''' 999 and 998 are phase codes that change the status text, not percentages. Other values above
    ''' 100 are clamped, because the bar's Maximum is 100.
    ''' </summary>
    Private Sub backgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged

        Select Case e.ProgressPercentage
            Case 999
                ProgressLBL.Text = "Creating Directory Structure..."
            Case 998
                ProgressLBL.Text = "Copying Files..."
            Case Is > 100
                ProgressBar1.Value = 100
            Case Else
                ProgressBar1.Value = e.ProgressPercentage

        End Select
    End Sub

    Private Sub backgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        If e.Cancelled = True Then
            ' A cancelled worker's Result cannot be read (it throws).
            ProgressLBL.Text = "Backup Canceled."
        ElseIf Not (e.Error Is Nothing) Then
            ProgressLBL.Text = "Error: " + e.Error.Message
        Else
            ' Result is typed Object, so its fields are reached through late binding on the
            ' ResultStruct set in BackupProcess.
            ProgressLBL.Text = "Backup Complete.  " + e.Result.numberofFolders + " folders copied from: " + e.Result.basePath + " to " + e.Result.backupPath
        End If
        ' The bar is filled and the controls reset whatever the outcome, so the form is ready for
        ' another job.
        ProgressBar1.Value = ProgressBar1.Maximum
        StartBTN.Enabled = True
        CloseBTN.Text = "&Close"
        Me.WindowState = FormWindowState.Normal

    End Sub

    ''' <summary>
    ''' Runs on the worker thread in two passes. The first pass is a breadth-first walk that lists
    ''' every folder under the source and creates its copy under the backup folder. The second pass
    ''' copies each listed folder's files. srcFolders is the queue: destFolders is the next slot to
    ''' read, and numberofFolders is the last slot filled. The walk ends when the read slot is still
    ''' empty.
    ''' </summary>
    Private Sub BackupProcess(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        Dim sourcePath As String, originalSource As String, destPath As String
        Dim currentPath As String, currentFolder As String, currentFile As String
        Dim srcFolders(1000) As String, numberofFolders As Long, destFolders As Long, copiedFiles As Long, maxCount As Long
        Dim currentFolderCount As Long, estimatedsize As String
        Dim bkinfoFile As IO.StreamWriter
        Dim result As ResultStruct

        destFolders = 0
        numberofFolders = 0
        copiedFiles = 0

        sourcePath = DDM.dataPath
        ' nodepath is empty for a full backup, leaving sourcePath at DDM.dataPath.
        sourcePath = Path.Combine(sourcePath, nodepath.Replace("\"c, Path.DirectorySeparatorChar))
        sourcePath = sourcePath.TrimEnd("\"c, Path.DirectorySeparatorChar)

        originalSource = sourcePath
        estimatedsize = EstimatedSizeLBL.Text
        destPath = Path.Combine(LocationLBL.Text, BackupNameTXT.Text)
        srcFolders(numberofFolders) = sourcePath
        BackgroundWorker1.ReportProgress(999)

        result.basePath = sourcePath
        result.backupPath = destPath

        While Len(srcFolders(destFolders)) <> 0
            If BackgroundWorker1.CancellationPending = True Then
                result.NumberOfFolders = (numberofFolders).ToString
                e.Result = result
                e.Cancel = True
                Exit Sub
            End If
            If My.Computer.FileSystem.DirectoryExists(srcFolders(destFolders)) Then
                copiedFiles += 1
                currentPath = srcFolders(destFolders)
                ' The root source folder maps to the backup folder itself, which StartBTN_Click
                ' already created.
                If Not currentPath = originalSource Then
                    ' The source prefix gives way to the backup's; the names keep their case (a
                    ' case-sensitive file system would otherwise restore them as other folders).
                    currentPath = destPath + currentPath.Substring(originalSource.Length)
                    ' For example, with source D:\Data\Clients, the folder D:\Data\Clients\A\B is
                    ' created as the backup folder plus \A\B.
                    MkDir(currentPath)
                End If
            End If
            For Each currentFolder In My.Computer.FileSystem.GetDirectories(srcFolders(destFolders), FileIO.SearchOption.SearchTopLevelOnly, "*")
                If BackgroundWorker1.CancellationPending = True Then
                    result.NumberOfFolders = (numberofFolders).ToString
                    e.Result = result
                    e.Cancel = True
                    Exit Sub
                End If

                ' Folders named exactly SERVPACK are not queued, so neither they nor anything
                ' below them is backed up.
                If Path.GetFileName(currentFolder) = "SERVPACK" Then
                    Continue For
                End If
                numberofFolders += 1
                ' Grows the queue by 1000 slots before it fills. The unused slots stay Nothing,
                ' which is what ends the While loop.
                If numberofFolders = UBound(srcFolders) Then
                    ReDim Preserve srcFolders(numberofFolders + 1000)
                End If
                srcFolders(numberofFolders) = currentFolder
            Next

            ' maxCount is the number of top-level folders. Progress is reported every 10 folders,
            ' but only once the walk has gone past that first level.
            If destFolders = 0 Then
                maxCount = numberofFolders
            End If
            destFolders += 1
            If destFolders Mod 10 = 0 And destFolders > maxCount Then
                BackgroundWorker1.ReportProgress(100 * (destFolders / numberofFolders))
            End If
        End While
        BackgroundWorker1.ReportProgress(0)
        BackgroundWorker1.ReportProgress(998)
        ' Trims the array to the folders actually visited, so the copy pass meets no empty slots.
        ReDim Preserve srcFolders(destFolders - 1)

        currentFolderCount = 0
        For Each currentFolder In srcFolders
            ' Files lying directly in DDM.dataPath are skipped. This matters only for a full
            ' backup, where the source root is that folder.
            If currentFolder.ToUpper.TrimEnd("\"c, Path.DirectorySeparatorChar) = DDM.dataPath.ToUpper.TrimEnd("\"c, Path.DirectorySeparatorChar) Then
                Continue For
            End If
            If BackgroundWorker1.CancellationPending = True Then
                result.NumberOfFolders = (numberofFolders).ToString
                e.Result = result
                e.Cancel = True
                Exit Sub
            End If

            If currentFolderCount Mod 10 = 0 Then
                BackgroundWorker1.ReportProgress(100 * (currentFolderCount / srcFolders.Length))
            End If
            currentFolderCount += 1

            For Each currentFile In FileIO.FileSystem.GetFiles(currentFolder)
                ' Each file goes to the same relative place under the backup folder that the first
                ' pass created.
                My.Computer.FileSystem.CopyFile(currentFile, destPath + currentFile.Substring(originalSource.Length))
            Next

        Next

        ' The info file is written only after every file is copied. A cancelled or failed backup
        ' therefore has none, and GetRestoreItems will not list it.
        bkinfoFile = FileIO.FileSystem.OpenTextFileWriter(Path.Combine(destPath, "BKUPINFO.BAK"), False, Encoding.ASCII)
        bkinfoFile.NewLine = vbNewLine ' the readers split on vbNewLine; Mono's WriteLine ends a line with LF alone
        ' The three lines are the node path (empty for a full backup), the time of the backup, and
        ' the size estimate when one was known.
        bkinfoFile.WriteLine(nodepath)
        bkinfoFile.WriteLine(Date.Now.ToString("MM-dd-yyy-hh:mm:ss"))
        If EstimatedSizeLBL.Text <> "Calculating..." Then
            bkinfoFile.WriteLine(EstimatedSizeLBL.Text)
        End If
        bkinfoFile.Close()

        result.NumberOfFolders = (numberofFolders).ToString
        e.Result = result

    End Sub

    ''' <summary>
    ''' The restore logic is kept in RestoreProcess, which receives the DoWork arguments for the
    ''' argument string and for setting Result and Cancel.
    ''' </summary>
    Private Sub backgroundworker2_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork

        RestoreProcess(e)

    End Sub

    ''' <summary>
    ''' Same codes as the backup's progress handler: 999 and 998 change the phase text, and values
    ''' over 100 are clamped.
    ''' </summary>
    Private Sub backgroundworker2_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker2.ProgressChanged

        Select Case e.ProgressPercentage
            Case 999
                ProgressLBL.Text = "Creating Directory Structure..."
            Case 998
                ProgressLBL.Text = "Copying Files..."
            Case Is > 100
                ProgressBar1.Value = 100
            Case Else
                ProgressBar1.Value = e.ProgressPercentage
        End Select


    End Sub

    Private Sub backgroundworker2_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted

        If e.Cancelled = True Then
            ' A cancelled worker's Result cannot be read (it throws).
            ProgressLBL.Text = "Restore Canceled."
        ElseIf Not (e.Error Is Nothing) Then
            ProgressLBL.Text = "Error: " + e.Error.Message
        Else
            ProgressLBL.Text = "Restore Complete.  " + e.Result.numberofFolders + " folders copied from: " + e.Result.basePath + " to " + e.Result.backupPath
        End If
        ProgressBar1.Value = ProgressBar1.Maximum
        StartBTN.Enabled = True
        CloseBTN.Text = "&Close"
        Me.WindowState = FormWindowState.Normal

    End Sub

    ''' <summary>
    ''' Copies a backup folder back under DDM.dataPath using the same two passes as BackupProcess.
    ''' Here numberofFolders is the queue's read index and srcCount its last filled slot. Existing
    ''' files are overwritten only as the BackupOverwrite dialog allows.
    ''' </summary>
    Private Sub RestoreProcess(ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim sourcePath As String
        Dim destPath As String
        Dim overwriteResult As Long
        Dim bkUpOverwrite As BackupOverwrite

        Dim destCount As Long, srcCount As Long, destSource As String, destFolders As Long, currentFolder As String
        Dim srcFolders(1000) As String, numberofFolders As Long

        Dim threshold As Long, result As ResultStruct
        result = New ResultStruct
        numberofFolders = 0
        srcCount = 0
        destSource = ""
        destFolders = 0
        currentFolder = ""
        threshold = 0

        ' basePath is the backup folder being read, and backupPath is the node path that the
        ' restore writes to.
        result.basePath = Path.Combine(LocationLBL.Text, Split(e.Argument, "|")(1).Trim)
        result.backupPath = Split(e.Argument, "|")(0).Trim.TrimEnd("\")
        BackgroundWorker2.ReportProgress(999)

        ' When the node path is not found as given, it is built segment by segment under
        ' DDM.dataPath. For example, Clients\Acme creates dataPath\Clients and then
        ' dataPath\Clients\Acme where they are missing. An empty node path yields DDM.dataPath
        ' itself.
        If Not My.Computer.FileSystem.DirectoryExists(result.backupPath) Then
            Dim pathCheck As String
            pathCheck = DDM.dataPath
            For Each nextpath In Split(result.backupPath, "\")
                pathCheck = Path.Combine(pathCheck, nextpath)
                If Not My.Computer.FileSystem.DirectoryExists(pathCheck) Then
                    MkDir(pathCheck)
                End If
            Next
        End If

        result.backupPath = Path.Combine(DDM.dataPath, result.backupPath.Replace("\"c, Path.DirectorySeparatorChar)).TrimEnd(Path.DirectorySeparatorChar)

        srcFolders(numberofFolders) = result.basePath

        While Len(srcFolders(numberofFolders)) <> 0
            If BackgroundWorker2.CancellationPending = 1 Then
                e.Result = result
                e.Cancel = True
                Exit Sub
            End If

            If My.Computer.FileSystem.DirectoryExists(srcFolders(numberofFolders)) Then
                destSource = srcFolders(numberofFolders)
                ' Folders are mapped by replacing the backup-folder prefix with the target. The
                ' root maps to the target itself, which already exists.
                If Not My.Computer.FileSystem.DirectoryExists(result.backupPath + destSource.Substring(result.basePath.Length)) Then
                    destFolders += 1
                    MkDir(result.backupPath + destSource.Substring(result.basePath.Length))
                End If
            End If
            For Each currentFolder In My.Computer.FileSystem.GetDirectories(srcFolders(numberofFolders), FileIO.SearchOption.SearchTopLevelOnly, "*")
                If BackgroundWorker2.CancellationPending = True Then
                    e.Result = result
                    e.Cancel = True
                    Exit Sub
                End If

                srcCount += 1
                If srcCount = UBound(srcFolders) Then
                    ReDim Preserve srcFolders(srcCount + 1000)
                End If
                srcFolders(srcCount) = currentFolder
            Next

            ' threshold plays the same role as maxCount in BackupProcess: no progress is reported
            ' until the walk passes the first level.
            If numberofFolders = 0 Then
                threshold = srcCount
            End If

            numberofFolders += 1
            If numberofFolders Mod 10 = 0 And numberofFolders > threshold Then
                BackgroundWorker2.ReportProgress(100 * (numberofFolders / srcCount))
            End If
        End While
        BackgroundWorker2.ReportProgress(0)
        BackgroundWorker2.ReportProgress(998)
        ReDim Preserve srcFolders(numberofFolders - 1)

        destCount = 0
        For Each currentFolder In srcFolders
            If BackgroundWorker2.CancellationPending = True Then
                e.Result = result
                e.Cancel = True
                Exit Sub
            End If

            If destCount Mod 10 = 0 Then
                BackgroundWorker2.ReportProgress(100 * (destCount / srcFolders.Length))

            End If
            destCount += 1

            For Each sourcePath In FileIO.FileSystem.GetFiles(currentFolder)
                ' The target path swaps the backup folder's text for the data target. BKUPINFO.BAK
                ' in the backup root is copied along with everything else.
                destPath = sourcePath.Replace(result.basePath, result.backupPath)

                Try
                    If My.Computer.FileSystem.FileExists(destPath) Then
                        ' overwriteResult starts at 0, meaning ask for each existing file.
                        ' YesToAll makes it 1, and later clashes overwrite without asking. NoToAll
                        ' makes it -1, and later clashes are skipped. A single Yes or No leaves it
                        ' at 0.
                        If overwriteResult = 0 Then
                            bkUpOverwrite = New BackupOverwrite(destPath)
                            bkUpOverwrite.ShowDialog()
                            Select Case bkUpOverwrite.result
                                Case BackupOverwrite.OverwriteResult.YesToAll
                                    overwriteResult = 1
                                Case BackupOverwrite.OverwriteResult.NoToAll
                                    overwriteResult = -1
                            End Select
                            If bkUpOverwrite.result = BackupOverwrite.OverwriteResult.No Or bkUpOverwrite.result = BackupOverwrite.OverwriteResult.NoToAll Then
                                Continue For
                            End If
                        ElseIf overwriteResult = -1 Then
                            Continue For
                        End If
                    End If
                    ' The final True lets the copy replace a file the user agreed to overwrite.
                    My.Computer.FileSystem.CopyFile(sourcePath, destPath, True)

                Catch ex As Exception
                    ' A cancellation ends the restore. Any other per-file error ends it too, and
                    ' RunWorkerCompleted shows it.
                    If ex.GetType.Equals(New OperationCanceledException().GetType) Then
                        e.Result = result
                        e.Cancel = True
                        Exit Sub
                    End If
                    Throw
                End Try
            Next
        Next
        ' Remove BKUP file
        If My.Computer.FileSystem.FileExists(Path.Combine(result.backupPath, "BKUPINFO.BAK")) Then
            ' The info file was copied into the target root in the copy pass. Deleting it keeps
            ' the data folder free of backup bookkeeping.
            Try
                Kill(Path.Combine(result.backupPath, "BKUPINFO.BAK"))
            Catch ex1 As Exception
                ' ignore error on kill
            End Try
        End If

        ' Reports the number of subfolders found under the backup folder, not counting the backup
        ' folder itself.
        result.NumberOfFolders = (srcCount).ToString
        e.Result = result

    End Sub

    ''' <summary>
    ''' nPath is the folder the caller wants backed up, relative to DDM.dataPath. Checking
    ''' SelectedRDO here fires its handler, which names the backup and starts the first size
    ''' calculation.
    ''' </summary>
    Sub New(ByVal nPath As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FolderNameLBL.Text = nPath
        SelectedRDO.Checked = True

    End Sub

    ''' <summary>
    ''' Paired with Backup_FormClosed: isOpen is True from the time the form is first shown until it
    ''' closes.
    ''' </summary>
    Private Sub Backup_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        isOpen = True
    End Sub
End Class
