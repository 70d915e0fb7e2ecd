Imports System.Text
Imports System.ComponentModel
Imports Microsoft.Win32

''' <summary>
''' Shows and saves the setup options: the data path, the scan interface and default scanner, three
''' account fields kept in a second INI file, and two word lists kept in text files beside the
''' executable. On load, GetSettings fills the controls from the INI files through the kernel32
''' profile functions, then starts a background worker whose completion handler fills the scanner
''' list. SaveBTN_Click calls SaveSettings, which checks the data path before writing anything.
''' OriginalDataPath and curUser, set while loading, decide whether the path is rewritten and which
''' registry key holds the default scanner.
''' </summary>
Public Class SetupOptions
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Declare Auto Function WritePrivateProfileString Lib "kernel32" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Private OriginalDataPath As String
    Private acctInfoChanged As Boolean
    Private curUser As Boolean
    ''' <summary>
    ''' Holds 0 until a save writes a data path that differs from the one loaded, then -1; callers
    ''' read it through dpcReturn once the form has closed.
    ''' </summary>
    Private dpchanged As Long
    Public ReadOnly Property dpcReturn() As Long
        Get
            Return dpchanged
        End Get
    End Property
    Private Sub CancelBTN_Click(sender As Object, e As System.EventArgs) Handles CancelBTN.Click
        Me.Close()
    End Sub

    Private Sub SetupOptions_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        GetSettings()

    End Sub
    Private Sub GetSettings()
        'This routine will update the setup screen with the current data path, UI status, and default passwords, if applicable.
        Dim returnedString As New StringBuilder(512)
        Dim returnString As New StringBuilder(33)
        Dim defaultvalue As String = ""
        Dim LineData As String


        'Get existing Data Path
        defaultvalue = "\BelritecDDM\"
        ' The one 512-character buffer is reused for every read below; each call overwrites it.
        ' When the key is missing, the API copies the default into it, so the blank branch runs
        ' only when the key is present but empty.
        GetPrivateProfileString("Belritec Document Manager", "Data Path", defaultvalue, returnedString, returnedString.Capacity, DDM.exeDir & "\DMSSetup.INI")
        If returnedString.ToString.Trim = "" Then
            DataPathTXT.Text = DDM.exeDir.TrimEnd("\") & "\"
            OriginalDataPath = DDM.exeDir.TrimEnd("\") & "\"
        Else
            DataPathTXT.Text = returnedString.ToString.Trim
            OriginalDataPath = returnedString.ToString.Trim
        End If

        'Get default scan interface
        defaultvalue = "0"
        ' The match is exact and untrimmed: only "1" or "True" sets curUser. Any other text,
        ' including " 1", leaves it False, and that choice later selects which registry key holds
        ' the default scanner.
        GetPrivateProfileString("Belritec Document Manager", "USECR", defaultvalue, returnedString, returnedString.Capacity, DDM.exeDir & "\DMSSetup.INI")
        If returnedString.ToString.Trim = "" Then
            curUser = False
        ElseIf returnedString.ToString = "1" Or returnedString.ToString = "True" Then
            curUser = True
        Else
            curUser = False
        End If

        defaultvalue = "1"
        ' A missing key yields the default "1", so the scanner interface box starts checked unless
        ' the file holds some other non-blank value.
        GetPrivateProfileString("Belritec Document Manager", "Scan Interface", defaultvalue, returnedString, returnedString.Capacity, DDM.exeDir & "\DMSSetup.INI")
        If returnedString.ToString.Trim = "" Then
            ScannerUICHK.Checked = True
        ElseIf returnedString.ToString = "1" Or returnedString.ToString = "True" Then
            ScannerUICHK.Checked = True
        Else
            ScannerUICHK.Checked = False
        End If

        defaultvalue = ""
        GetPrivateProfileString("PatchManager", "ACCT", defaultvalue, returnedString, returnedString.Capacity, DDM.exeDir & "\PtchMgr12.INI")
        If returnedString.ToString.Trim = "" Then
            AcctTXT.Text = ""
        Else
            AcctTXT.Text = returnedString.ToString.Trim()
        End If

        defaultvalue = ""
        GetPrivateProfileString("PatchManager", "EFIN", defaultvalue, returnedString, returnedString.Capacity, DDM.exeDir & "\PtchMgr12.INI")
        If returnedString.ToString.Trim = "" Then
            EFINTXT.Text = ""
        Else
            EFINTXT.Text = returnedString.ToString.Trim()
        End If
        defaultvalue = ""
        GetPrivateProfileString("PatchManager", "PWD", defaultvalue, returnedString, returnedString.Capacity, DDM.exeDir & "\PtchMgr12.INI")
        If returnedString.ToString.Trim = "" Then
            PasswordTXT.Text = ""
        Else
            ' The stored password passes through DorteMexBatch.Encode before it is shown.
            ' SaveSettings passes the box's text through the same call before writing it back.
            PasswordTXT.Text = DorteMexBatch.Encode(returnedString.ToString.Trim)
        End If

        ' The scanner list is filled in RunWorkerCompleted rather than here. Because the worker is
        ' started on the UI thread, that handler runs on the UI thread and may add items to
        ' ScannersCMB directly.
        BackgroundWorker1.RunWorkerAsync()

        If My.Computer.FileSystem.FileExists(IO.Path.Combine(Application.StartupPath, "common.txt")) = True Then
            Dim commoncontents As String = My.Computer.FileSystem.ReadAllText(IO.Path.Combine(Application.StartupPath, "common.txt"))
            Dim tempcommonlist() As String = Split(commoncontents, vbNewLine)
            ' The first line is the instruction header that SaveSettings writes, so it is blanked
            ' and the loop skips it. The remaining lines are joined into one box as "name; name; "
            ' for editing.
            tempcommonlist(0) = ""
            For Each LineData In tempcommonlist
                If LineData.Trim = "" Then
                Else
                    CommonTXT.AppendText(LineData.Trim & "; ")
                End If
            Next
        End If

        If My.Computer.FileSystem.FileExists(IO.Path.Combine(Application.StartupPath, "DocumentStatus.txt")) = True Then
            Dim statuscontents As String = My.Computer.FileSystem.ReadAllText(IO.Path.Combine(Application.StartupPath, "DocumentStatus.txt"))
            Dim tempstatuslist() As String = Split(statuscontents, vbNewLine)
            For Each LineData In tempstatuslist
                If LineData.Trim = "" Then
                Else
                    StatusTXT.AppendText(LineData.Trim & "; ")
                End If
            Next
        End If
        ' Filling the three account boxes above raises their TextChanged handlers, which set this
        ' flag. It is cleared last so that only edits made by the user count.
        acctInfoChanged = False
    End Sub
    Private Sub backgroundWorker1_RunWorkerCompleted(ByVal sender As Object, _
        ByVal e As RunWorkerCompletedEventArgs) _
        Handles BackgroundWorker1.RunWorkerCompleted
        Dim littext As New StringBuilder(33)
        Dim curDefaultScanner As String = ""
        Dim cuIndex As Long = -1

        Try
            If curUser Then
                ' Registry.GetValue returns Nothing when the key itself is missing and "" when
                ' only the value is missing; the IsNothing check below turns both into "".
                curDefaultScanner = Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\DDM\Scanners", "Default Scanner", "")
            Else
                curDefaultScanner = Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\Belritec DDM\Scanners", "Default Scanner", "")
            End If
            If IsNothing(curDefaultScanner) Then curDefaultScanner = ""
        Catch ex As Exception
            MsgBox("DefScanner: " & ex.Message)
        End Try

        Application.DoEvents()
        Try
            'get list of twain scanners
            EZTwain.GetSourceList()
            Dim scannerList As New List(Of String)
            While EZTwain.GetNextSourceName(littext)
                scannerList.Add(littext.ToString.Trim())
            End While

            For Each y As String In scannerList
                If y.Trim = curDefaultScanner.Trim Then
                    ' Items.Add returns the new item's index. If several sources match the saved
                    ' name, the last one is selected; if none match, nothing is selected and the
                    ' combo's text is empty.
                    cuIndex = ScannersCMB.Items.Add(y)
                Else
                    ScannersCMB.Items.Add(y)
                End If
            Next y
            If cuIndex <> -1 Then ScannersCMB.SelectedIndex = cuIndex

        Catch ex As Exception
            MsgBox("Adding: " & ex.Message)
        End Try
    End Sub

    Private Sub backgroundWorker1_DoWork(ByVal sender As Object, _
        ByVal e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' The worker does no real work and only returns True. Its purpose is to delay scanner
        ' enumeration until after the form has been shown.
        Application.DoEvents()
        Threading.Thread.Sleep(0)
        e.Result = True

    End Sub

    Private Sub SaveBTN_Click(sender As Object, e As System.EventArgs) Handles SaveBTN.Click
        ' The portal logout happens before SaveSettings runs, so it still happens if the path
        ' check then fails and the form stays open.
        If acctInfoChanged And DDM.PortalLoginStatusLBL.Text = "Logged In" Then
            MsgBox("Account information has changed.  You will have to re-login to the portal.", MsgBoxStyle.Information, "Logging out")
            DDM.LogOutPortal()
        End If
        If SaveSettings() = True Then
            Me.Close()
        End If
    End Sub
    Private Function SaveSettings() As Boolean
        Dim newpath As String
        Dim ScannerUI As Long
        Dim SFile As System.IO.StreamWriter
        ' A path with one leading backslash is resolved against the root of exeDir's drive for the
        ' existence check only; "\\" UNC paths are used as typed. The INI still receives the text
        ' as typed.
        If DataPathTXT.Text.StartsWith("\") And (Not DataPathTXT.Text.StartsWith("\\")) Then
            newpath = System.IO.Path.GetPathRoot(DDM.exeDir) & DataPathTXT.Text
        Else
            newpath = DataPathTXT.Text
        End If
        ' Every write is guarded by this check. An invalid path saves nothing, shows a message and
        ' returns False, which keeps the form open.
        If My.Computer.FileSystem.DirectoryExists(newpath) Then
            ' The comparison ignores case, so changing only the letter case of a path neither sets
            ' dpchanged nor rewrites the key. A saved path always ends with exactly one separator.
            If OriginalDataPath.ToUpper <> DataPathTXT.Text.ToUpper Then
                dpchanged = -1
                WritePrivateProfileString("Belritec Document Manager", "Data Path", DataPathTXT.Text.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar, DDM.exeDir & "\DMSSetup.INI")
            End If
            If ScannerUICHK.Checked = True Then ScannerUI = 1 Else ScannerUI = 0
            WritePrivateProfileString("Belritec Document Manager", "Scan Interface", ScannerUI.ToString(), DDM.exeDir & "\DMSSetup.INI")

            WritePrivateProfileString("PatchManager", "ACCT", AcctTXT.Text, DDM.exeDir & "\PtchMgr12.INI")
            WritePrivateProfileString("PatchManager", "EFIN", EFINTXT.Text, DDM.exeDir & "\PtchMgr12.INI")
            WritePrivateProfileString("PatchManager", "PWD", DorteMexBatch.Encode(PasswordTXT.Text), DDM.exeDir & "\PtchMgr12.INI")

            ' Registry errors are swallowed, so a failure to save the default scanner does not
            ' stop the list files from being written or the form from closing.
            Try
                If curUser Then
                    Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\DDM\Scanners", "Default Scanner", ScannersCMB.Text)
                Else
                    Try
                        Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\Belritec DDM\Scanners", "Default Scanner", ScannersCMB.Text)
                    Catch ex As Exception

                    End Try

                End If

            Catch ex As Exception
            End Try

            Dim CStatus() As String
            Dim SStatus() As String
            Dim LineData As String
            ' The boxes hold "a; b; " text. Splitting on ";" and trimming gives one entry per
            ' line, and the empty pieces are dropped. The header is written first because
            ' GetSettings discards the first line of common.txt.
            CStatus = Split(CommonTXT.Text, ";")
            SFile = My.Computer.FileSystem.OpenTextFileWriter(IO.Path.Combine(Application.StartupPath, "common.txt"), False)
            SFile.NewLine = vbCrLf ' the readers split on vbCrLf (vbNewLine); Mono's default is vbLf
            SFile.WriteLine("Add Common Document Names on separate lines then Save+Close this file.")
            For Each LineData In CStatus
                If LineData.Trim = "" Then
                Else
                    SFile.WriteLine(LineData.Trim)
                End If
            Next
            SFile.Close()
            SStatus = Split(StatusTXT.Text, ";")
            ' DocumentStatus.txt has no header, matching GetSettings, which keeps every non-blank
            ' line of it.
            SFile = My.Computer.FileSystem.OpenTextFileWriter(IO.Path.Combine(Application.StartupPath, "DocumentStatus.txt"), False)
            SFile.NewLine = vbCrLf
            For Each LineData In SStatus
                If LineData.Trim = "" Then
                Else
                    SFile.WriteLine(LineData.Trim)
                End If
            Next
            SFile.Close()
            Return True
        Else
            MsgBox("The data path you have entered is invalid or inaccessible.  Please enter a valid path.", MsgBoxStyle.Exclamation, "Error")
            DataPathTXT.Focus()
            Return False
        End If


    End Function
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        CommonTXT.Height = 0
        CommonTXT.TabStop = False
        StatusTXT.Height = 0
        StatusTXT.TabStop = False
        ResizeTXTboxes()
    End Sub

    Private Sub EditStatusBTN_Click(sender As Object, e As System.EventArgs) Handles EditStatusBTN.Click
        If StatusTXT.Height = 0 Then
            StatusTXT.Height = 50
            StatusTXT.TabStop = True
        Else
            StatusTXT.Height = 0
            StatusTXT.TabStop = False
        End If
        ResizeTXTboxes()
    End Sub

    Private Sub EditCommonBTN_Click(sender As Object, e As System.EventArgs) Handles EditCommonBTN.Click
        If CommonTXT.Height = 0 Then
            CommonTXT.Height = 50
            CommonTXT.TabStop = True
        Else
            CommonTXT.Height = 0
            CommonTXT.TabStop = False
        End If
        ResizeTXTboxes()
    End Sub
    Private Sub ResizeTXTboxes()
        Dim tempPoint As New Point
        tempPoint.X = Panel2.Location.X
        ' Each panel is placed 2 pixels below its list box, so showing a box pushes the panel down
        ' by 50. The form height adds Panel1.Bottom to Panel2's top, which treats Panel1 as
        ' positioned inside Panel2, and Panel2 grows with StatusTXT.
        tempPoint.Y = CommonTXT.Location.Y + CommonTXT.Height + 2

        Panel2.Location = tempPoint
        Panel2.Height = Panel1.Height + StatusTXT.Height + 10
        tempPoint.X = Panel1.Location.X
        tempPoint.Y = StatusTXT.Location.Y + StatusTXT.Height + 2
        Panel1.Location = tempPoint
        Me.Height = Panel2.Location.Y + Panel1.Bottom + 35
    End Sub

    Private Sub BrowseBTN_Click(sender As Object, e As System.EventArgs) Handles BrowseBTN.Click
        Dim userChoice As DialogResult

        userChoice = FolderBrowserDialog1.ShowDialog()
        ' Only Cancel is tested; any other result copies the chosen folder into the box.
        ' Validation is left to SaveSettings.
        If userChoice = Windows.Forms.DialogResult.Cancel Then
        Else
            DataPathTXT.Text = FolderBrowserDialog1.SelectedPath
        End If

    End Sub
    Private Function EncryptPW(ByVal password As String) As String
        Dim temppw As String
        Dim i As Long, plen As Long
        Dim pbytes(4) As Byte
        Dim encryptvalue(8) As Long

        ' The array from ConvertAll replaces the five-element pbytes, so it has one byte per
        ' character. Only the first five characters are shifted, by 10, 7, 20, 5 and 3; for "abc"
        ' that gives 97+10, 98+7, 99+20 = 107, 105, 119.
        pbytes = Array.ConvertAll(password.ToArray, AddressOf chartobyte)
        encryptvalue = {10, 7, 20, 5, 3, 8, 25, 9}

        plen = Len(password.Trim)
        If plen > 5 Then plen = 5
        For i = 1 To plen
            ' The sum is a Long that is narrowed back to Byte, so a character whose shifted code
            ' passes 255 raises an overflow exception rather than wrapping.
            pbytes(i - 1) = pbytes(i - 1) + encryptvalue(i - 1)
        Next
        temppw = New String(Array.ConvertAll(pbytes, AddressOf bytetochar))
        Return temppw
    End Function
    Public Function UnencryptPW(ByVal password As String) As String
        Dim temppw As String
        Dim i As Long, plen As Long
        Dim pbytes(4) As Byte
        Dim encryptvalue(8) As Long

        pbytes = Array.ConvertAll(password.ToArray, AddressOf chartobyte)
        encryptvalue = {10, 7, 20, 5, 3, 8, 25, 9}


        plen = Len(password.Trim)
        If plen > 5 Then plen = 5
        For i = 1 To plen
            ' This reverses EncryptPW by subtracting the same offsets. A result below 0 raises an
            ' overflow exception when narrowed back to Byte.
            pbytes(i - 1) = pbytes(i - 1) - encryptvalue(i - 1)
        Next
        temppw = New String(Array.ConvertAll(pbytes, AddressOf bytetochar))
        Return temppw
    End Function
    Private Function chartobyte(x As Char) As Byte
        ' Asc returns a code-page value, so a character outside the single-byte range makes CByte
        ' throw.
        Return CByte(Asc(x))
    End Function
    Private Function bytetochar(x As Byte) As Char
        Return CChar(Chr(x))
    End Function

    Private Sub SecureIDBtn_Click(sender As Object, e As System.EventArgs) Handles SecureIDBtn.Click

        ' The data path is passed on the command line as it stands. Process.Start returns without
        ' waiting for the program to finish.
        Process.Start(IO.Path.Combine(DDM.exeDir, "FLDRMGR.EXE"), "OBFUSCATESSN " & DDM.dataPath & " 1  1")

    End Sub

    Private Sub AcctTXT_TextChanged(sender As System.Object, e As System.EventArgs) Handles AcctTXT.TextChanged
        ' Any edit to AcctTXT, EFINTXT or PasswordTXT sets this flag, which SaveBTN_Click uses to
        ' log the portal out.
        acctInfoChanged = True
    End Sub


    Private Sub EFINTXT_TextChanged(sender As System.Object, e As System.EventArgs) Handles EFINTXT.TextChanged
        acctInfoChanged = True
    End Sub

    Private Sub PasswordTXT_TextChanged(sender As System.Object, e As System.EventArgs) Handles PasswordTXT.TextChanged
        acctInfoChanged = True
    End Sub
    ''' <summary>
    ''' Returns a bit mask of blank account keys: 4 for ACCT, 2 for EFIN and 1 for PWD. For example,
    ''' a blank EFIN alone gives 2, all three blank give 7, and 0 means all three are set.
    ''' </summary>
    Public Function isSetup() As Long
        Dim temp As Long
        Dim returnedString As New StringBuilder(512)
        Dim defaultvalue As String = ""

        temp = 0
        ' The default is empty, so a missing key and a key with a blank value both count as blank.
        GetPrivateProfileString("PatchManager", "ACCT", defaultvalue, returnedString, returnedString.Capacity, DDM.exeDir & "\PtchMgr12.INI")
        If returnedString.ToString.Trim = "" Then
            temp = temp + 4
        End If


        defaultvalue = ""
        GetPrivateProfileString("PatchManager", "EFIN", defaultvalue, returnedString, returnedString.Capacity, DDM.exeDir & "\PtchMgr12.INI")
        If returnedString.ToString.Trim = "" Then
            temp = temp + 2
        End If

        defaultvalue = ""
        GetPrivateProfileString("PatchManager", "PWD", defaultvalue, returnedString, returnedString.Capacity, DDM.exeDir & "\PtchMgr12.INI")
        If returnedString.ToString.Trim = "" Then
            temp = temp + 1
        End If

        Return temp
    End Function

End Class
