' Shows a scan dialog that collects a document name, output format and duplex/add-name options,
' then runs a TWAIN scan through EZTwain into a file. The constructor fills the name list from
' common.txt beside the executable and restores both check boxes from an INI file, with per-user
' registry values taking precedence. The OK handler writes those settings back to both places, may
' add the name to common.txt, and calls StartScan. The type value kept in scanFrom steers
' StartScan: values above 1 append to an existing file, 1 and 3 scan from the feeder as a
' multipage file, and other values acquire to a single file. StartScan returns 0 on success or
' when scanner selection is cancelled, which closes the form, and -1 otherwise, which leaves the
' form open.
Imports Microsoft.Win32
Imports System.IO
Imports System.Text

Public Class Scan

#Region "Import"

    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" ( _
        ByVal lpAppName As String, _
        ByVal lpKeyName As String, _
        ByVal lpDefault As String, _
        ByVal lpReturnedString As System.Text.StringBuilder, _
        ByVal nSize As Integer, _
        ByVal lpFileName As String) As Integer

    Private Declare Auto Function WritePrivateProfileString Lib "kernel32" ( _
        ByVal lpAppName As String, _
        ByVal lpKeyName As String, _
        ByVal lpString As String, _
        ByVal lpFileName As String) As Integer

#End Region

    ''' <summary>
    ''' Folder the scan is saved into. For types 2 and 3 it is cut down to the directory of the
    ''' passed path.
    ''' </summary>
    Private docPath As String
    ''' <summary>
    ''' Scan mode from the constructor, passed unchanged to StartScan.
    ''' </summary>
    Private scanFrom As Long

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal type As Long, ByVal passedDocPath As String)

        Dim commonStr As String

        Dim adName As String
        Dim dupText As String
        Dim reply As StringBuilder = New StringBuilder(512)

        InitializeComponent()

        If My.Computer.FileSystem.FileExists(Path.Combine(Application.StartupPath, "common.txt")) = True Then
            commonStr = My.Computer.FileSystem.ReadAllText(Path.Combine(Application.StartupPath, "common.txt"))
            Dim myA() As String = commonStr.Split({vbCrLf, vbLf}, StringSplitOptions.None)
            myA(0) = ""
            Dim newArray(myA.GetUpperBound(0) - 1) As String
            Array.Copy(myA, 1, newArray, 0, myA.Length - 1)
            FileNameCombo.Items.AddRange(newArray)
        End If

        GetPrivateProfileString("Belritec Document Manager", _
                                         "Duplex", _
                                         "0", _
                                         reply, _
                                         reply.Capacity, _
                                         DortemexStatus.exeDir & Path.DirectorySeparatorChar & "DMSSetup.INI")

        ' Registry.GetValue returns the INI reply when the value is missing, and Nothing when the
        ' key itself is missing, so the registry overrides the INI only where it has a value.
        dupText = Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\Belritec DDM\Scanners", "Duplex", reply.ToString())

        If IsNothing(dupText) Then
            CheckBox1.Checked = 0
        Else
            If dupText.Trim <> "0" Then
                CheckBox1.Checked = 1
            Else
                CheckBox1.Checked = 0
            End If
        End If

        GetPrivateProfileString("Belritec Document Manager", _
                                         "AddName", _
                                         "1", _
                                         reply, _
                                         reply.Capacity, _
                                         DortemexStatus.exeDir & Path.DirectorySeparatorChar & "DMSSetup.INI")

        adName = Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\Belritec DDM\Scanners", "AddName", reply.ToString())

        ' Unlike Duplex, a missing registry key leaves AddName checked.
        If IsNothing(adName) Then
            AddNameCHK.Checked = 1
        Else
            If adName.Trim <> "0" Then
                AddNameCHK.Checked = 1
            Else
                AddNameCHK.Checked = 0
            End If
        End If

        docPath = passedDocPath
        scanFrom = type

        ' For types 2 and 3 the passed path names an existing file. Its name fills the combo,
        ' which is locked so the scan goes back to that same file.
        If scanFrom = 2 Or scanFrom = 3 Then
            FileNameCombo.Text = Path.GetFileNameWithoutExtension(passedDocPath)
            docPath = Path.GetDirectoryName(passedDocPath)
            FileNameCombo.Enabled = False
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBTN.Click

        Dim duplexFlag As String
        Dim fileName As String
        Dim fileExt As String = ""
        Dim addNameFlag As String
        Dim commonStr As String
        Dim writeCommon As StreamWriter
        Dim scanResult As Long
        Dim errReply As Exception
        Dim i As Boolean = True

        If AddNameCHK.Checked Then
            addNameFlag = "1"
        Else
            addNameFlag = "0"
        End If

        If CheckBox1.Checked Then
            duplexFlag = "1"
        Else
            duplexFlag = "0"
        End If

        ' i is True, so the first checked radio button supplies the extension. If none is checked,
        ' fileExt stays "" and no extension is added.
        If i = RadioButton1.Checked Then
            fileExt = RadioButton1.Text
        ElseIf i = RadioButton2.Checked Then
            fileExt = RadioButton2.Text
        ElseIf i = RadioButton3.Checked Then
            fileExt = RadioButton3.Text
        ElseIf i = RadioButton4.Checked Then
            fileExt = RadioButton4.Text
        ElseIf i = RadioButton5.Checked Then
            fileExt = RadioButton5.Text
        ElseIf i = RadioButton6.Checked Then
            fileExt = RadioButton6.Text
        End If

        If FileNameCombo.Text <> "" Then
            ' For example, a docPath of C:\docs, the text Invoice and a radio text of .PDF give
            ' C:\docs\Invoice.pdf.
            fileName = Path.Combine(docPath, FileNameCombo.Text & fileExt.ToLower)

            If AddNameCHK.Checked Then
                If My.Computer.FileSystem.FileExists(Path.Combine(Application.StartupPath, "common.txt")) = True Then
                    commonStr = My.Computer.FileSystem.ReadAllText(Path.Combine(Application.StartupPath, "common.txt"))
                    Dim myA() As String = commonStr.Split({vbCrLf, vbLf}, StringSplitOptions.None)
                    ' Exact whole-line match. A new name is appended only when common.txt already
                    ' exists and AddName is checked.
                    If Not myA.Contains(FileNameCombo.Text) Then
                        writeCommon = My.Computer.FileSystem.OpenTextFileWriter(Path.Combine(Application.StartupPath, "common.txt"), True)
                        writeCommon.WriteLine(FileNameCombo.Text)
                        writeCommon.Close()
                    End If
                End If
            End If

            ' Registry write failures are ignored, and the INI is still written below.
            Try
                Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\Belritec DDM\Scanners", "Duplex", duplexFlag)
                Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\Belritec DDM\Scanners", "AddName", addNameFlag)
            Catch errReply
            End Try

            If Not duplexFlag = 0 Then
                duplexFlag = 1
            End If

            If Not addNameFlag = 0 Then
                addNameFlag = 1
            End If

            WritePrivateProfileString("Belritec Document Manager", "Duplex", duplexFlag, DortemexStatus.exeDir & Path.DirectorySeparatorChar & "DMSSetup.INI")
            WritePrivateProfileString("Belritec Document Manager", "AddName", addNameFlag, DortemexStatus.exeDir & Path.DirectorySeparatorChar & "DMSSetup.INI")

            ' duplexFlag is converted from "0" or "1" to a Long. Only a result of 0 closes the
            ' form, so a failed scan keeps the user's entries.
            scanResult = StartScan(scanFrom, fileName, duplexFlag)

            If scanResult = 0 Then
                Me.Close()
            Else
                Exit Sub
            End If
        Else
            MsgBox("Please enter a valid document name.", MsgBoxStyle.Critical, "DDM Scan Error")
            Exit Sub
        End If

    End Sub

    Public Function StartScan(ByVal lFrom As Long, ByVal docName As String, ByVal duplex As Long) As Long

        Dim scanVer As Long
        Dim reply As StringBuilder = New StringBuilder(512)
        Dim hideUI As Long
        Dim defaultScanner As String = ""
        Dim keyY As RegistryKey = Nothing
        Dim errReply As Exception

        ' A zero result means no TWAIN support, and the scan stops with -1.
        scanVer = EZTwain.IsAvailable

        If scanVer = False Then
            MsgBox("A compatible scan source cannot be found.", MsgBoxStyle.Critical, "DDM TWAIN Unavailable")
            Return -1
        End If

        EZTwain.SetLogFolder(DortemexStatus.dataPath & Chr(0))

        ' Only modes 0 and 1 refuse an existing file, because modes 2 and 3 append to it.
        If My.Computer.FileSystem.FileExists(docName) = True And lFrom < 2 Then
            MsgBox("A file by that name already exists.", MsgBoxStyle.Critical, "DDM Scan Error")
            Return -1
        End If

        Try
            ' No trailing "\": Mono keeps such a key apart, and would never see the picker's choice.
            keyY = Registry.CurrentUser.OpenSubKey("SOFTWARE\Belritec Software\Belritec DDM\Scanners", False)

            ' If the key or value is missing, the exception is swallowed and defaultScanner stays
            ' "", so the default source is opened.
            defaultScanner = keyY.GetValue("Default Scanner").ToString()

            If IsNothing(defaultScanner) Then
                defaultScanner = ""
            End If
        Catch errReply
        Finally
            If keyY IsNot Nothing Then keyY.Close()
        End Try

        GetPrivateProfileString("Belritec Document Manager", _
                                         "Scan Interface", _
                                         "1", _
                                         reply, _
                                         reply.Capacity, _
                                         DortemexStatus.exeDir & Path.DirectorySeparatorChar & "DMSSetup.INI")

        ' An empty value, "1" or "True" hides the scanner UI. Any other value shows it.
        If reply.ToString().Trim() = "" Then
            hideUI = -1
        Else
            If reply.ToString() = "1" Or reply.ToString() = "True" Then
                hideUI = -1
            Else
                hideUI = False
            End If
        End If

        EZTwain.LogFile(1)
        EZTwain.SetHideUI(hideUI)

        If defaultScanner = "" Then
            scanVer = -1 And EZTwain.OpenDefaultSource()
        Else
            scanVer = -1 And EZTwain.OpenSource(defaultScanner)
        End If

        ' Each failed open shows the picker again until a source opens. Cancelling returns 0,
        ' which the caller treats like success and closes the form.
        While scanVer = 0
            Dim selectScan As New SelectScanner
            selectScan.ShowDialog()
            If selectScan.DialogResult = DialogResult.Cancel Then
                selectScan.Dispose()
                Return 0
            End If
            scanVer = -1 And EZTwain.OpenSource(selectScan.scannerName)
            selectScan.Dispose()
        End While

        If scanVer <> 0 Then

            ' Modes 2 and 3 add pages to the existing file instead of replacing it.
            If lFrom > 1 Then
                EZTwain.SetFileAppendFlag(-1)
            Else
                EZTwain.SetFileAppendFlag(0)
            End If

            EZTwain.EnableDuplex(duplex)

            ' Modes 1 and 3 scan from the feeder, first asking for confirmation when no feeder is
            ' found or it reports no paper.
            If lFrom = 1 Or lFrom = 3 Then
                ' Comparison binds tighter than And, so this is true exactly when HasFeeder
                ' returns 0.
                If -1 And EZTwain.HasFeeder() = 0 Then
                    scanVer = MsgBox("A document feeder could not be detected.  Are you sure you wish to continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "DDM Feeder not detected")
                    ' 7 is the No answer of the Yes/No box, which aborts the scan.
                    If scanVer = 7 Then
                        Return -1
                    End If
                ElseIf -1 And EZTwain.IsFeederLoaded() = 0 Then
                    scanVer = MsgBox("The document feeder is reporting there is no paper loaded into the feeder.  Are you sure you wish to continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "DDM Feeder not loaded")
                    If scanVer = 7 Then
                        Return -1
                    End If
                End If

                ' Each setter's return value is overwritten, so only the acquire result below is
                ' kept in scanVer.
                scanVer = -1 And EZTwain.SetUnits(0)
                scanVer = -1 And EZTwain.SetResolutionInt(300)
                scanVer = -1 And EZTwain.SetPixelType(0)
                scanVer = -1 And EZTwain.SelectFeeder(-1)
                scanVer = -1 And EZTwain.SetXferCount(-1)
                scanVer = -1 And EZTwain.SetAutoScan(-1)

                scanVer = EZTwain.AcquireMultipageFile(Me.Handle, docName)

            Else

                ' Other modes acquire one image to the file with the feeder and auto-scan turned
                ' off, then close the source.
                scanVer = -1 And EZTwain.SelectFeeder(0)
                scanVer = -1 And EZTwain.SetAutoScan(0)
                scanVer = EZTwain.AcquireToFilename(Me.Handle, docName)
                EZTwain.CloseSource()
            End If
        End If

        ' Any error code other than 0 or 19 is shown to the user and fails the scan.
        If EZTwain.LastErrorCode() <> 0 And EZTwain.LastErrorCode() <> 19 Then
            EZTwain.ReportLastError("Unable to scan.")
            Return -1
        End If

        ' Even without an error code, a scan that acquired nothing returns -1, so the form stays
        ' open.
        If EZTwain.AcquireCount() = 0 Then
            Return -1
        Else
            Return 0
        End If

    End Function

End Class
