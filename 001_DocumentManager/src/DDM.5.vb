' Handles the form's per-document actions. These cover the companion .dat record (description,
' status and timestamped history lines), password checks, the status menu, merging two PDFs,
' burning selected files to disc and portal screens, plus menu items that forward to toolbar
' buttons. Document actions work on the list view's selected rows: the file path comes from
' sub-item 5, and the .dat path is that path with its extension swapped for ".dat". Properties and
' password dialogs open only after CheckPassword lets them through. AddDatInfo creates and
' rewrites the .dat lines those dialogs and the status menu use, and most handlers end by
' reloading the list view for the tree's selected folder.
Imports System.IO

Partial Public Class DDM
    Inherits System.Windows.Forms.Form

#Region "GENERAL MODULES"
    ''' <summary>
    ''' Creates the .dat file if it is missing, then acts on datAction. DAT_DESCRIPTION rewrites the
    ''' description text and DAT_STATUS rewrites the status field, both on the description line.
    ''' DAT_VERIFY changes nothing, so it only ensures the file exists. Any value outside the
    ''' DAT_DESCRIPTION..DAT_VERIFY range appends a history line.
    ''' </summary>
    Public Sub AddDatInfo(ByVal datFile As String, _
                          ByVal datAction As Long, _
                          ByVal datMSG As String)
        '   0           Sub AddDatInfo(Dat Filename,0, Document Message)
        '                   Updates a DAT file created when a document was indexed with
        '                       'DocumentMessage'.  Usually appended to an existing DAT file.
        Dim dLine As Long
        Dim datDate As String
        Dim dLines() As String
        Dim i As Integer
        Dim datFileNum As Long
        datFileNum = FreeFile()
        ' Format string passed to Date.ToString for every timestamp written below.
        datDate = "M-d-yyy hh:mm:ss"

        'Check to see if there is a .DAT file, if not create one
        If Not My.Computer.FileSystem.FileExists(datFile) Then
            'create one
            FileOpen(datFileNum, datFile, OpenMode.Append)
            ' WriteLine quotes each string and separates fields with commas. A new file therefore
            ' starts with a placeholder description line whose third (status) field is empty, then
            ' a "New File" line with the creation time and Windows user name.
            WriteLine(datFileNum, "Description", _
                      "Right click and go to Properties to enter Description", "")
            WriteLine(datFileNum, "New File", Date.Now.ToString(datDate), _
                      Environment.UserName)
            FileClose(datFileNum)
        End If

        dLine = 0
        ' An empty array lets the read loop grow it by one element per line.
        ReDim dLines(-1)
        Select Case datAction
            ' The nested Select separates the three record-editing actions; everything else falls
            ' to Case Else and is appended.
            Case DAT_DESCRIPTION To DAT_VERIFY
                Select Case datAction
                    Case DAT_DESCRIPTION
                        datFileNum = FreeFile()
                        FileOpen(datFileNum, datFile, OpenMode.Input)
                        ' The whole file is loaded so it can be rewritten with one line changed.
                        Do Until EOF(datFileNum)
                            ReDim Preserve dLines(UBound(dLines) + 1)
                            dLines(UBound(dLines)) = LineInput(datFileNum)
                        Loop
                        FileClose(datFileNum)
                        If dLines(dLine).StartsWith(Chr(1)) Then dLine = dLine + 1
                        ' Keeps fields 0 and 2 and replaces the middle one. Example:
                        ' "Description","Right click and go to Properties to enter Description",""
                        ' with message Notes becomes "Description", "Notes", "".
                        dLines(dLine) = dLines(dLine).Split(",")(0) & _
                                        ", """ & datMSG & """, " & _
                                        dLines(dLine).Split(",")(2)
                        datFileNum = FreeFile()
                        ' Output mode truncates the file. PrintLine writes each stored line as-is,
                        ' so the quoting already in the other lines is kept, and LockWrite holds
                        ' off other writers during the rewrite.
                        FileOpen(datFileNum, datFile, OpenMode.Output, , OpenShare.LockWrite)
                        For i = 0 To UBound(dLines)
                            PrintLine(datFileNum, dLines(i))
                        Next i
                        FileClose(datFileNum)
                    ' Same read-modify-rewrite pattern as DAT_DESCRIPTION, but the third field
                    ' (status) is replaced.
                    Case DAT_STATUS
                        'ADD DESCRIPTION
                        datFileNum = FreeFile()
                        FileOpen(datFileNum, datFile, OpenMode.Input)

                        Do Until EOF(datFileNum)
                            ReDim Preserve dLines(UBound(dLines) + 1)
                            dLines(UBound(dLines)) = LineInput(datFileNum)
                        Loop
                        FileClose(datFileNum)
                        If dLines(dLine).StartsWith(Chr(1)) Then dLine = dLine + 1
                        ' If the file held only the password line, the array is extended so dLine
                        ' exists; the new element is Nothing and gets a full default line below.
                        If UBound(dLines) < dLine Then ReDim Preserve dLines(dLine)
                        If IsNothing(dLines(dLine)) Then
                            ' Builds a complete description line with the default text and the
                            ' status as its third field.
                            dLines(dLine) = """Description"", ""Right click and go to Properties " & _
                            "to enter Description"", """ & datMSG & """"
                        Else
                            ' Keeps the first two fields and replaces the third. Example:
                            ' "Description","Notes","" with message 3 becomes "Description",
                            ' "Notes","3".
                            dLines(dLine) = dLines(dLine).Split(",")(0) & _
                                ", " & dLines(dLine).Split(",")(1) & _
                                ",""" & datMSG & """"
                        End If
                        datFileNum = FreeFile()
                        FileOpen(datFileNum, datFile, OpenMode.Output, , OpenShare.LockWrite)
                        For i = 0 To UBound(dLines)
                            PrintLine(datFileNum, dLines(i))
                        Next i
                        FileClose(datFileNum)
                    ' No edit here; the creation block above has already guaranteed the file
                    ' exists.
                    Case DAT_VERIFY
                End Select
            Case Else
                datFileNum = FreeFile()
                FileOpen(datFileNum, datFile, OpenMode.Append)
                ' History record: message, timestamp and user, appended after all existing lines.
                WriteLine(datFileNum, datMSG, Date.Now.ToString(datDate), Environment.UserName)
                FileClose(datFileNum)
        End Select

    End Sub
    ''' <summary>
    ''' Opens the properties dialog for one document, then rebuilds the Status dropdown and reloads
    ''' the list.
    ''' </summary>
    Private Sub PropertiesToolStripMenuItem_Click(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) _
                                                      Handles PropertiesToolStripMenuItem.Click
        Dim statusList() As String
        Dim propertiesScreen As DisplayProperties
        Dim isProtected As Long
        Dim sFiles As String
        If DdmListView1.SelectedItems.Count <> 1 Then
            MsgBox("Please select exactly one document.", _
                    MsgBoxStyle.Exclamation, "Invalid Selection")
        Else
            ' Sub-item 5 of each row holds the document's full path.
            sFiles = DdmListView1.SelectedItems(0).SubItems(5).Text
            ' A positive result stops here; -1 (no password record) and 0 let the dialog open.
            isProtected = CheckPassword(sFiles)
            If isProtected > 0 Then
                Exit Sub
            End If

            ' DAT_VERIFY makes sure the .dat exists before DisplayProperties is given its path,
            ' e.g. C:\Docs\a.pdf becomes C:\Docs\a.dat.
            AddDatInfo(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace( _
                System.IO.Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat"), DAT_VERIFY, "")
            propertiesScreen = New DisplayProperties(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace(System.IO.Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat"))
            propertiesScreen.ShowDialog()
            ' Without DocumentStatus.txt, the menu gets only the single unset element this ReDim
            ' creates.
            ReDim statusList(0)
            StatusToolStripMenuItem.DropDownItems.Clear()
            If My.Computer.FileSystem.FileExists(Path.Combine(Application.StartupPath(), _
                                                 "DocumentStatus.txt")) Then
                Dim statusFile = My.Computer.FileSystem.ReadAllText( _
                    Path.Combine(Application.StartupPath(), "DocumentStatus.txt"))
                ' Example: "Open" CRLF "Closed" CRLF splits into Open, Closed and an empty string.
                ' The list then becomes a blank entry, Open and Closed: index 0 is blank and index
                ' n is line n of the file, and the trailing split element is dropped.
                Dim newStatusList() As String = Split(statusFile, vbCrLf)
                ReDim statusList(newStatusList.GetUpperBound(0))
                statusList(0) = ""
                Array.Copy(newStatusList, 0, statusList, 1, newStatusList.Length - 1)
            End If
            For Each Drpdown As String In statusList
                StatusToolStripMenuItem.DropDownItems.Add(Drpdown)
            Next
            ' Reloads the folder so edits made in the dialog show in the list.
            Me.DdmListView1.ShowFiles(Me.DdmTree1.getPathFromNode(Me.DdmTree1.SelectedNode))
        End If
    End Sub

    Private Sub StatusToolStripMenuItem_DropDownItemClicked(ByVal sender As System.Object, _
                                                                ByVal e As System.Windows. _
                                                                    Forms.ToolStripItemClickedEventArgs) _
                                                                        Handles StatusToolStripMenuItem. _
                                                                            DropDownItemClicked
        ' Only the first selected row is updated, even when several are selected.
        If Not (DdmListView1.SelectedItems.Count = 0) Then
            ' The clicked item's position is passed where a String is expected, so the .dat stores
            ' the number (0 for the blank entry), not the status text.
            AddDatInfo(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace( _
               System.IO.Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat"), DAT_STATUS, _
               StatusToolStripMenuItem.DropDownItems.IndexOf(e.ClickedItem()))
        End If
        ' Runs even when nothing is selected.
        Me.DdmListView1.ShowFiles(Me.DdmTree1.getPathFromNode(Me.DdmTree1.SelectedNode))
    End Sub

    Private Sub TSB_Copy_ButtonClick(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                         Handles TSB_Copy.ButtonClick
        Me.CopyToClipboardToolStripMenuItem.PerformClick()
    End Sub
    ''' <summary>
    ''' Copies the selected documents into makeFolder, then writes that folder's contents to disc
    ''' through IMAPI2 as an open (appendable) session.
    ''' </summary>
    Private Sub BurnFilesToCD(ByVal makeFolder As String)
        Dim msfDisc As IMAPI2.Interop.MsftDiscMaster2 = New IMAPI2.Interop.MsftDiscMaster2Class()

        Dim msfDiscRecord As IMAPI2.Interop.MsftDiscRecorder2 = New IMAPI2.Interop.MsftDiscRecorder2Class()
        Dim msfDiscFormatData As IMAPI2.Interop.MsftDiscFormat2Data
        Dim msfImage As IMAPI2FS.MsftFileSystemImage = New IMAPI2FS.MsftFileSystemImageClass()
        Dim objTree As IMAPI2FS.IFsiDirectoryItem
        Dim dvrObject = Nothing
        Dim stream As System.Runtime.InteropServices.ComTypes.IStream
        Dim strRecorderID As String = ""
        Dim Counter As Integer = 0

        msfDiscFormatData = New IMAPI2.Interop.MsftDiscFormat2DataClass()

        ' Uses the first recorder IMAPI2 lists.
        strRecorderID = msfDisc.Item(Counter)
        msfDiscRecord.InitializeDiscRecorder(strRecorderID)

        ' Both Joliet and ISO 9660 file systems go into the image, so readers of either can see
        ' the files.
        msfImage.FileSystemsToCreate = IMAPI2FS.FsiFileSystems.FsiFileSystemJoliet _
                Or IMAPI2FS.FsiFileSystems.FsiFileSystemISO9660

        objTree = msfImage.Root

        msfDiscFormatData.Recorder = msfDiscRecord
        msfDiscFormatData.ClientName = "DDM File Copy"
        ' Leaving the media unclosed allows later sessions to be added.
        msfDiscFormatData.ForceMediaToBeClosed = False

        ' Image defaults depend on the recorder's current media, so this must follow
        ' InitializeDiscRecorder.
        msfImage.ChooseImageDefaults(msfDiscRecord)

        ' Each selected file is copied under its own name into makeFolder, which serves as the
        ' staging folder for the image.
        For Each doc As ListViewItem In DdmListView1.SelectedItems()
            FileCopy(doc.SubItems(5).Text, _
                     makeFolder & Path.DirectorySeparatorChar & System.IO.Path.GetFileName(doc.SubItems(5).Text))
        Next
        ' With the base-directory flag False, the folder's contents land at the disc root rather
        ' than inside a folder of the same name.
        objTree.AddTree(makeFolder, False)

        dvrObject = msfImage.CreateResultImage()

        stream = dvrObject.ImageStream

        ' Media is checked before the recorder; each failure gets its own message and nothing is
        ' written.
        If (msfDiscFormatData.IsCurrentMediaSupported(msfDiscRecord)) Then
            If msfDiscFormatData.IsRecorderSupported(msfDiscRecord) Then
                Try
                    ' Write errors are shown, and the release code below still runs.
                    msfDiscFormatData.Write(stream)
                Catch exception As Exception
                    MsgBox(exception.Message)
                Finally
                End Try
            Else
                MsgBox("Unable to find a writeable drive to burn.", _
                       MsgBoxStyle.Exclamation, "Copy To CD")
            End If
        Else
            MsgBox("Unable to find a blank disc to burn to.", _
                   MsgBoxStyle.Exclamation, "Copy To CD")
        End If
        ' Without COM, as on Mono, there is nothing to release.
        If System.Runtime.InteropServices.Marshal.IsComObject(stream) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(stream)
        If System.Runtime.InteropServices.Marshal.IsComObject(msfImage) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(msfImage)
        If System.Runtime.InteropServices.Marshal.IsComObject(msfDisc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(msfDisc)
        If System.Runtime.InteropServices.Marshal.IsComObject(msfDiscRecord) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(msfDiscRecord)
        If System.Runtime.InteropServices.Marshal.IsComObject(msfDiscFormatData) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(msfDiscFormatData)
        If System.Runtime.InteropServices.Marshal.IsComObject(dvrObject) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(dvrObject)
        ' References are cleared after release so none of these objects is used again.
        dvrObject = Nothing
        objTree = Nothing
        msfImage = Nothing
        stream = Nothing
        msfDisc = Nothing
        msfDiscRecord = Nothing
        msfDiscFormatData = Nothing
    End Sub

#End Region

#Region "PAGE 3"
#Region "%PAGE3>>GLOBAL MODULES"
    ''' <summary>
    ''' The two drag buttons act as one toggle; clicking either hides itself and shows the other.
    ''' </summary>
    Private Sub TSB_Drag_Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                                      Handles TSB_Drag_Off.Click
        Me.TSB_Drag_Off.Visible = False
        Me.TSB_Drag_On.Visible = True
    End Sub

    Private Sub TSB_Drag_On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                                    Handles TSB_Drag_On.Click
        Me.TSB_Drag_Off.Visible = True
        Me.TSB_Drag_On.Visible = False
    End Sub
#End Region

#Region "%PAGE3>>LOCAL LIST VIEW MODULES"
    ''' <summary>
    ''' Chooses a password dialog by file type once the existing password check passes.
    ''' </summary>
    Private Sub PasswordProtectionToolStripMenuItem1_Click(ByVal sender As Object, _
                                                           ByVal e As System.EventArgs) _
                                                               Handles LVWPasswordProtection.Click
        Dim sPath As String
        Dim isProtected As Long
        If DdmListView1.SelectedItems.Count <> 1 Then
            MsgBox("Please select exactly one document.", MsgBoxStyle.Exclamation, _
                   "Invalid Selection")
        Else
            sPath = DdmListView1.SelectedItems(0).SubItems(5).Text
            isProtected = CheckPassword(sPath)
            If isProtected > 0 Then
                Exit Sub
            End If
            ' Extensions are upper-cased, so matching ignores case.
            If sPath.ToUpper().EndsWith(".PDF") Then
                Dim typePwd As New TypePassword(sPath, DDM.FileType.PDF)
                typePwd.ShowDialog()
            ElseIf sPath.ToUpper().EndsWith(".DOC") Or sPath.ToUpper().EndsWith(".DOCX") Or sPath.ToUpper().EndsWith(".DOCM") Then
                Dim typePwd As New TypePassword(sPath, DDM.FileType.DOC)
                typePwd.ShowDialog()
            ElseIf sPath.ToUpper().EndsWith(".XLS") Or sPath.ToUpper().EndsWith(".XLSX") Or sPath.ToUpper().EndsWith(".XLSM") Then
                Dim typePwd As New TypePassword(sPath, DDM.FileType.XLS)
                typePwd.ShowDialog()
            Else
                ' Any extension not listed above gets CreateFilePassword instead of TypePassword.
                Dim cfp As New CreateFilePassword(sPath)
                cfp.ShowDialog()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns -1 when the document has no .dat file or its first line lacks the Chr(1) marker.
    ''' Otherwise it returns the EnterFilePassword dialog's result, and callers treat a positive
    ''' value as "stop".
    ''' </summary>
    Private Function CheckPassword(ByVal filename As String) As Long
        ' Example: C:\Docs\a.xlsx gives C:\Docs\a.dat.
        Dim passwordFile As String = filename.Replace( _
                System.IO.Path.GetExtension(filename), ".dat")
        Dim setPass As Long = -1
        If My.Computer.FileSystem.FileExists(passwordFile) Then
            Dim i As Long = FreeFile()
            Dim sLine As String = ""
            Try
                FileOpen(i, passwordFile, OpenMode.Input)
                ' Only the first line matters; an empty file leaves sLine as "".
                If Not EOF(i) Then
                    sLine = LineInput(i)
                End If
                FileClose(i)
            Catch ex As Exception
                ' After a read failure sLine stays "", so the document is treated as having no
                ' password record and -1 is returned.
                MsgBox("Unable to open " & passwordFile & ".  Error: " & ex.Message, _
                       MsgBoxStyle.Critical, "Access Error")
            End Try
            ' The marker line is handed whole to EnterFilePassword, which checks what the user
            ' enters against it.
            If sLine.StartsWith(Chr(1)) Then

                Dim getPwd As New EnterFilePassword(filename, sLine)
                getPwd.ShowDialog()
                setPass = getPwd.GetResult()
                ' On 0, the stored line is decrypted and passed, with an empty string, to the
                ' matching TypePassword setter. SetOldPassword is then called with an empty string
                ' and 1. Extensions outside PDF, Word and Excel skip this step.
                If setPass = 0 Then
                    ' Upper-casing lets the Case labels match regardless of the file name's case.
                    Select Case System.IO.Path.GetExtension(filename.ToUpper)
                        Case ".PDF"
                            Dim setDecryptPwd As New TypePassword(filename, DDM.FileType.PDF)
                            setDecryptPwd.SetPDFPwd(filename, "", getPwd.decryptLine(sLine).Trim)
                            Dim oldPwd As New CreateFilePassword(filename)
                            oldPwd.SetOldPassword(filename, "", 1)
                        Case ".DOC", ".DOCX", ".DOCM"
                            Dim setDecryptPwd As New TypePassword(filename, DDM.FileType.DOC)
                            setDecryptPwd.SetDOCPwd(filename, "", getPwd.decryptLine(sLine).Trim)
                            Dim oldPwd As New CreateFilePassword(filename)
                            oldPwd.SetOldPassword(filename, "", 1)
                        Case ".XLS", ".XLSX", ".XLSM"
                            Dim setDecryptPwd As New TypePassword(filename, DDM.FileType.XLS)
                            setDecryptPwd.SetXLSPwd(filename, "", getPwd.decryptLine(sLine).Trim)
                            Dim oldPwd As New CreateFilePassword(filename)
                            oldPwd.SetOldPassword(filename, "", 1)
                    End Select

                End If
            End If
        End If
        Return setPass
    End Function
#End Region


#Region "%PAGE3>>CLIENT UPLOAD MODULES"
    ''' <summary>
    ''' Needs at least one selected document before it opens UploadToPortal in UploadClient mode.
    ''' </summary>
    Private Sub ClientUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim portalScreen As UploadToPortal
        If DdmListView1.SelectedItems.Count < 1 Then
            MsgBox("Please select at least one document.", MsgBoxStyle.Exclamation, _
                           "Invalid Selection")
            Exit Sub
        End If
        portalScreen = New UploadToPortal(PortalCalledBy.UploadClient)
        portalScreen.ShowDialog()
    End Sub
#End Region

#End Region

#Region "PAGE 4 - IMPORT/EXPORT"

#Region "%PAGE4>>GLOBAL MODULES"
    ''' <summary>
    ''' Resets the login label and link text, clears portalUserName and removes preparerName through
    ''' PreparerSFPXML.
    ''' </summary>
    Public Sub LogOutPortal()
        Me.PortalLoginStatusLBL.Text = "Logged out"
        Me.LogInOutLink.Text = "Log In"
        portalUserName = ""
        Dim psxml As New PreparerSFPXML
        psxml.RemoveSFPPreparer(preparerName)
    End Sub
    Private Sub LogInOutLink_LinkClicked(ByVal sender As System.Object, _
                                         ByVal e As System.Windows. _
                                             Forms.LinkLabelLinkClickedEventArgs) _
                                                 Handles LogInOutLink.LinkClicked
        ' The link's text serves as the login state: "Log Out" means logged in, and any other text
        ' opens the login screen.
        If LogInOutLink.Text = "Log Out" Then
            Me.Cursor = Cursors.WaitCursor
            ' The half-second wait cursor is only visual feedback before the logout runs.
            Threading.Thread.Sleep(500)
            Me.Cursor = Cursors.Default
            LogOutPortal()
        Else
            Dim LogInScreen As UploadToPortal = New UploadToPortal(PortalCalledBy.Login)
            LogInScreen.ShowDialog()
        End If
    End Sub
    Private Sub StatusScreenToolStripMenuItem_Click(ByVal sender As System.Object, _
                                                    ByVal e As System.EventArgs)
        Dim GWStatusScreen = New DocumentManager.DortemexStatus
        GWStatusScreen.ShowDialog()
        ' Reloads the list after the status screen closes.
        Me.DdmListView1.ShowFiles(Me.DdmTree1.getPathFromNode(Me.DdmTree1.SelectedNode))
    End Sub
    Private Sub UploadJobToolStripMenuItem_Click(ByVal sender As System.Object, _
                                                 ByVal e As System.EventArgs)
        Dim uploadJobScreen = New DocumentManager.DorteMexJob
        uploadJobScreen.ShowDialog()
    End Sub
#End Region

#End Region

#Region "HELP"

    Private Sub HelpSystemF1ToolStripMenuItem_Click(ByVal sender As System.Object, _
                                                    ByVal e As System.EventArgs) _
                                                        Handles HelpSystemF1ToolStripMenuItem.Click
        Me.TSB_Help.PerformClick()
    End Sub
#End Region


#Region "LIST VIEW COLUMNS"

    Private Sub AddClientBTN_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs)

        Dim addClient As DocumentManager.AddNewClient = New DocumentManager.AddNewClient
        addClient.ShowDialog()
        ' Only an OK result rebuilds the tree from dataPath and dbfPath and selects the folder the
        ' dialog created.
        If addClient.DialogResult = Windows.Forms.DialogResult.OK Then
            DdmTree1.BuildTree(dataPath, dbfPath)
            DdmTree1.selectTreeNodeFromFullPath(addClient.addPath)
        End If
    End Sub
    Private Sub BatchUploadToolStripMenuItem_Click(ByVal sender As System.Object, _
                                                   ByVal e As System.EventArgs)
        Dim batchUploadScreen As DocumentManager.DorteMexBatch = New DocumentManager.DorteMexBatch
        batchUploadScreen.ShowDialog()
    End Sub
    Private Sub DownloadToolStripMenuItem_Click(ByVal sender As System.Object, _
                                                ByVal e As System.EventArgs)
        Dim portalScreen As DownloadFromPortal = New DownloadFromPortal(PortalCalledBy.DownloadClient)
        portalScreen.ShowDialog()
        ' Reloads the list after the download screen closes, so downloaded files appear.
        Me.DdmListView1.ShowFiles(Me.DdmTree1.getPathFromNode(Me.DdmTree1.SelectedNode))
    End Sub
#End Region

#Region "TOOLSTRIP MENU"
    ''' <summary>
    ''' This and the menu handlers below only forward to another control's Click, so both entry
    ''' points run the same code.
    ''' </summary>
    Private Sub PasswordProtectionToolStripMenuItem_Click(ByVal sender As System.Object, _
                                                          ByVal e As System.EventArgs) _
                                                              Handles PasswordProtectionToolStripMenuItem.Click
        Me.LVWPasswordProtection.PerformClick()
    End Sub
#End Region

#Region "TOOLSTRIP"
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, _
                                            ByVal e As System.EventArgs) _
                                                Handles ExitToolStripMenuItem.Click
        Me.TSB_Exit.PerformClick()
    End Sub
#End Region

#Region "COMMAND6 -ADD CLIENTDATABASE"

    Private Sub LinkDocumentToolStripMenuItem_Click(ByVal sender As System.Object, _
                                                    ByVal e As System.EventArgs) _
                                                        Handles LinkDocumentToolStripMenuItem.Click
        Me.TSB_Link_File.PerformClick()
    End Sub
    Private Sub UserScannerBedToolStripMenuItem_Click(ByVal sender As System.Object, _
                                                      ByVal e As System.EventArgs) _
                                                          Handles UserScannerBedToolStripMenuItem.Click
        Me.TSB_USE_SCANNER_BED.PerformClick()
    End Sub

    Private Sub UseDocumentFeederToolStripMenuItem_Click(ByVal sender As System.Object, _
                                                         ByVal e As System.EventArgs) _
                                                             Handles UseDocumentFeederToolStripMenuItem.Click
        Me.TSB_USE_DOC_FEEDER.PerformClick()
    End Sub


#End Region

#Region "UPLOAD PORTAL"

    Private Sub UploadToPortalToolStripMenuItem_Click( _
        ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadToPortalToolStripMenuItem.Click
        Me.ClientUploadTSMI.PerformClick()
    End Sub


#End Region

#Region "COMMAND7 - LAYOUT SELECTED DOCS AND IMPORT AND EXPORT"

    ''' <summary>
    ''' Paste is shown only when the clipboard holds a file list.
    ''' </summary>
    Private Sub LVWContextMenu_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LVWContextMenu.Opening
        If Clipboard.ContainsFileDropList Then
            Me.PasteToolStripMenuItem.Visible = True
        Else
            Me.PasteToolStripMenuItem.Visible = False
        End If
        ' Nodes whose path starts with CLIENTS (any case) get the single upload item; other nodes
        ' get the private and public upload items.
        If Me.DdmTree1.SelectedNode.FullPath.ToUpper.StartsWith("CLIENTS") Then
            Me.UploadToPortalTSMI.Visible = True
            Me.UploadToPrivatePortalTSMI.Visible = False
            Me.UploadToPublicPortalTSMI.Visible = False
        Else
            Me.UploadToPortalTSMI.Visible = False
            Me.UploadToPrivatePortalTSMI.Visible = True
            Me.UploadToPublicPortalTSMI.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Merges exactly two selected files, then deletes both and gives the merged file the name of
    ''' whichever original PDFMergeFiles's result picks.
    ''' </summary>
    Private Sub MergeFilesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MergeFilesToolStripMenuItem.Click
        Dim firstFile As String
        Dim secondFile As String
        If DdmListView1.SelectedItems.Count <> 2 Then
            MsgBox("You may only merge two files at a time.  " & _
                   "Please hold the CTRL key and select two files to be merged.", _
                   MsgBoxStyle.Exclamation, "Invalid Selection")
        Else
            For Each lvi As ListViewItem In DdmListView1.SelectedItems
                ' The row stored in the menu item's Tag becomes the first file; the other selected
                ' row is the second.
                If lvi.Equals(MergeFilesToolStripMenuItem.Tag) Then
                    firstFile = lvi.SubItems(5).Text
                Else
                    ' Only the second file is checked for a .PDF extension.
                    If Not Path.GetExtension(lvi.SubItems(5).Text).ToUpper = ".PDF" Then
                        MsgBox("This action can only be taken on PDF files.", _
                               MsgBoxStyle.Exclamation, "Invalid Selection")
                        Exit Sub
                    End If
                    secondFile = lvi.SubItems(5).Text
                End If

            Next
            Dim result = PDFMergeFiles(firstFile, secondFile)
            ' A positive result means the merge succeeded; otherwise nothing is deleted or
            ' renamed.
            If result > 0 Then
                Try
                    ' Delete errors are swallowed so the rename below still runs.
                    My.Computer.FileSystem.DeleteFile(firstFile)
                    My.Computer.FileSystem.DeleteFile(secondFile)
                Catch ex As Exception

                End Try
                ' Result 2 makes the second file's name the target.
                If result = 2 Then
                    firstFile = secondFile
                End If

                Try
                    ' Renames the file named with the target's extension replaced by "2.PDF" to
                    ' the target's name. Example: C:\Docs\x.pdf gives C:\Docs\x2.PDF, renamed to
                    ' x.pdf.
                    My.Computer.FileSystem.RenameFile(firstFile.Replace(Path.GetExtension(firstFile), "2.PDF"), _
                                                        System.IO.Path.GetFileName(firstFile))

                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
                End Try
            End If
            DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        End If
    End Sub

    Private Sub UseScannerBedToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseScannerBedToolStripMenuItem1.Click


        ' Works on the first selected row.
        Dim scanDoc As Scan = New Scan(2, DdmListView1.SelectedItems(0).SubItems(5).Text)
        scanDoc.ShowDialog()
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        ' A cancelled scan leaves the .dat untouched; otherwise a "Document Scanned" history line
        ' is added with action 0.
        If Not scanDoc.DialogResult = Windows.Forms.DialogResult.Cancel Then
            AddDatInfo(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace( _
                       System.IO.Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat"), 0, _
                       "Document Scanned")
        End If
    End Sub
#End Region

End Class
