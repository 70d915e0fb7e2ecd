Option Explicit On
Imports System.Text
Imports System.IO
Imports System.Net

''' <summary>
''' The form reads its settings from PtchMgr12.INI, asks the update server which patch files are
''' needed, and downloads them into SERVPACK under the startup folder. It then applies them through
''' RTPatchApply32 and moves each patch that applies cleanly into SERVPACK\Archive, together with
''' its log. The files present in SERVPACK and Archive also tell the server what is already
''' installed.
''' </summary>
Public Class UnvPtchM
    ''' <summary>
    ''' Host program name from the INI. A " UPDATE" suffix is removed wherever the real file is
    ''' needed, and its presence also decides how the exit handler restarts the host.
    ''' </summary>
    Private hostEXEName As String
    ''' <summary>
    ''' Component prefixes from the comma-separated Components key, split without trimming. Each
    ''' prefix is matched against the first two characters of patch file names. PatchFiles appends
    ''' any prefix it finds on a downloaded patch that is not already listed.
    ''' </summary>
    Private comp As String()
    ''' <summary>
    ''' Filled by GetGlobals from the ServerApp, ServerDir, ServerLog, EFIN and PWD keys. It
    ''' supplies the server paths and the credentials used in every request.
    ''' </summary>
    Private connectInfo As connectionInfo
    ''' <summary>
    ''' Server reply split on commas. Each entry is "name size", split at its first space by
    ''' GetUpdates and GetFiles. A single empty element means no updates, and a single keyword
    ''' element reports a login or permission refusal.
    ''' </summary>
    Private filesToGet As String()
    ' The update server's site: the UpdateSite setting of the program's .config where it has one.
    Private ReadOnly defaultSite As String = If(System.Configuration.ConfigurationManager.AppSettings("UpdateSite"), "http://rtpatch.vendor.example")
    Private Const port As Long = 80
    Private Const Max_Buffer As Long = 4096
    ''' <summary>
    ''' Holds the server paths and credentials that GetGlobals reads, in the same order as the INI
    ''' keys.
    ''' </summary>
    Structure connectionInfo
        Public serverApp, serverDir, serverLog, efin, encPass As String

    End Structure
    Private reboot As Long
    ''' <summary>
    ''' Set by RTPCallBack to the name it reports under id 7, so a failure message can name the file
    ''' being patched when the error occurred.
    ''' </summary>
    Private fileUpdating As String = ""
    ''' <summary>
    ''' 0 means interactive, so problems are shown in message boxes. GetUpdateInfo sets it to 1 or 2
    ''' for callers from outside. GetGlobals then sets it to 999 instead of showing a box when
    ''' settings are missing.
    ''' </summary>
    Public calledExternal As Long = 0

    ''' <summary>
    ''' lstrlenA and lstrcpyA copy an ANSI C string from a native pointer into a .NET string that
    ''' has been pre-sized to that length. RtlMoveMemory copies raw bytes into an Integer passed by
    ''' reference.
    ''' </summary>
    Declare Function lstrcpy Lib "kernel32" Alias "lstrcpyA" (ByVal lpDest As String, ByVal lpSource As IntPtr) As Integer
    Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef pdst As Integer, ByVal pSrc As IntPtr, ByVal nBytes As Integer)
    Declare Function lstrlenByNum Lib "kernel32" Alias "lstrlenA" (ByVal lpString As IntPtr) As Integer
    Private Declare Function RTPatchApply32 Lib "patchw32.dll" Alias "RTPatchApply32@12" (ByVal cmdline As String, ByVal callback As callBackDelegate, ByVal WaitFlag As Integer) As Integer
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileString" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Reads every key from the [PatchManager] section and reuses one 255-character buffer, which
    ''' each call overwrites. Because every failed key overwrites message, only the last missing key
    ''' is reported. For example, if both HostEXEName and EFIN are absent, the text says "Missing
    ''' EFIN".
    ''' </summary>
    Private Sub GetGlobals()
        Dim ini12Path, defaultValue, tmpString As String
        Dim strReturn As New System.Text.StringBuilder(255)
        Dim message As String = ""
        ini12Path = Path.Combine(Application.StartupPath, "PtchMgr12.INI")

        ' Without the INI nothing can be configured. An interactive run shows a message, an
        ' external run is marked with 999, and both then go through the exit button.
        If My.Computer.FileSystem.FileExists(ini12Path) Then
            defaultValue = ""
            ' The empty default makes an absent key come back as an empty string, which is what
            ' the checks below test for.
            GetPrivateProfileString("PatchManager", "WindowTitle", defaultValue, strReturn, strReturn.Capacity, ini12Path)
            If strReturn.ToString <> "" Then
                tmpString = strReturn.ToString
                Me.Text = tmpString
                TitleLbl.Text = tmpString & " Updates"
            Else
                message = "Missing WindowTitle"
            End If

            GetPrivateProfileString("PatchManager", "HostEXEName", defaultValue, strReturn, strReturn.Capacity, ini12Path)
            If strReturn.ToString <> "" Then
                tmpString = strReturn.ToString
                hostEXEName = tmpString
            Else
                message = "Missing HostEXEName"

            End If
            GetPrivateProfileString("PatchManager", "Components", defaultValue, strReturn, strReturn.Capacity, ini12Path)
            If strReturn.ToString <> "" Then
                tmpString = strReturn.ToString
                ' For example, "AB,CD" becomes {"AB","CD"}. A value like "AB, CD" would keep the
                ' leading space in the second prefix.
                comp = tmpString.Split(","c)
            Else
                message = "Missing Components"
            End If
            GetPrivateProfileString("PatchManager", "ServerApp", defaultValue, strReturn, strReturn.Capacity, ini12Path)
            If strReturn.ToString <> "" Then
                tmpString = strReturn.ToString
                connectInfo.serverApp = tmpString
            Else
                message = "Missing ServerApp"
            End If
            GetPrivateProfileString("PatchManager", "ServerDir", defaultValue, strReturn, strReturn.Capacity, ini12Path)
            If strReturn.ToString <> "" Then
                tmpString = strReturn.ToString
                connectInfo.serverDir = tmpString
            Else
                message = "Missing ServerDir"
            End If
            GetPrivateProfileString("PatchManager", "ServerLog", defaultValue, strReturn, strReturn.Capacity, ini12Path)
            If strReturn.ToString <> "" Then
                tmpString = strReturn.ToString
                connectInfo.serverLog = tmpString
            Else
                message = "Missing ServerLog"
            End If
            GetPrivateProfileString("PatchManager", "EFIN", defaultValue, strReturn, strReturn.Capacity, ini12Path)
            If strReturn.ToString <> "" Then
                tmpString = strReturn.ToString
                connectInfo.efin = tmpString
            Else
                message = "Missing EFIN"
            End If
            GetPrivateProfileString("PatchManager", "PWD", defaultValue, strReturn, strReturn.Capacity, ini12Path)
            If strReturn.ToString <> "" Then
                tmpString = strReturn.ToString
                connectInfo.encPass = tmpString
            Else
                message = "Missing Password"
            End If

        Else ' no ini file found
            If calledExternal = 0 Then
                MsgBox("Missing " & ini12Path & ".  Patch Manager cannot continue.", MsgBoxStyle.Exclamation, "Missing INI File")
            Else
                calledExternal = 999
            End If


            ' PerformClick runs the exit handler synchronously, which may start the host and
            ' closes the form. Execution then continues here, but message is still empty in this
            ' branch, so no second box follows.
            ExitBtn.PerformClick()
        End If
        If message <> "" Then
            If calledExternal = 0 Then
                MsgBox("Invalid startup data.  " & message & ".  Patch manager cannot continue", MsgBoxStyle.Exclamation, "Missing INI Information")
            Else
                calledExternal = 999
            End If


            ExitBtn.PerformClick()
        End If
    End Sub
    ''' <summary>
    ''' Restarts the host only if its file, with " UPDATE" removed, exists in the startup folder.
    ''' For "PROG.EXE UPDATE" it starts StartupPath\PROG.EXE with the argument UPDATE. Otherwise it
    ''' starts hostEXEName exactly as configured, not combined with the startup path.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitBtn.Click

        If hostEXEName <> "" AndAlso My.Computer.FileSystem.FileExists(Path.Combine(Application.StartupPath, hostEXEName.Replace(" UPDATE", ""))) Then
            ' InStr returns a 1-based position, and any non-zero value is treated as True.
            If InStr(hostEXEName, "UPDATE") Then
                System.Diagnostics.Process.Start(Path.Combine(Application.StartupPath, hostEXEName.Replace(" UPDATE", "")), "UPDATE")
            Else
                System.Diagnostics.Process.Start(hostEXEName)
            End If
        End If

        Me.Close()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateBtn.Click

        ' Disabled first so a second click cannot start another download while this one runs.
        Me.UpdateBtn.Enabled = False

        ' 70 means the host executable could not be opened exclusively. Nothing was downloaded, so
        ' patching is skipped.
        If GetUpdates() = 70 Then
            Exit Sub
        End If

        PatchFiles()

    End Sub
    ''' <summary>
    ''' Works in three passes. It first lists patch names already in Archive. It then deletes
    ''' pending SERVPACK patches that are already archived, counts the rest, and adds their prefixes
    ''' to comp. Finally it applies each component's pending patches, archiving those that succeed.
    ''' After one patch of a component fails, the remaining patches of that component are skipped.
    ''' </summary>
    Private Sub PatchFiles()
        Dim patchDir As String = Path.Combine(Application.StartupPath, "SERVPACK")
        Dim archPatchDir As String = Path.Combine(patchDir, "Archive")
        Dim fname, cmdline As String
        Dim rtpErrorCode As Long
        Dim logFile, filesTotal, filesInstalled As Long
        Dim restartList As New System.Collections.Specialized.StringCollection()

        Dim restartComp, ErrorMsg As String
        ' HM172537 bail if there aer no updates for that component
        logFile = 1

        ' File number 1 is shared with RTPCallBack, which writes its log lines with PrintLine(1,
        ' ...), so the log must be opened under this number before each patch is applied.
        filesTotal = 0
        filesInstalled = 0
        rtpErrorCode = 0
        ErrorMsg = ""
        restartComp = ""
        UpdatesNeededLbl.Text = "Applying updates.  Please wait..."

        ' Only names are kept, because the test below compares file names across the two folders.
        For Each fname In My.Computer.FileSystem.GetFiles(archPatchDir, FileIO.SearchOption.SearchTopLevelOnly, "*.RTP")
            restartList.Add(Path.GetFileName(fname))
        Next

        For Each patchFile In My.Computer.FileSystem.GetFiles(patchDir, FileIO.SearchOption.SearchTopLevelOnly, "*.RTP")

            'We dont want deposit or update patches that may be in the serverpak folder
            'because the archive folder takes precedence

            If restartList.Contains(Path.GetFileName(patchFile)) Then   'Patch not needed as it already exists in the archive
                ' The archived copy means this patch was already applied, so the downloaded
                ' duplicate is deleted and not counted.
                Kill(patchFile)
            Else
                ' Counts only patches that will actually be attempted. This total is the
                ' denominator of the progress figures below.
                filesTotal = filesTotal + 1
                ' The first two characters of a patch name are its component prefix. A prefix
                ' already in comp needs no entry.
                If comp.Contains(Path.GetFileName(patchFile).Substring(0, 2)) Then
                    Continue For
                End If

                ' Growing comp here makes the third pass also install patches whose prefix is not
                ' listed in the INI.
                ReDim Preserve comp(UBound(comp) + 1)
                comp(UBound(comp)) = Path.GetFileName(patchFile).Substring(0, 2)


            End If


        Next

        For Each comptype In comp

            ' The wildcard selects this component's patches by prefix.
            For Each file In My.Computer.FileSystem.GetFiles(patchDir, FileIO.SearchOption.SearchTopLevelOnly, comptype & "*.RTP")

                fname = Path.GetFileName(file)
                ' restartComp holds the prefix of the last failed patch. Jumping to the label at
                ' the end of the outer loop body skips every later file of that component.
                If fname.Substring(0, 2) = restartComp Then
                    GoTo skiptocomponent
                End If

                ' A same-named file in Archive means this patch is already installed, so the
                ' pending copy is removed rather than applied.
                If My.Computer.FileSystem.FileExists(Path.Combine(archPatchDir, fname)) Then
                    Kill(file)
                Else

                    cmdline = "-u -nopdelaycopy " & Application.StartupPath & " " & file
                    logFile = 1

                    ' Output mode truncates the component's log for every patch. After success the
                    ' log is moved and renamed after the patch, so each archived log covers one
                    ' patch.
                    FileOpen(logFile, Path.Combine(patchDir, comptype & "patch.log"), OpenMode.Output)
                    filesInstalled = filesInstalled + 1
                    TopStatusLbl.Text = "Installing " & filesInstalled.ToString & " of " & filesTotal.ToString & " update(s)"
                    ' For example, installing the 2nd of 4 patches with Maximum 100 sets the value
                    ' to 50. RTPCallBack also writes to this bar while the patch runs.
                    ProgressBar1.Value = (filesInstalled / filesTotal) * ProgressBar1.Maximum


                    ' Up to three attempts, retrying only on error 38 after a one-second pause.
                    ' Any other result, success included, ends the loop at once.
                    For cnt As Integer = 1 To 3
                        ' The delegate made from AddressOf is handed to native code, which calls
                        ' RTPCallBack during the apply. A WaitFlag of -1 is passed unchanged.
                        rtpErrorCode = RTPatchApply32(cmdline, AddressOf RTPCallBack, -1)
                        If rtpErrorCode <> 38 Then
                            Exit For
                        Else
                            Threading.Thread.Sleep(1000)
                        End If
                    Next

                    ' The log must be closed before it can be moved into Archive on success.
                    FileClose(logFile)
                    ' 24 (already patched) counts as success, so the patch is archived like a
                    ' freshly applied one.
                    If rtpErrorCode <> 0 And rtpErrorCode <> 24 Then ' patch installation failed
                        Select Case rtpErrorCode
                            Case 4, 5 'cant find patch dir
                                ErrorMsg = "Directory does not exist"
                            Case 6 'couldn't find patch file
                                ErrorMsg = "Cannot locate patch file"
                            Case 7, 9 'patch file appears to be corrupt
                                ErrorMsg = "File may be corrupt"
                            Case 10 'could not create Backup dir
                                ErrorMsg = "Unable to create backup directory"
                            Case 11 'Couldn't make backup log file
                                ErrorMsg = "Unable to create Backup log file"
                            Case 12  'Couldn't Open backup source file
                                ErrorMsg = "Unable to open backup source file"
                            Case 13 ' Couldn't open backup dest file
                                ErrorMsg = "Unable to open destination backup file"
                            Case 14 'Coudn't write to backup dest file
                                ErrorMsg = "Unable to write to destination backup file"
                            Case 15 'source file does not exist
                                ErrorMsg = "The original file is missing"
                            Case 16 'Destination file already exists
                                ErrorMsg = "New file already exists"
                            Case 17, 18 'Couldn't open patch target
                                ErrorMsg = "Could not open file to be patched"
                            Case 19 'Couldn't write bytes to file
                                ErrorMsg = "Error writing bytes to new file"
                            Case 20 'couldnt read bytes from file
                                ErrorMsg = "Error reading bytes from new file"
                            Case 21 ' couldn't seek to positioin in file
                                ErrorMsg = "Unable to seek to position in file"
                            Case 22 ' Sharing violation, file in use
                                ErrorMsg = "File Locked - possibly in use"
                            Case 23 'file cannot be found in patch component
                                ErrorMsg = "Unable to locate patch information for file"
                            Case 24 'File already patched
                                ErrorMsg = "File already patched"
                            Case 25  'file failed verification
                                ErrorMsg = "New filed failed verification"
                            Case 29 ' Low disk space
                                ErrorMsg = "Insufficient disk space to apply patch"
                            Case 32 'couldnt set TimeDateStamp
                                ErrorMsg = "Failure setting Date/Time stamp"
                            Case 36 'wrong version error
                                ErrorMsg = "File found, but is not the expected version"
                            Case 38 'File in use - reqeust reboot
                                ErrorMsg = "File may be locked, in use, or there is a permissions issue. A reboot may be required."
                            Case Else
                                ErrorMsg = "General Failure. Contact Belritec Support"

                        End Select

                        ' Marks this component as failed so the loop skips its remaining patches.
                        restartComp = fname.Substring(0, 2)
                        ' fileUpdating was last set by the callback, so it names the target file
                        ' being patched when the error occurred.
                        MsgBox("File " & Application.StartupPath & "\" & fileUpdating & " cannot be updated." & vbCrLf & "Reason = " & rtpErrorCode.ToString & ": " & ErrorMsg & vbCrLf & vbCrLf & "Patch " & fname & " cannot be installed.  Update will contine to install other patches.", MsgBoxStyle.Exclamation, "Update Error!")

                        FileClose(logFile)

                    Else ' patch installation succeeded
                        ' Older archived copies of this patch and its log are deleted first
                        ' because MoveFile will not overwrite an existing file.
                        If My.Computer.FileSystem.FileExists(Path.Combine(archPatchDir, fname)) Then
                            Kill(Path.Combine(archPatchDir, fname))
                        End If
                        If My.Computer.FileSystem.FileExists(Path.Combine(archPatchDir, Path.GetFileNameWithoutExtension(fname) & ".log")) Then
                            Kill(Path.Combine(archPatchDir, Path.GetFileNameWithoutExtension(fname) & ".log"))
                        End If
                        ' Creates Archive if absent, which the moves below require.
                        My.Computer.FileSystem.CreateDirectory(archPatchDir)
                        Try
                            ' The log is renamed after the patch, so for example PATCH.RTP is
                            ' archived with PATCH.log.
                            My.Computer.FileSystem.MoveFile(Path.Combine(patchDir, fname), Path.Combine(archPatchDir, fname))
                            My.Computer.FileSystem.MoveFile(Path.Combine(patchDir, comptype & "patch.log"), Path.Combine(archPatchDir, Path.GetFileNameWithoutExtension(fname) & ".log"))
                            ' A non-zero count converts to True. The first RN*.TXT in the startup
                            ' folder is treated as this patch's notes and moved to SERVPACK\NOTES
                            ' under the patch's base name.
                            If My.Computer.FileSystem.GetFiles(Application.StartupPath, FileIO.SearchOption.SearchTopLevelOnly, "RN*.TXT").Count Then
                                'If move to archive the readme may be there too
                                If My.Computer.FileSystem.FileExists(Path.Combine(patchDir, "NOTES", Path.GetFileNameWithoutExtension(fname) & ".txt")) Then
                                    Kill(Path.Combine(patchDir, "NOTES", Path.GetFileNameWithoutExtension(fname) & ".txt"))
                                End If
                                My.Computer.FileSystem.MoveFile(My.Computer.FileSystem.GetFiles(Application.StartupPath, FileIO.SearchOption.SearchTopLevelOnly, "RN*.TXT")(0).ToString, Path.Combine(patchDir, "NOTES", Path.GetFileNameWithoutExtension(fname) & ".txt"))
                            End If

                        Catch ex As Exception
                            ' Move failures are only reported, and the loop goes on to the next
                            ' patch.
                            MsgBox(ex.Message)
                        End Try
                    End If

                End If

            Next
' The jump target for the whole component, reached after a failure.
skiptocomponent:
        Next

    End Sub
    ''' <summary>
    ''' Signature of the native progress callback: a message id and a pointer argument whose meaning
    ''' depends on the id.
    ''' </summary>
    Private Delegate Function callBackDelegate(ByVal id As Integer, ByVal lparam As IntPtr) As IntPtr

    ''' <summary>
    ''' Shared, so it reaches the form through the default instance My.Forms.UnvPtchM. The Static
    ''' values persist across calls and across patches. strr remembers the last file name reported,
    ''' and progressBarIndex counts the names seen since the last id 6.
    ''' </summary>
    Public Shared Function RTPCallBack(ByVal id As Integer, ByVal lparam As IntPtr) As IntPtr
        Dim logFile As Long = 1
        Static strr As String = ""
        Dim tack As String
        Static progressBarIndex As Long = 0
        Dim retlength, retcode, retvalue As Integer
        Dim ret As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi("")

        'Track which file is being patched
        If id = 7 Then
            ' lstrlenA gives the length of the native string, so the buffer below is pre-filled
            ' with exactly that many characters before lstrcpyA fills it.
            retlength = lstrlenByNum(lparam)
            tack = New String(Chr(0), retlength)
            ' A ByVal String in a Declare is passed as a writable ANSI buffer and copied back,
            ' which is how tack receives the text.
            retcode = lstrcpy(tack, lparam)
            My.Forms.UnvPtchM.fileUpdating = tack
            ' Repeated reports of the same name do not advance the bar. Each change of name adds
            ' one step.
            If tack <> strr Then
                progressBarIndex = progressBarIndex + 1
                My.Forms.UnvPtchM.ProgressBar1.Value = progressBarIndex
            End If
            strr = tack


        End If
        ' The text of these ids is written to the currently open file number 1 as "id = text".
        ' Because of this, the callback depends on PatchFiles having opened the log.
        Select Case id
            Case 2, 4, 7, 9, 12

                retlength = lstrlenByNum(lparam)
                tack = New String(Chr(0), retlength)
                retcode = lstrcpy(tack, lparam)
                PrintLine(logFile, id.ToString & " = " & tack)

            Case 6
                ' Copies the 4-byte integer at lparam. The value becomes the bar's Maximum, and
                ' the per-file count starts again from zero.
                CopyMemory(retvalue, lparam, 4)
                My.Forms.UnvPtchM.ProgressBar1.Maximum = retvalue
                progressBarIndex = 0

        End Select
        ' Every call returns a pointer to a newly allocated empty ANSI string.
        Return ret

    End Function
    ''' <summary>
    ''' Before downloading, opens the host executable with FileShare.None and closes it again. If
    ''' any other process holds it open, the open throws and the method returns 70. Otherwise it
    ''' totals the listed sizes, downloads the files through GetFiles, and returns 1.
    ''' </summary>
    Private Function GetUpdates() As Long
        Dim filecnt As Long = 0
        Dim fname As String
        fname = Path.Combine(Application.StartupPath, hostEXEName)
        fname = fname.Replace(" UPDATE", "")


        Try
            Using fs As New FileStream(fname, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            End Using

        Catch ex As Exception
            MsgBox(fname & " is open (Possible from another computer).  Please close this program on all machines before updating.", MsgBoxStyle.Exclamation, "Belritec Program Open!")
            Return 70
        End Try

        If filesToGet(0) <> "" Then
            StatusLbl.Text = "Getting Update Data..."
            ProgressBar1.Value = 1

            For Each item In filesToGet

                ' Mid is 1-based and IndexOf 0-based, so +2 starts just after the space. For
                ' "FILE.RTP 5120" the space is at index 8, Mid starts at position 10, and "5120"
                ' is added after conversion to Long.
                filecnt = filecnt + Mid(item, item.IndexOf(" ") + 2)
            Next
            StatusLbl.Text = "Downloading " & (UBound(filesToGet) + 1).ToString & " files (" & filecnt.ToString & " bytes)..."
            GetFiles(Application.StartupPath, filesToGet)
        End If

        Return 1

    End Function

    Private Sub DownloadProgressCallback(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)

        ' Scales the percentage to the bar's range. For example, 50% of a Maximum of 200 gives
        ' 100.
        ProgressBar1.Value = e.ProgressPercentage * ProgressBar1.Maximum / 100
        StatusLbl.Text = e.ProgressPercentage.ToString & " % Complete..."

    End Sub


    ''' <summary>
    ''' For each "name size" entry, downloads the named file from the server's directory into
    ''' SERVPACK. It then posts EFIN and FILENAME to the log page and reads the reply. The log post
    ''' is sent whether or not the download succeeded. Progress is traced to SERVPACK\getfiles.txt
    ''' through a listener added to the global Trace.Listeners.
    ''' </summary>
    Public Sub GetFiles(ByVal sPath As String, ByVal FilestoGet() As String)
        Dim fileSize As String
        Dim sStream, myRequestStream As Stream
        Dim sReader As StreamReader
        Dim postData As String
        Dim bytePostData() As Byte
        Dim sResponse As String
        Dim index As Long = 1
        Dim myWebResponse As HttpWebResponse
        Dim myHttpWebRequest1 As HttpWebRequest

        Dim myTextListener As New TextWriterTraceListener(Path.Combine(Application.StartupPath, "SERVPACK", "getfiles.txt"))
        'Adding the trace
        Trace.Listeners.Add(myTextListener)

        Trace.WriteLine("Filestoget = " & (UBound(FilestoGet) + 1).ToString)


        UpdatesNeededLbl.Text = "Retrieving updates.  Please wait..."


        index = 1
        For Each fname In FilestoGet
            TopStatusLbl.Text = "Retrieving file " & index.ToString & " of " & (UBound(FilestoGet) + 1).ToString & "..."
            index = index + 1
            ' Same split as in GetUpdates. "FILE.RTP 5120" gives fileSize "5120", and the next
            ' line keeps "FILE.RTP".
            fileSize = Mid(fname, fname.IndexOf(" ") + 2)
            fname = Mid(fname, 1, fname.IndexOf(" "))

            Trace.WriteLine("filename = " & fname & ".  fileSize = " & fileSize & ".")

            ' A new request is created for every file, because an HttpWebRequest can be sent only
            ' once.
            myHttpWebRequest1 = DirectCast(WebRequest.Create((defaultSite.Trim + "/" + connectInfo.serverLog)), HttpWebRequest)



            Try
                Dim myWebClient As New WebClient()

                Using myWebClient
                    ' Any directory part is dropped from the saved name. "dir/FILE.RTP" is saved
                    ' as FILE.RTP, and a name without "/" makes IndexOf return -1, so Mid starts
                    ' at 1 and keeps the whole name.
                    Trace.WriteLine("Opening WebClient")
                    ' Create a request specifying a remote resource location.
                    Dim myUri As New Uri((defaultSite.Trim + "/" + connectInfo.serverDir.Trim + "/" + fname.Trim))

                    AddHandler myWebClient.DownloadProgressChanged, AddressOf DownloadProgressCallback

                    ' Fetched whole before it returns: the patches are applied as soon as GetFiles returns.
                    myWebClient.DownloadFile(myUri, Path.Combine(Application.StartupPath, "SERVPACK", Mid(fname, fname.IndexOf("/") + 2).Trim))


                    Trace.WriteLine(Application.StartupPath & "\SERVPACK\" & Mid(fname, fname.IndexOf("/") + 2).Trim & " created.")


                End Using
            Catch
                MsgBox("And error occured during the download process.", MsgBoxStyle.Exclamation, "Download Error")
            End Try


            Trace.WriteLine("Creating log request")
            ' Sent after each file so the server can record which file this EFIN retrieved.
            postData = "EFIN=" & connectInfo.efin & "&FILENAME=" & fname


            myHttpWebRequest1.Method = "Post"
            myHttpWebRequest1.ProtocolVersion = HttpVersion.Version10
            myHttpWebRequest1.ContentType = "application/x-www-form-urlencoded"
            ' Characters equal bytes here because the body is ASCII encoded.
            myHttpWebRequest1.ContentLength = postData.Length
            bytePostData = Encoding.ASCII.GetBytes(postData)

            myRequestStream = myHttpWebRequest1.GetRequestStream()
            myRequestStream.Write(bytePostData, 0, postData.Length)
            myRequestStream.Close()
            Trace.WriteLine("Get Log Response")

            myWebResponse = CType(myHttpWebRequest1.GetResponse(), HttpWebResponse)


            sStream = myWebResponse.GetResponseStream()
            sReader = New StreamReader(sStream, True)
            sResponse = sReader.ReadToEnd()

            sStream.Close()
            sReader.Close()
            Trace.WriteLine("Close Connection sResponse = " & sResponse)

            TopStatusLbl.Text = ""


        Next
        myTextListener.Flush()
        myTextListener.Close()

    End Sub
    ''' <summary>
    ''' InitializeComponent must create the controls before Load runs GetGlobals, which writes to
    ''' them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' calledEx 0 is used from this form, after Load has already read the settings. 1 or 2 come
    ''' from outside, so the settings are read here with message boxes suppressed. The method
    ''' returns 0 when nothing can or need be downloaded and 1 when updates exist. With calledEx 2
    ''' and pending updates, it starts the update itself and returns the file count.
    ''' </summary>
    Public Function GetUpdateInfo(ByVal calledEx As Long) As Long

        If calledEx = 1 Or calledEx = 2 Then
            calledExternal = calledEx
            GetGlobals()
            ' GetGlobals sets 999 when the settings are missing, and the window is closed by then.
            If calledExternal = 999 Then Return 0
        End If

        Dim msg As String = ""
        Dim postData As String
        Dim GetUpdatesNeeded As Long

        ProgressBar1.Value = 1

        UpdatesNeededLbl.Text = "Contacting Belritec Server for available updates.  Please wait..."



        ' Example body: "Efin=E&PWD=P&", then XX entries from DetectGaps (each ending in "&"),
        ' then BuildPostData's "AB=12&CD=0". BuildPostData must come last because only it ends
        ' without a trailing "&".
        postData = "Efin=" & connectInfo.efin & "&PWD=" & connectInfo.encPass & "&"
        DetectGaps(comp, Application.StartupPath, postData)
        BuildPostData(comp, Application.StartupPath, postData)


        ' One empty element, so a failed request or a reply without "<" leaves the list reading as
        ' "no updates".
        ReDim filesToGet(0)
        GetAvailableUpdates(postData, filesToGet)

        ' A single element is either a keyword or exactly one file name.
        If UBound(filesToGet) = 0 Then
            Select Case filesToGet(0)
                Case "INVALID"
                    msg = "Invalid login to Belritec Server.  Check Efin and Password."
                    UpdateBtn.Enabled = False
                Case ""
                    msg = "No updates are needed at this time."
                    UpdateBtn.Enabled = False
                Case "NOXMITS"
                    msg = "Electronic Updates are not allowed.  Contact Belritec Support for more information."
                    UpdateBtn.Enabled = False

                Case Else
                    UpdateBtn.Enabled = True
                    UpdatesNeededLbl.Text = "1 update available.  Click Get Updates to update now."
                    GetUpdatesNeeded = 1
            End Select

            If msg <> "" Then
                UpdatesNeededLbl.Text = msg
                GetUpdatesNeeded = 0
            End If
        Else
            UpdateBtn.Enabled = True
            UpdatesNeededLbl.Text = (UBound(filesToGet) + 1).ToString & " update available.  Click Get Updates to update now."

            GetUpdatesNeeded = 1
        End If


        ' Both operands are Booleans, so And acts as a logical test here. The click runs download
        ' and patching before the count is returned.
        If calledEx = 2 And GetUpdatesNeeded = 1 Then 'Editing program requested no messages
            UpdateBtn.PerformClick()
            Return UBound(filesToGet) + 1
        End If
        Return GetUpdatesNeeded


    End Function
    ''' <summary>
    ''' POSTs the body to the ServerApp page and keeps the reply from just after its first "&lt;",
    ''' split on commas. If the request fails, sResponse stays empty, and the early exit leaves the
    ''' caller's one empty element in place. The Static counter only numbers calls in the getupd.txt
    ''' trace.
    ''' </summary>
    Private Sub GetAvailableUpdates(ByVal postData As String, ByRef filesToGet() As String)
        Static times As Long

        Using myTextListener As New TextWriterTraceListener(Path.Combine(Application.StartupPath, "SERVPACK", "getupd.txt"))
            Dim myHttpWebRequest As HttpWebRequest
            Dim myRequestStream, sStream As Stream
            Dim sReader As StreamReader
            Dim bytePostData() As Byte
            Dim sResponse As String
            Dim spotStart As Long
            sResponse = ""


            bytePostData = Encoding.ASCII.GetBytes(postData)
            Trace.Listeners.Add(myTextListener)
            times = times + 1
            Trace.WriteLine("times here = " & times.ToString)


            ' The URL is the configured site plus the ServerApp path, for example site/app.
            myHttpWebRequest = DirectCast(WebRequest.Create(defaultSite.Trim + "/" + connectInfo.serverApp.Trim), HttpWebRequest)
            Trace.WriteLine("Building request")
            myHttpWebRequest.Method = "POST"
            myHttpWebRequest.ProtocolVersion = HttpVersion.Version10

            myHttpWebRequest.ContentType = "application/x-www-form-urlencoded"
            myHttpWebRequest.ContentLength = postData.Length
            'open connection
            Try
                myRequestStream = myHttpWebRequest.GetRequestStream()
                myRequestStream.Write(bytePostData, 0, postData.Length)

                myRequestStream.Close()
                Trace.WriteLine("Get Response")

                Dim myWebResponse As HttpWebResponse = CType(myHttpWebRequest.GetResponse(), HttpWebResponse)
                sStream = myWebResponse.GetResponseStream()
                sReader = New StreamReader(sStream, True)
                sResponse = sReader.ReadToEnd()



                sStream.Close()
                sReader.Close()

                Trace.WriteLine("Close Connection")
            Catch
                MsgBox("An error occured trying to connect to the internet.", MsgBoxStyle.Critical, "Connection Error")

            End Try

            ' InStr is 1-based, so Substring(spotStart) starts just after the "<". An empty reply
            ' gives 0, which is not less than length 0, so the method exits. A "<" as the last
            ' character exits the same way.
            spotStart = InStr(sResponse, "<", CompareMethod.Binary)
            If spotStart >= sResponse.Length Then ' response came back with no updates
                Trace.WriteLine("Files To Get:0")
                Exit Sub
            End If


            sResponse = sResponse.Substring(spotStart)


            If sResponse.Substring(0, 7) = "INVALID" Or sResponse.Substring(0, 7) = "NOXMITS" Then
                If sResponse.Substring(0, 7) = "INVALID" Then
                    Trace.WriteLine("Invalid Login received")
                    Trace.WriteLine("stemp = " & sResponse)
                Else
                    Trace.WriteLine("Transmissions disallowed")
                End If

                ReDim filesToGet(1)
                filesToGet(1) = sResponse.Substring(0, 7)

            End If

            ' Split replaces the array on every path that reaches this line, so a reply of INVALID
            ' or NOXMITS becomes a single element that GetUpdateInfo matches.
            filesToGet = Split(sResponse, ",")

        End Using
        Trace.WriteLine("Exiting")
        Trace.Close()
    End Sub
    ''' <summary>
    ''' For each component, finds the highest sequence number among its patches and appends
    ''' "prefix=number", joined by "&amp;" with none after the last. Patches are read from SERVPACK,
    ''' or from Archive if SERVPACK holds none for that component. Once switched to Archive,
    ''' filePathTemp stays there for the remaining components.
    ''' </summary>
    Private Function BuildPostData(ByVal comp() As String, ByVal filePath As String, ByRef postData As String) As String
        Dim lastFile As Long
        Dim ret As String
        Dim index As Long
        Dim fname As String
        Dim filePathTemp As String = Path.Combine(Application.StartupPath, "SERVPACK")
        index = 0
        For i As Long = index To UBound(comp)
            lastFile = 0
            If My.Computer.FileSystem.GetFiles(filePathTemp, FileIO.SearchOption.SearchTopLevelOnly, comp(i) & "*.RTP").Count = 0 Then
                filePathTemp = Path.Combine(Application.StartupPath, "SERVPACK", "Archive")

            End If
            For Each fname In My.Computer.FileSystem.GetFiles(filePathTemp, FileIO.SearchOption.SearchTopLevelOnly, comp(i) & "*.RTP")
                ' The five characters starting at index 4 are compared and stored as numbers
                ' through VB's implicit conversion. For example, "00012" becomes 12. A component
                ' with no patches reports 0.
                If Path.GetFileName(fname).Substring(4, 5) > lastFile Then
                    lastFile = Path.GetFileName(fname).Substring(4, 5)
                End If
            Next


            If i = UBound(comp) Then
                ret = ""
            Else
                ret = "&"
            End If
            postData = postData & comp(i) & "=" & lastFile.ToString.Trim & ret
        Next
        Return postData

    End Function
    ''' <summary>
    ''' For each component, collects the sequence numbers of its patches in SERVPACK and Archive,
    ''' sorts them, and appends "XX=&lt;prefix&gt;9&lt;five digits&gt;.RTP&amp;" for every number
    ''' missing between 1 and the highest. It returns -1 if any gap was found and 0 on invalid
    ''' input.
    ''' </summary>
    Private Function DetectGaps(ByVal comp() As String, ByVal filePath As String, ByRef postData As String) As Long
        Dim intUpdate As Long
        Dim gapCount As Long
        Dim arrUpdate() As Long
        Dim intTemp As Long
        Dim tempStr As String
        Dim myTraceListener As New TextWriterTraceListener(Path.Combine(filePath, "SERVPACK", "detectgaps.txt"))
        Using (myTraceListener)

            Trace.Listeners.Add(myTraceListener)
            Trace.WriteLine("paramater testing")

            If comp.GetUpperBound(0) < 0 Then
                Trace.WriteLine("Invalid parameter 1 = " & comp.GetUpperBound(0).ToString)
                Return 0
            End If
            If filePath = "" Then
                Trace.WriteLine("Invalid parameter 2 = " & filePath)
                Return 0
            End If

            For x As Long = 0 To comp.GetUpperBound(0)
                Trace.WriteLine("X = " & x.ToString)
                ' ReDim(0) leaves one element holding 0. After sorting, this 0 is the base, so a
                ' gap starting at 1 is detected.
                ReDim arrUpdate(0) 'clear old data
                ' add update files to array
                Trace.WriteLine("add update files to array")
                ' ##Patch Files
                Trace.WriteLine("adding patch files to sequence array")
                For Each sFile In My.Computer.FileSystem.GetFiles(Path.Combine(filePath, "SERVPACK"), FileIO.SearchOption.SearchTopLevelOnly, comp(x) & "*.RTP")

                    ReDim Preserve arrUpdate(arrUpdate.GetUpperBound(0) + 1)
                    ' The text is converted to Long on assignment, so Array.Sort orders the values
                    ' numerically.
                    arrUpdate(arrUpdate.GetUpperBound(0)) = Path.GetFileName(sFile).Substring(4, 5)


                Next
                ' ##Archive Files
                Trace.WriteLine("checking archive")

                Trace.WriteLine("adding archive files to sequence array")
                For Each sFile In My.Computer.FileSystem.GetFiles(Path.Combine(filePath, "SERVPACK", "Archive"), FileIO.SearchOption.SearchTopLevelOnly, comp(x) & "*.RTP")

                    ReDim Preserve arrUpdate(arrUpdate.GetUpperBound(0) + 1)
                    arrUpdate(arrUpdate.GetUpperBound(0)) = Path.GetFileName(sFile).Substring(4, 5)


                Next

                If arrUpdate.GetUpperBound(0) >= 0 Then
                    Trace.WriteLine("sorting sequence array")
                    Array.Sort(arrUpdate)

                    Trace.WriteLine("perform gap test")
                    ' Only one element means no patches were found (just the 0 base), so nothing
                    ' is reported.
                    If arrUpdate.GetUpperBound(0) = 0 Then
                        If arrUpdate(0) > 1 Then
                            Trace.WriteLine("Gap found Ubound = 0")
                            intUpdate = -1
                            For k As Long = 1 To arrUpdate(0) - 1
                                tempStr = k.ToString.Trim.PadLeft(5, "0"c)
                                postData = postData & "XX=" & comp(x) & "9" & tempStr & ".RTP" & "&"

                            Next

                        End If
                    Else
                        intTemp = 0

                        ' Compares each pair of neighbours. For example, {0,2,5} reports 1 from
                        ' the pair 0 and 2, and 3 and 4 from the pair 2 and 5.
                        For i As Long = 0 To UBound(arrUpdate) - 1

                            If intTemp = 0 Then

                                If arrUpdate(0) > 1 Then
                                    gapCount = arrUpdate(0) - 1

                                Else
                                    gapCount = arrUpdate(intTemp + 1) - arrUpdate(intTemp) - 1
                                End If
                            Else
                                gapCount = arrUpdate(intTemp + 1) - arrUpdate(intTemp) - 1

                            End If

                            If gapCount > 0 Then
                                Trace.WriteLine("gap found")
                                intUpdate = -1
                                For j As Long = 1 To gapCount
                                    If intTemp = 0 And arrUpdate(0) > 1 Then
                                        tempStr = j.ToString.Trim.PadLeft(5, "0"c)

                                    Else
                                        ' Counts up from the lower neighbour. With 2 and 5, j = 1
                                        ' and 2 gives 00003 and 00004.
                                        tempStr = (arrUpdate(intTemp) + j).ToString.Trim.PadLeft(5, "0"c)
                                    End If
                                    postData = postData & "XX=" & comp(x) & "9" & tempStr & ".RTP" & "&"
                                Next

                            End If
                            intTemp += 1
                        Next

                    End If
                End If
            Next
            Trace.WriteLine("exit")
            Trace.WriteLine("")
            ' The listener is removed before disposal so later Trace output does not go to a
            ' closed writer.
            Trace.Listeners.Remove(myTraceListener)
            Trace.Close()
        End Using
        Return intUpdate
    End Function
    Private Sub UnvPtchM_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Settings must be loaded before Shown runs GetUpdateInfo(0), which relies on comp and
        ' connectInfo.
        GetGlobals()

    End Sub

    Private Sub UnvPtchM_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' Patches left in SERVPACK by an earlier run are offered for installation first. The
        ' server is queried only when none are pending.
        If My.Computer.FileSystem.GetFiles(Path.Combine(Application.StartupPath, "SERVPACK"), FileIO.SearchOption.SearchTopLevelOnly, "*.RTP").Count Then
            UpdatesNeededLbl.Text = "Unisntalled updates found.  Click Install below."
            InstallBtn.Visible = True
        Else
            GetUpdateInfo(0)
        End If

    End Sub

    Private Sub InstallBtn_Click(sender As Object, e As EventArgs) Handles InstallBtn.Click
        InstallBtn.Enabled = False


        ' Installs the leftovers, then asks the server again so the status reflects what is still
        ' missing.
        PatchFiles()
        InstallBtn.Visible = False

        GetUpdateInfo(0)

    End Sub
End Class
