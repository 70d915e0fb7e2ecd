Imports System.Text
Imports Ionic.Zip
Public Class DorteMexBatch

    ''' <summary>
    ''' Win32 INI reader: it copies the value of a key in a section of an INI file into the
    ''' StringBuilder, up to nSize characters, or copies the default when the key is missing. Load
    ''' reuses one 512-character buffer for every read.
    ''' </summary>
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, _
            ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, _
            ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Root folder of the client tree. It is set when the form is shown and is always the data path
    ''' followed by "Clients\".
    ''' </summary>
    Dim datapath As String
    ''' <summary>
    ''' Service credentials returned by the authorization call in Load. GetTokens and the upload
    ''' dialog use them, so Load must succeed before either can work.
    ''' </summary>
    Dim login As String
    Dim pw As String

    ''' <summary>
    ''' Closing with jobs still in the list asks first, because listed scans have not been uploaded.
    ''' "No" is the default button.
    ''' </summary>
    Private Sub CancelBTN_Click(sender As System.Object, e As System.EventArgs) Handles CancelBTN.Click

        If BatchLVW.Items.Count > 0 Then
            Dim Response As MsgBoxResult = MsgBox("Jobs have not been sent.  Are you sure you want to leave this screen?", MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, "Unsent Jobs")
            If Response = MsgBoxResult.No Then Exit Sub
        End If

        Close()
    End Sub

    Private Sub DorteMexBatch_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Dim DuplexSetting As New StringBuilder(512)
        Dim DirectDuplex As String = "0"
        ' Reads the INI duplex setting with "0" as its default. That result then becomes the
        ' default for the registry read below, so the registry value wins whenever it exists.
        GetPrivateProfileString("Belritec Document Manager", "Duplex", DirectDuplex, DuplexSetting, DuplexSetting.Capacity, DDM.exeDir & "\DMSSetup.INI")

        ' checks the registry for last used setting
        Dim duplexValue As String = CType(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\Belritec DDM\Scanners", "Duplex", DuplexSetting.ToString), String)
        ' Registry.GetValue returns Nothing when the key itself is absent. In that case duplex is
        ' off; otherwise any trimmed value other than "0" turns it on.
        If IsNothing(duplexValue) Then
            DuplexCHK.Checked = False
        Else
            If duplexValue.Trim <> "0" Then DuplexCHK.Checked = True Else DuplexCHK.Checked = False
        End If

        'get login information
        Dim Acct As String = ""
        Dim AcctNum As String
        ' The account number and the password come from a second INI file through the same buffer.
        ' An empty value is kept as an empty string.
        GetPrivateProfileString("PatchManager", "ACCT", Acct, DuplexSetting, DuplexSetting.Capacity, DDM.exeDir & "\PtchMgr12.INI")
        If DuplexSetting.ToString.Trim = "" Then AcctNum = "" Else AcctNum = DuplexSetting.ToString.Trim

        Acct = ""
        GetPrivateProfileString("PatchManager", "PWD", Acct, DuplexSetting, DuplexSetting.Capacity, DDM.exeDir & "\PtchMgr12.INI")
        Dim pass1 As String
        If DuplexSetting.ToString.Trim = "" Then pass1 = "" Else pass1 = Encode(DuplexSetting.ToString.Trim)
        ' The account must be present and convert to a nonzero number, so "abc" (Val gives 0) is
        ' rejected just like an empty value.
        If pass1 = "" Or AcctNum = "" Or Val(AcctNum) = 0 Then
            MsgBox("Missing login information.  Please go to Setup>Options and enter a valid account number and password.", MsgBoxStyle.Exclamation, "Login Error")
            Close()
            Exit Sub
        End If
        Dim auth As GWAuthorize.WsOutput
        ' The password read from the INI is passed through Encode once above and once here before
        ' it is sent to the authorization service. Any exception is treated as a connection
        ' failure and closes the form.
        Try
            Dim authServ As New GWAuthorize.DorteMexAuthorizeServiceClient
            Dim pw As String = Encode(pass1)
            auth = authServ.GetGWAuthData(Val(AcctNum), pw, "XML")
        Catch ex As Exception
            MsgBox("An error occured.  Unable to connect to DorteMex Authorization server.  Please check your netowrk connection and any security software that may be preventing communication.", MsgBoxStyle.Exclamation, "Login Error")
            Close()
            Exit Sub
        End Try
        ' A status code of 0 means success. Only then are the service user and password stored in
        ' the form fields. Any other code shows the server's message and closes the form.
        If auth.Status.Code = 0 Then
            login = auth.GWAuthData.UserID
            pw = auth.GWAuthData.Password
        Else
            MsgBox("An error occured.  " & auth.Status.Message & "  If you have setup your account with DorteMex at support.vendor.example, please go to Setup>Options and verify your account number and password.", MsgBoxStyle.Exclamation, "Login Error")
            Close()
            Exit Sub
        End If

        ' The token counts need the credentials that were just stored, so this must run last.
        GetTokens()

    End Sub

    Private Sub DorteMexBatch_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
        ' load treeview with folders
        datapath = DDM.dataPath.TrimEnd("\") & "\" & "Clients\"

        Dim tmpNode As Windows.Forms.TreeNode
        Dim tmpDirInfo As System.IO.DirectoryInfo, tmpSubDirInfo As System.IO.DirectoryInfo
        Dim tmpSubsubDirInfo As System.IO.DirectoryInfo
        Dim tmpDirectories() As System.IO.DirectoryInfo
        BatchTVW.BeginUpdate()
        BatchTVW.Nodes.Clear()
        ' Builds a two-level tree. The top level holds only one-character folders under Clients,
        ' such as "A", shown with image 0. The second level holds their client subfolders, shown
        ' with image 1. Each node's key equals its text so that selectNodeFromFullPath can find it
        ' by IndexOfKey.
        If My.Computer.FileSystem.DirectoryExists(datapath) Then
            tmpDirInfo = New System.IO.DirectoryInfo(datapath)
            Try
                ' If the folder listing fails, the tree is left empty. EndUpdate is still called
                ' so that drawing resumes.
                tmpDirectories = tmpDirInfo.GetDirectories()

            Catch excpt As System.Exception
                BatchTVW.EndUpdate()
                Exit Sub
            End Try

            For Each tmpSubDirInfo In tmpDirectories
                If tmpSubDirInfo.Name.Length = 1 Then
                    tmpNode = New Windows.Forms.TreeNode(tmpSubDirInfo.Name)
                    tmpNode.Name = tmpSubDirInfo.Name
                    BatchTVW.Nodes.Add(tmpNode)
                    For Each tmpSubsubDirInfo In tmpSubDirInfo.GetDirectories
                        tmpNode.Nodes.Add(tmpSubsubDirInfo.Name, tmpSubsubDirInfo.Name, 1, 1)
                    Next
                End If

            Next
        End If
        BatchTVW.EndUpdate()
    End Sub

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim imageLst As New ImageList
        ' Image index 0 (drawer) is the default for letter nodes, and index 1 (folder) is given
        ' explicitly to client nodes.
        With imageLst.Images
            .Add(My.Resources.DRAWER_16x16)
            .Add(My.Resources.FOLDER_16x16)
        End With

        ' Assign the ImageLists to the TreeViews
        BatchTVW.ImageList = imageLst
        BatchTVW.Sorted = True
    End Sub

    Private Sub ScanBTN_Click(sender As System.Object, e As System.EventArgs) Handles ScanBTN.Click
        ' check selected directory
        If IsNothing(BatchTVW.SelectedNode) Then
            MsgBox("Please select a client folder.", MsgBoxStyle.Critical, "Select Folder")
            Exit Sub
        End If

        ' Only level-1 nodes are client folders; a letter node at level 0 is rejected.
        If BatchTVW.SelectedNode.Level <> 1 Then
            MsgBox("Please select a client folder.", MsgBoxStyle.Critical, "Select Folder")
            Exit Sub
        End If

        ' check if allready added
        For Each lvi As ListViewItem In BatchLVW.Items
            If BatchTVW.SelectedNode.Text = lvi.Text Then
                MsgBox("A job for this client already exists.  Please remove it before attempting to re-add it.", MsgBoxStyle.Critical, "Already Exists")
                Exit Sub
            End If
        Next

        'check number of tokens needed against available
        Dim type As Integer
        Dim tokensForNow As String
        ' The two checkboxes choose the job type and its token cost: neither gives type 0 at 1
        ' token, trades only gives type 1 at 2 tokens, populate only gives type 2 at 2 tokens, and
        ' both give type 3 at 3 tokens.
        If PopulateCHK.Checked Then
            If TradesCHK.Checked Then
                type = 3
                tokensForNow = "3"
            Else
                type = 2
                tokensForNow = "2"
            End If
        Else
            If TradesCHK.Checked Then
                type = 1
                tokensForNow = "2"
            Else
                type = 0
                tokensForNow = "1"
            End If
        End If
        ' The new job's cost plus the tokens already needed by queued jobs must not exceed the
        ' available balance. For example, with 5 available and 4 needed, adding a populate job (2)
        ' gives 6 > 5 and is refused.
        If Val(tokensForNow) + Val(TokensNeededLBL.Text) > Val(TokensAvailableLBL.Text) Then
            MsgBox("There are not enough tokens available to complete add this job.", MsgBoxStyle.Critical, "Insufficient Tokens")
            Exit Sub
        End If

        ' add item to listview
        Dim clientName As String = BatchTVW.SelectedNode.Text
        Dim sPath As String = BuildScanPath(BatchTVW.SelectedNode.FullPath)
        If sPath = "ERROR" Then Exit Sub
        ' An existing scan is moved aside so the new scan always lands at gwScan.pdf. If
        ' gwScan.pdf and gwScan(1).pdf both exist, the old file becomes gwScan(2).pdf.
        If My.Computer.FileSystem.FileExists(sPath) Then
            Dim i As Long = 1
            While My.Computer.FileSystem.FileExists(sPath.Replace("gwScan", "gwScan(" & i.ToString & ")"))
                i += 1
            End While
            Rename(sPath, sPath.Replace("gwScan", "gwScan(" & i.ToString & ")"))
        End If
        ' Converting a checked Boolean to Integer in VB gives -1, so duplex is -1 when checked and
        ' 0 otherwise.
        Dim duplex As Long = CType(DuplexCHK.Checked, Integer)
        Dim thisScan As New Scan
        Dim rtn As Long = thisScan.StartScan(1, sPath, duplex)
        ' A return of -1 from the scan aborts the add, so no list row is created and no tokens are
        ' counted.
        If rtn = -1 Then
            Exit Sub
        End If
        ScanBTN.Focus()
        ' Row layout used elsewhere: column 0 is the client, 1 is the job label, 2 is the scan
        ' path, 3 is the type number and 4 is the token cost at the time of adding.
        Dim item As ListViewItem = BatchLVW.Items.Add(clientName)
        Select Case type
            Case 0
                item.SubItems.Add("ORGANIZE")
            Case 1
                item.SubItems.Add("ORGANIZE_TRADES")
            Case 2
                item.SubItems.Add("POPULATE")
            Case 3
                item.SubItems.Add("POPULATE_TRADES")
        End Select
        item.SubItems.Add(sPath)
        item.SubItems.Add(type.ToString)
        item.SubItems.Add(tokensForNow)

        ' change number of tokens
        TokensNeededLBL.Text = (Val(TokensNeededLBL.Text) + Val(tokensForNow)).ToString

    End Sub

    Private Sub UploadBTN_Click(sender As System.Object, e As System.EventArgs) Handles UploadBTN.Click
        If BatchLVW.Items.Count = 0 Then
            MsgBox("You must first scan in documents to be uploaded.", MsgBoxStyle.Critical, "Nothing To Upload")
            Exit Sub
        End If
        Dim oneLine As String
        Dim dataToPass As String
        Dim passCount As Long = 0
        ' For each queued job, the scanned PDF is zipped alone into gwtosend.zip beside it,
        ' replacing any older zip. Then one record is added to the upload string.
        For Each lvi As ListViewItem In BatchLVW.Items

            Dim tmpJobType As Long
            ' Maps the stored type to the code sent with the job: 0 gives 1, 1 and 2 give 2, and 3
            ' gives 3. This matches the token cost of each type.
            Select Case Val(lvi.SubItems(3).Text)
                Case 0
                    tmpJobType = 1
                Case 1
                    tmpJobType = 2
                Case 2
                    tmpJobType = 2
                Case 3
                    tmpJobType = 3
            End Select

            Dim scanPath As String = lvi.SubItems(2).Text
            scanPath = scanPath.Replace("\gwScan.pdf", "")
            Dim filepath As String = scanPath & "\gwtosend.zip"
            If My.Computer.FileSystem.FileExists(filepath) Then Kill(filepath)
            Using zip = New ZipFile()
                zip.AddFile(lvi.SubItems(2).Text, "")
                zip.Save(filepath)
            End Using
            ' Makes the folder relative to the data path, compared in upper case, so the record
            ' carries a path like "CLIENTS\A\ACME\TAX\..." and not the full local path.
            scanPath = scanPath.ToUpper.Replace(DDM.dataPath.ToUpper.TrimEnd("\") & "\", "")
            ' Record layout is client|relative folder|type|zip path|code| followed by " <".
            ' Records are concatenated, and the final "<" is trimmed after the loop.
            oneLine = lvi.Text & "|" & scanPath & "|" & lvi.SubItems(3).Text & "|" & filepath & "|" & tmpJobType.ToString & "| <"
            dataToPass += oneLine
            passCount += 1
        Next
        dataToPass = dataToPass.TrimEnd("<")
        Dim uploads As New GWUpload(dataToPass, login, pw)
        uploads.ShowDialog()
        ' The dialog reports the client names that were uploaded. Those rows are removed by a
        ' case-insensitive name match, and unsent rows stay in the list.
        If Not IsNothing(uploads.uploaded) Then
            For Each upld As String In uploads.uploaded
                For Each lvi As ListViewItem In BatchLVW.Items
                    If lvi.Text.ToUpper = upld.ToUpper Then lvi.Remove()
                Next
            Next
        End If
        uploads.Dispose()
    End Sub

    ''' <summary>
    ''' The passed tree path, such as "A\ACME", becomes Clients\A\ACME\Tax\&lt;tax
    ''' year&gt;\&lt;service folder&gt; under the data path. Each segment is created in turn when it
    ''' is missing. Callers test for the "ERROR" return to stop.
    ''' </summary>
    Public Function BuildScanPath(passedPath As String) As String
        Dim clientFolder As String = "Clients\"
        Dim clientCode As String = passedPath
        Dim taxYear As String = DDM.TAXYEAR


        Dim clientPath As String = clientFolder & clientCode.TrimEnd("\") & "\" & "Tax" & "\" & taxYear & "\" & "DorteMex"
        If Not My.Computer.FileSystem.DirectoryExists(DDM.dataPath.TrimEnd("\") & "\" & clientPath) Then
            Try
                Dim newPath As String = DDM.dataPath.TrimEnd("\") & "\"
                For Each itm As String In Split(clientPath, "\")
                    newPath += itm
                    If Not My.Computer.FileSystem.DirectoryExists(newPath) Then MkDir(newPath)
                    newPath += "\"
                Next
            Catch ex As Exception
                MsgBox(ex.Message)
                Return "ERROR"
            End Try
        End If
        Return DDM.dataPath.TrimEnd("\") & "\" & clientPath & "\" & "gwScan.pdf"
    End Function

    ''' <summary>
    ''' Fills the token labels from the service using the stored credentials. Used is spent plus
    ''' on-hold, for example 3 spent and 2 on hold shows 5. On a connection failure or a service
    ''' error, the labels keep their old values.
    ''' </summary>
    Private Sub GetTokens()
        Dim ws As New DorteMex.DorteMex.PrimaryServicesClient()
        ws.ClientCredentials.UserName.UserName = login
        ws.ClientCredentials.UserName.Password = pw

        Dim tokens As DorteMex.DorteMex.tokenInventoryRsp
        Try
            tokens = ws.getTokenInfo
        Catch ex As Exception
            MsgBox("Unable to connect to DorteMex server.", MsgBoxStyle.Critical, "Connection Error")
            Exit Sub
        End Try

        If tokens.error Then MsgBox(tokens.errorDetails) : Exit Sub

        Dim inv As DorteMex.DorteMex.tokenInventory = tokens.tokenInventory
        TokensAvailableLBL.Text = inv.balance.ToString
        TokensTotalLBL.Text = inv.bought.ToString
        TokensUsedLBL.Text = (inv.spent + inv.onHold).ToString

    End Sub
    ''' <summary>
    ''' Each byte above 32 is XORed with its 1-based position, and spaces and control bytes are left
    ''' as they are. For example, "AB" gives 65 xor 1 = 64 and 66 xor 2 = 64, which is "@@".
    ''' Non-ASCII characters are turned into '?' by the ASCII encoding.
    ''' </summary>
    Public Function Encode(ByVal TmpVar As String) As String
        Dim Buffer() As Byte = System.Text.ASCIIEncoding.ASCII.GetBytes(TmpVar)
        For Byte1 As Integer = 0 To Buffer.Length - 1
            If (Buffer(Byte1) > 32) Then Buffer(Byte1) = Buffer(Byte1) Xor (Byte1 + 1)
        Next
        Return System.Text.ASCIIEncoding.ASCII.GetString(Buffer)
    End Function

    Private Sub RemoveBTN_Click(sender As System.Object, e As System.EventArgs) Handles RemoveBTN.Click
        If BatchLVW.SelectedItems.Count = 0 Then
            MsgBox("Please select a client to remove.", MsgBoxStyle.Critical, "Select Client")
            Exit Sub
        End If

        ' Subtracts the token cost stored in column 4 of the selected row.
        TokensNeededLBL.Text = (Val(TokensNeededLBL.Text) - Val(BatchLVW.SelectedItems(0).SubItems(4).Text)).ToString
        BatchLVW.SelectedItems(0).Remove()

    End Sub

    Private Sub BatchLVW_DoubleClick(sender As Object, e As System.EventArgs) Handles BatchLVW.DoubleClick
        ' handles double click to allow changing type of job
        If BatchLVW.SelectedItems.Count > 0 Then
            ChangeType()
        End If

    End Sub

    Private Sub SearchBTN_Click(sender As System.Object, e As System.EventArgs) Handles SearchBTN.Click

        ' load and check count
        Static searchjobs(100) As String
        Dim foundCount As Long = 0
        Static currJob As Long = 0
        Static lastSearch As String
        If IsNothing(SearchTXT.Text) Then Exit Sub
        ' if we are on a different search then reset
        If lastSearch <> SearchTXT.Text Then
            ReDim searchjobs(1000)
            currJob = 0
            lastSearch = SearchTXT.Text
            ' create new search array
            For Each lvl1 As TreeNode In BatchTVW.Nodes
                For Each lvl2 As TreeNode In lvl1.Nodes
                    ' Matches are case-insensitive substrings of client names, found only at the
                    ' second tree level. The array grows by 1000 when full and is trimmed to the
                    ' number of matches, so UBound marks the last match.
                    If InStr(lvl2.Text.ToUpper, lastSearch.ToUpper) <> 0 Then
                        If foundCount = UBound(searchjobs) Then ReDim Preserve searchjobs(UBound(searchjobs) + 1000)
                        searchjobs(foundCount) = lvl2.FullPath
                        foundCount += 1
                    End If
                Next
            Next
            If foundCount > 0 Then
                ReDim Preserve searchjobs(foundCount - 1)
                selectNodeFromFullPath(searchjobs(currJob))
            Else
                MsgBox("Finished Searching", MsgBoxStyle.Information, "Search")
                ' Clearing lastSearch makes the next click with the same text start over from the
                ' first match.
                lastSearch = ""
            End If
        Else
            currJob += 1
            ' After the last match, a message is shown and the search resets, so a further click
            ' restarts it.
            If currJob > UBound(searchjobs) Then
                MsgBox("Finished Searching", MsgBoxStyle.Information, "Search")
                lastSearch = ""
            Else
                If IsNothing(searchjobs(currJob)) Then Exit Sub
                selectNodeFromFullPath(searchjobs(currJob))
            End If
        End If

    End Sub

    ''' <summary>
    ''' The path "A\ACME" is split into the letter-node key "A" and the client key "ACME", and each
    ''' is resolved by IndexOfKey. This works only for exactly two-level paths.
    ''' </summary>
    Private Sub selectNodeFromFullPath(ByVal nodePath As String)
        ' step down node path and select the last part - these searches are limited to level 2
        BatchTVW.SelectedNode = BatchTVW.Nodes(BatchTVW.Nodes.IndexOfKey(nodePath.Split("\")(0))).Nodes(BatchTVW.Nodes(BatchTVW.Nodes.IndexOfKey(nodePath.Split("\")(0))).Nodes.IndexOfKey(nodePath.Split("\")(1)))

    End Sub

    Private Sub SearchTXT_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles SearchTXT.KeyDown
        ' Enter in the search box acts as the search button, so repeated Enter presses step
        ' through the matches.
        If e.KeyCode = Keys.Enter Then
            SearchBTN.PerformClick()
        End If
    End Sub

    Private Sub ChangeBTN_Click(sender As System.Object, e As System.EventArgs) Handles ChangeBTN.Click
        If BatchLVW.SelectedItems.Count = 0 Then
            MsgBox("Please select a client to change.", MsgBoxStyle.Critical, "Select Client")
            Exit Sub
        End If

        ChangeType()
    End Sub

    ''' <summary>
    ''' Looks up the token cost of the row's current type, lets the user pick a new type in a
    ''' dialog, and then adjusts the needed total by new minus old. Changing ORGANIZE (1) to
    ''' POPULATE_TRADES (3) adds 2. A type outside 0–3 counts as 0 tokens and leaves the label
    ''' unchanged.
    ''' </summary>
    Private Sub ChangeType()

        Dim typeChange As Long = Val(BatchLVW.SelectedItems(0).SubItems(3).Text)
        Dim oldTypeNeed As Integer
        Select Case typeChange
            Case 0 To 3
                Select Case typeChange
                    Case 0
                        oldTypeNeed = 1
                    Case 1
                        oldTypeNeed = 2
                    Case 2
                        oldTypeNeed = 2
                    Case 3
                        oldTypeNeed = 3
                End Select
        End Select

        Dim jobTypeForm As New GWBatchJobType(typeChange)
        jobTypeForm.ShowDialog()
        typeChange = jobTypeForm.getJobType
        jobTypeForm.Dispose()
        Dim newTypeNeed As Integer
        Select Case typeChange
            Case 0 To 3
                Select Case typeChange
                    Case 0
                        newTypeNeed = 1
                    Case 1
                        newTypeNeed = 2
                    Case 2
                        newTypeNeed = 2
                    Case 3
                        newTypeNeed = 3
                End Select
        End Select

        ' Applied before the row is relabelled. The selected row's type number in column 3 is then
        ' overwritten so that upload uses the new type.
        TokensNeededLBL.Text = (Val(TokensNeededLBL.Text) - oldTypeNeed + newTypeNeed).ToString

        With BatchLVW.SelectedItems(0)
            Select Case typeChange
                Case 0 To 3
                    Select Case typeChange
                        Case 0
                            BatchLVW.SelectedItems(0).SubItems(1).Text = "ORGANIZE"
                        Case 1
                            BatchLVW.SelectedItems(0).SubItems(1).Text = "ORGANIZE_TRADES"
                        Case 2
                            BatchLVW.SelectedItems(0).SubItems(1).Text = "POPULATE"
                        Case 3
                            BatchLVW.SelectedItems(0).SubItems(1).Text = "POPULATE_TRADES"
                    End Select
            End Select
            BatchLVW.SelectedItems(0).SubItems(3).Text = typeChange.ToString
        End With
    End Sub

End Class
