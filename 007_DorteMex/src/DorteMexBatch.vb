Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Public Class DorteMexBatch
  ''' <summary>
  ''' Clients folder under the shared data path, set in the Shown handler; ScanBTN_Click and
  ''' UploadBTN_Click build their scan and zip paths from it.
  ''' </summary>
  Dim datapath As String

  ''' <summary>
  ''' Reads one key from an INI file into the caller's StringBuilder. Load reuses one 512-character
  ''' buffer for every read, and each call overwrites what the previous call left there.
  ''' </summary>
  Private Declare Auto Function GetPrivateProfileString Lib "kernel32" ( _
    ByVal lpAppName As String, _
    ByVal lpKeyName As String, _
    ByVal lpDefault As String, _
    ByVal lpReturnedString As System.Text.StringBuilder, _
    ByVal nSize As Int32, _
    ByVal lpFileName As String) As Int32

  Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
    ' Asks only when the list holds jobs that have not been uploaded; DefaultButton2 makes No the
    ' default, so pressing Enter keeps the form open.
    Dim MsgEx As MsgBoxResult
    'get a messagebox answer if the user has already loaded jobs
    If BatchLVW.Items.Count > 0 Then
      MsgEx = MsgBox("Jobs have not been sent.  Are you sure you want to leave this screen?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Unsent Jobs")
      If MsgEx = vbNo Then
        Exit Sub
      End If
    End If

    Me.Close()
  End Sub
  ''' <summary>
  ''' Service user ID and password returned by the authorization call in Load. GetTokens uses them
  ''' as client credentials, and UploadBTN_Click passes them to the upload dialog.
  ''' </summary>
  Dim login, pw As String
  Private Sub DorteMexBatch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim s As New System.Text.StringBuilder(512)
    Dim shome As String = "0"
    Dim duplexstr As String
    ' The INI value, with "0" as its fallback, becomes the default for the registry lookup on the
    ' next line. The registry value wins when it exists; otherwise the INI setting or "0" is used.
    GetPrivateProfileString("Belritec Document Manager", "Duplex", shome, s, s.Capacity, DortemexStatus.exeDir & Path.DirectorySeparatorChar & "DMSSetup.INI")
    duplexstr = CStr(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\Belritec DDM\Scanners", "Duplex", s.ToString))
    ' GetValue returns Nothing when the registry key itself is missing. Any trimmed value other
    ' than "0" turns duplex on, so "1" and "-1" both check the box.
    If IsNothing(duplexstr) Then
      DuplexCHK.Checked = False
    Else
      If duplexstr.Trim <> "0" Then
        DuplexCHK.Checked = True
      Else
        DuplexCHK.Checked = False
      End If
    End If

    'retrieve login and password information (PtchMgr12.INI, the file the cabinet's Setup>Options writes)
    Dim shome2 As String = ""
    GetPrivateProfileString("PatchManager", "ACCT", shome2, s, s.Capacity, DortemexStatus.exeDir & Path.DirectorySeparatorChar & "PtchMgr12.INI")
    Dim accountNumber As String
    ' Blank or whitespace-only values become "", which the check below treats as missing.
    If s.ToString.Trim = "" Then
      accountNumber = ""
    Else
      accountNumber = s.ToString.Trim
    End If
    shome2 = ""
    GetPrivateProfileString("PatchManager", "PWD", shome2, s, s.Capacity, DortemexStatus.exeDir & Path.DirectorySeparatorChar & "PtchMgr12.INI")
    Dim drakepassword As String
    If s.ToString.Trim = "" Then
      drakepassword = ""
    Else
      drakepassword = s.ToString.Trim
    End If

    'make sure we've got something for login and password
    If drakepassword = "" Or accountNumber = "" Or Val(accountNumber) = 0 Then
      MsgBox("Missing login information.  Please go to Setup>Options and enter a valid account number and password.", MsgBoxStyle.Exclamation, "Login Error")
      ' Closing here does not end this handler, but the Else branch keeps the authorization and
      ' token calls from running.
      Me.Close()
    Else
      'Check credentials here instead of at testing
      Dim wsret As GWAuthorize.WsOutput

      '5.3.1360 bug fix
      Try
        'v5.1 changed to Wrapped Password for all passwords we receive from Support
        Dim wcl As New GWAuthorize.DorteMexAuthorizeServiceClient
        ' The password is sent only in the byte-shifted form that Encode produces.
        Dim authPw As String = Encode(drakepassword)
        ' On a pool thread: see DortemexStatus.GetTokens.
        wsret = Threading.Tasks.Task.Run(Function() wcl.GetGWAuthData(CInt(Val(accountNumber)), authPw, "XML")).Result
      Catch ex As Exception
        MsgBox("An error occured.  Unable to connect to DorteMex Authorization server.  Please check your netowrk connection and any security software that may be preventing communication.", MsgBoxStyle.Exclamation, "Login Error")
        Me.Close()
        Exit Sub
      End Try
      ' Only status code 0 stores credentials. Any other code shows the server's message and
      ' closes the form, and GetTokens is never reached.
      If wsret.Status.Code = 0 Then
        login = wsret.GWAuthData.UserID
        pw = wsret.GWAuthData.Password
      Else
        MsgBox("An error occured.  " & wsret.Status.Message & "  If you have setup your account with DorteMex at support.vendor.example, please go to Setup>Options and verify your account number and password.", MsgBoxStyle.Exclamation, "Login Error")
        Me.Close()
        Exit Sub
      End If
      'End Credential check replacement

      GetTokens()
    End If
  End Sub

  ''' <summary>
  ''' Builds a two-level tree. The top level holds only one-character subfolders of Clients, and
  ''' their subfolders become the client nodes. Each node is keyed by its folder name so that
  ''' selectNodeFromFullPath can find it with IndexOfKey.
  ''' </summary>
  Private Sub DorteMexBatch_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
    '5.1.1355
    datapath = Path.Combine(DortemexStatus.dataPath, "Clients")

    BatchTVW.BeginUpdate()
    BatchTVW.Nodes.Clear()

    If My.Computer.FileSystem.DirectoryExists(datapath) Then
      Dim folders As DirectoryInfo = New DirectoryInfo(datapath)
      Dim fls() As DirectoryInfo
      ' If the Clients folder can't be listed, the tree is left empty. EndUpdate must still be
      ' called so the control redraws.
      Try
        fls = folders.GetDirectories
      Catch ex As Exception
        BatchTVW.EndUpdate()
        Exit Sub
      End Try
      For Each fls2 As DirectoryInfo In fls
        ' Folders whose names are longer than one character are skipped along with everything
        ' under them.
        If fls2.Name.Length = 1 Then
          Dim node1 As New TreeNode(fls2.Name)
          node1.Name = fls2.Name
          BatchTVW.Nodes.Add(node1)

          Dim sendFolder As DirectoryInfo
          For Each sendFolder In fls2.GetDirectories
            node1.Nodes.Add(sendFolder.Name, sendFolder.Name, 1, 1)
          Next
        End If
      Next
    End If

    BatchTVW.EndUpdate()
  End Sub

  Public Sub New()
    ' This call is required by the Windows Form Designer.
    InitializeComponent()
    ' Add any initialization after the InitializeComponent() call.

    Dim imageListSmall As New ImageList()
    'Creates an instance of the ImageList class.

    With imageListSmall.Images
    End With
    ' The image list stays empty. Sorted keeps both tree levels in alphabetical order whatever
    ' order the folders are listed in.
    BatchTVW.ImageList = imageListSmall
    BatchTVW.Sorted = True
  End Sub

  Private Sub ScanBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanBTN.Click
    Dim scantarget As String
    Dim DuplexValue As Long
    Dim tokencount As String
    Dim flags As Integer
    'Verify selected folder is a leaf
    'Verify client isn't already in the system
    If BatchTVW.SelectedNode Is Nothing Then
      MsgBox("Please select a client folder.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Select Folder")
      Exit Sub
    End If
    ' Only level-1 nodes are clients; level-0 nodes are the one-letter grouping folders.
    If BatchTVW.SelectedNode.Level <> 1 Then
      MsgBox("Please select a client folder.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Select Folder")
      Exit Sub
    End If
    ' Rows are matched on client name, so each client can have only one pending job.
    For Each Item As ListViewItem In BatchLVW.Items
      If BatchTVW.SelectedNode.Text = Item.Text Then
        MsgBox("A job for this client already exists.  Please remove it before attempting to re-add it.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Already Exists")
        Exit Sub
      End If
    Next

    ' Job type comes from two checkboxes: 0 organize, 1 organize plus trades, 2 populate, 3
    ' populate plus trades. The token costs are 1, 2, 2 and 3.
    If PopulateCHK.Checked = True Then
      If TradesCHK.Checked Then
        flags = 3
        tokencount = "3"
      Else
        flags = 2
        tokencount = "2"
      End If
    Else
      If TradesCHK.Checked Then
        flags = 1
        tokencount = "2"
      Else
        flags = 0
        tokencount = "1"
      End If
    End If

    'make certain the user has enough tokens before scanning
    'Note: Data stored in system as JobType not ItemID
    If (Val(tokencount) + Val(TokensNeededLBL.Text)) > Val(TokensAvailableLBL.Text) Then
      MsgBox("There are not enough tokens available to complete add this job.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Insufficient Tokens")
      Exit Sub
    End If

    scantarget = BatchTVW.SelectedNode.Text
    ' The path is Clients\letter\client. BuildScanPath appends a subfolder and the file name
    ' gwScan.pdf, creating any folders that are missing.
    Dim scantargetfullpath As String = BuildScanPath(Path.Combine(datapath, BatchTVW.SelectedNode.Parent.Text, BatchTVW.SelectedNode.Text))
    If scantargetfullpath = "ERROR" Then
      Exit Sub
    End If
    Dim i As Long
    'rename the gwScan.pdf files, one project can have more than one file
    If My.Computer.FileSystem.FileExists(scantargetfullpath) Then
      i = 1
      Do While My.Computer.FileSystem.FileExists(scantargetfullpath.Replace("gwScan", "gwScan(" & i.ToString & ")"))
        i += 1
      Loop
      FileSystem.Rename(scantargetfullpath, scantargetfullpath.Replace("gwScan", "gwScan(" & i.ToString & ")"))
    End If
    Dim WhatReturned As Long
    ' StartScan receives -1 for duplex and 0 for simplex.
    If DuplexCHK.Checked Then
      DuplexValue = -1
    Else
      DuplexValue = 0
    End If

    Dim scanobj As New Scan
    WhatReturned = scanobj.StartScan(1, scantargetfullpath, DuplexValue)
    ' A return of -1 leaves the list and the token total unchanged.
    If WhatReturned = -1 Then Exit Sub
    ScanBTN.Focus()
    'now add a row to the listview

    Dim entry As ListViewItem
    ' Columns are: client name (item text), job label, full PDF path, job type number and token
    ' cost. Upload, Remove and ChangeType read them by these indexes.
    entry = BatchLVW.Items.Add(scantarget)

    Select Case flags
      Case 0
        entry.SubItems.Add("ORGANIZE")
      Case 1
        entry.SubItems.Add("ORGANIZE_TRADES")
      Case 2
        entry.SubItems.Add("POPULATE")
      Case 3
        entry.SubItems.Add("POPULATE_TRADES")
    End Select
    entry.SubItems.Add(scantargetfullpath)
    entry.SubItems.Add(flags.ToString)
    entry.SubItems.Add(tokencount)

    ' Keeps the needed total equal to the sum of column 4 over all rows; RemoveBTN_Click and
    ' ChangeType adjust it the same way.
    TokensNeededLBL.Text = (Val(TokensNeededLBL.Text) + Val(tokencount)).ToString
  End Sub

  Private Sub UploadBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadBTN.Click
    If BatchLVW.Items.Count = 0 Then
      MsgBox("You must first scan in documents to be uploaded.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Nothing To Upload")
      Exit Sub
    End If
    Dim data As String 'as string of jobs to be sent
    Dim choice As Long 'hold the flags value to send to GW
    Dim x As Long = 0  'hold the count of items to be sent

    For Each item As ListViewItem In BatchLVW.Items
      'Client Name|DDMFolderPathRelative2Clients|ItemNumber|zipFileRelativePathToClients|JobFlags
      Select Case Val(item.SubItems(3).Text)
        Case 0
          choice = 1
        Case 1
          choice = 2
        Case 2
          choice = 2
        Case 3
          choice = 3
      End Select
      Dim DDMpath As String = item.SubItems(2).Text

      'go through and help prevent problems if the users scans into DorteMex directly.
      'this occured on a photocopier
      DDMpath = DDMpath.Replace(Path.DirectorySeparatorChar & "gwScan.pdf", "")
      Dim zipPath As String = Path.Combine(DDMpath, "gwtosend.zip")

      ' Any earlier zip is deleted first so each upload contains only the current PDF, stored at
      ' the zip's root.
      If My.Computer.FileSystem.FileExists(zipPath) Then
        Kill(zipPath)
      End If
      Using zipfile As New Ionic.Zip.ZipFile()
        zipfile.AddFile(item.SubItems(2).Text, "")
        zipfile.Save(zipPath)
      End Using
      '5.9.1388 bug
      DDMpath = DDMpath.ToUpper.Replace(DortemexStatus.dataPath.ToUpper.TrimEnd("\"c) & "\", "")
      ' Every record ends with "| <". Trimming the trailing "<" after the loop leaves the last
      ' record ending in "| ".
      Dim r As String = item.Text & "|" & DDMpath & "|" & item.SubItems(3).Text & "|" & zipPath & "|" & choice.ToString & "| <"
      data = data & r
      x += 1
    Next
    data = data.TrimEnd("<"c)

    Dim pm As New GWUpload(data, login, pw)
    pm.ShowDialog()
    ' The dialog reports the client names it uploaded. Matching rows, compared without regard to
    ' case, are removed, and rows that were not uploaded stay in the list.
    If Not IsNothing(pm.uploaded) Then
      'delete entries from batch list
      For Each uploaded_item As String In pm.uploaded
        'match to the BatchLVW and remove it
        For Each BatchItem As ListViewItem In BatchLVW.Items
          If BatchItem.Text.ToUpper = uploaded_item.ToUpper Then
            BatchItem.Remove()
          End If
        Next
      Next
    End If
    pm.Dispose()
    'don't get token # - not sure we need to
  End Sub

  ''' <summary>
  ''' Creates passedPath\DorteMex one segment at a time, splitting on backslashes. Drive segments
  ''' such as "C:" are skipped because they end in a colon. It returns the gwScan.pdf path inside
  ''' that folder, or "ERROR" after showing the exception message.
  ''' </summary>
  Public Function BuildScanPath(ByVal passedPath As String) As String
    Dim fullPath As String
    fullPath = Path.Combine(passedPath, "DorteMex")
    Dim strCurrentDir As String
    If Not My.Computer.FileSystem.DirectoryExists(fullPath) Then
      Try
        Dim folder As String

        strCurrentDir = ""
        For Each folder In Split(fullPath, "\")
          strCurrentDir += folder
          'Removed check for Root Drive must add Directory Separator
          'Get DorteMex working in Windows 7
          If Not strCurrentDir.EndsWith(":") And Not My.Computer.FileSystem.DirectoryExists(strCurrentDir) Then
            MkDir(strCurrentDir)
          End If
          ' Adds the separator after each segment so the next segment is appended as a child
          ' folder.
          strCurrentDir += "\"
        Next
      Catch ex As Exception
        MsgBox(ex.Message)
        Return "ERROR"
      End Try
    End If
    Return Path.Combine(fullPath, "gwScan.pdf")
  End Function

  Private Sub GetTokens()
    ' Authenticates with the user ID and password stored by Load, so it must run after a
    ' successful authorization.
    Dim cli As New DorteMex.PrimaryServicesClient
    cli.ClientCredentials.UserName.UserName = login
    cli.ClientCredentials.UserName.Password = pw

    Dim ret As DorteMex.tokenInventoryRsp
    Try
      ret = Threading.Tasks.Task.Run(Function() cli.getTokenInfo()).Result
    Catch ex As Exception
      MsgBox("Unable to connect to DorteMex server.", MsgBoxStyle.Critical, "Connection Error")
      Exit Sub
    End Try

    If ret.error Then
      MsgBox(ret.errorDetails)
      Exit Sub
    End If

    Dim t As DorteMex.tokenInventory = ret.tokenInventory
    TokensAvailableLBL.Text = t.balance.ToString
    TokensTotalLBL.Text = t.bought.ToString
    ' Used is spent plus on-hold tokens. Example: 10 spent and 2 on hold shows 12.
    TokensUsedLBL.Text = (t.spent + t.onHold).ToString
  End Sub
  ''' <summary>
  ''' Only ASCII bytes above 32 change: each is XORed with its index plus one, because + binds
  ''' tighter than Xor. Example: "A" (65) at index 0 becomes 65 Xor 1 = 64, which is "@".
  ''' </summary>
  Public Function Encode(ByVal TmpVar As String) As String
    Dim i As Integer
    Dim vByte() As Byte
    vByte = System.Text.Encoding.ASCII.GetBytes(TmpVar)
    For i = 0 To vByte.Length - 1
      If vByte(i) > 32 Then vByte(i) = CByte((vByte(i) Xor i + 1))
    Next
    Return System.Text.Encoding.ASCII.GetString(vByte)
  End Function

  Private Sub RemoveBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveBTN.Click
    If BatchLVW.SelectedItems.Count = 0 Then
      MsgBox("Please select a client to remove.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Select Client")
      Exit Sub
    End If
    ' Subtracts the row's token cost from column 4 so the needed total still matches the remaining
    ' rows.
    TokensNeededLBL.Text = (Val(TokensNeededLBL.Text) - Val(BatchLVW.SelectedItems(0).SubItems(4).Text)).ToString
    BatchLVW.SelectedItems(0).Remove()
  End Sub

  Private Sub BatchLVW_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BatchLVW.DoubleClick
    If BatchLVW.SelectedItems.Count > 0 Then
      ChangeType()
    End If
  End Sub

  Private Sub SearchBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchBTN.Click
    ' Static locals keep the match list, the current position and the last search text between
    ' clicks. A new search text rebuilds the list; the same text steps to the next match.
    Static findstr(100) As String
    Dim numoffinds As Long = 0
    Static findstrindex As Long = 0
    Static prevSTR As String
    If IsNothing(SearchTXT.Text) Then Exit Sub
    If prevSTR <> SearchTXT.Text Then
      ReDim findstr(1000)
      findstrindex = 0
      prevSTR = SearchTXT.Text
      For Each node As TreeNode In BatchTVW.Nodes
        For Each subnode As TreeNode In node.Nodes
          ' Matches client nodes only, by a substring test that ignores case. Each match is stored
          ' as its FullPath, such as "A\Smith".
          If InStr(subnode.Text.ToUpper, prevSTR.ToUpper) Then
            If numoffinds = UBound(findstr) Then ReDim Preserve findstr(UBound(findstr) + 1000)
            findstr(numoffinds) = subnode.FullPath
            numoffinds += 1
          End If
        Next
      Next
      If numoffinds > 0 Then
        ' The array is shrunk to exactly the matches, so UBound marks the last match when later
        ' clicks step through it.
        ReDim Preserve findstr(numoffinds - 1)
        selectNodeFromFullPath(findstr(findstrindex))
      Else
        MsgBox("Finished Searching", MsgBoxStyle.Information, "Search")
        prevSTR = ""
      End If
    Else
      findstrindex += 1
      If findstrindex > UBound(findstr) Then
        MsgBox("Finished Searching", MsgBoxStyle.Information, "Search")
        ' Clearing the remembered text makes the next click start the search over from the first
        ' match.
        prevSTR = ""
      Else
        If Not IsNothing(findstr(findstrindex)) Then selectNodeFromFullPath(findstr(findstrindex))
      End If
    End If
  End Sub
  Private Sub selectNodeFromFullPath(ByVal nodePath As String)
    ' Splits a FullPath such as "A\Smith" into the letter key and the client key; both keys were
    ' set when the tree was built.
    Dim parentNode As TreeNode = BatchTVW.Nodes(BatchTVW.Nodes.IndexOfKey(nodePath.Split("\"c)(0)))
    parentNode = parentNode.Nodes(parentNode.Nodes.IndexOfKey(nodePath.Split("\"c)(1)))
    BatchTVW.SelectedNode = parentNode
  End Sub
  Private Sub SearchTXT_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SearchTXT.KeyDown
    If e.KeyCode = Keys.Enter Then SearchBTN.PerformClick()
  End Sub

  Private Sub ChangeBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeBTN.Click
    If BatchLVW.SelectedItems.Count = 0 Then
      MsgBox("Please select a client to change.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Select Client")
      Exit Sub
    End If
    ChangeType()
  End Sub

  Private Sub ChangeType()
    ' Costs use the same table as ScanBTN_Click: type 0 costs 1, types 1 and 2 cost 2, and type 3
    ' costs 3.
    Dim oldTokens, newTokens As Integer
    Dim jtype As Long
    'get the current job type
    jtype = Val(BatchLVW.SelectedItems(0).SubItems(3).Text)
    Select Case jtype
      Case 0
        oldTokens = 1
      Case 1
        oldTokens = 2
      Case 2
        oldTokens = 2
      Case 3
        oldTokens = 3
    End Select

    ' The dialog starts from the current type, and getJobType is read after it closes.
    Dim jt As New GWBatchJobType(jtype)
    jt.ShowDialog()
    jtype = jt.getJobType
    jt.Dispose()

    'now convert the new job type to tokens
    Select Case jtype
      Case 0
        newTokens = 1
      Case 1
        newTokens = 2
      Case 2
        newTokens = 2
      Case 3
        newTokens = 3
    End Select
    ' Adjusts the total by the difference. Example: changing type 0 to type 3 removes 1 and adds
    ' 3, so the needed count rises by 2.
    TokensNeededLBL.Text = (Val(TokensNeededLBL.Text) - oldTokens + newTokens).ToString
    Dim sLV As ListViewItem = BatchLVW.SelectedItems(0)
    Select Case jtype
      Case 0
        BatchLVW.SelectedItems(0).SubItems(1).Text = "ORGANIZE"
      Case 1
        BatchLVW.SelectedItems(0).SubItems(1).Text = "ORGANIZE_TRADES"
      Case 2
        BatchLVW.SelectedItems(0).SubItems(1).Text = "POPULATE"
      Case 3
        BatchLVW.SelectedItems(0).SubItems(1).Text = "POPULATE_TRADES"
    End Select
    ' Columns 3 and 4 must be updated together, because the upload and Remove handlers read them.
    BatchLVW.SelectedItems(0).SubItems(3).Text = jtype.ToString
    BatchLVW.SelectedItems(0).SubItems(4).Text = newTokens.ToString
  End Sub

End Class
