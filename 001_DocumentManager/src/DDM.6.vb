' Handles the document manager form's menu and toolbar actions. It merges two PDFs, starts a
' feeder scan, opens the portal upload and download dialogs, opens the web portal login page,
' reads a fixed-width tax setup file into path and account fields, and starts outside helper
' programs. Most list-based actions read the file path from column 5 of the first selected list
' item. Actions that may add or change files show a modal dialog and then reload the list with
' ShowFiles for the folder of the tree's selected node. Several menu items only call PerformClick
' on another item, so that item's handler and its selection check do the work.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports DocumentManager.PortalService
Imports Ionic.Zip

Partial Public Class DDM
    Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Tells the upload and download dialogs which flow to run; Login is used here only to build an
   ''' UploadToPortal whose GetAccountNumber is read.
   ''' </summary>
   Public Enum PortalCalledBy
      Login = 0
      UploadClient = 1
      DownloadClient = 2
      DownloadPublic = 3
      DownloadPrivate = 4
      UploadPrivate = 5
      UploadPublic = 6
   End Enum

   ''' <summary>
   ''' Passed to TypePassword.hasPassword; only PDF is used in this code.
   ''' </summary>
   Public Enum FileType
      PDF = 1
      DOC = 2
      XLS = 3
   End Enum

   ''' <summary>
   ''' Returns 0 when either file is encrypted or the merge fails, 1 when merged in the given order,
   ''' and 2 when merged with the second file first. The output is named after the file placed
   ''' first, with its extension replaced by "2.PDF"; for example "C:\c\Return.pdf" becomes
   ''' "C:\c\Return2.PDF".
   ''' </summary>
   Private Function PDFMergeFiles(ByVal firstPDF As String, ByVal secondPDF As String) As Integer
      Dim outFirst As String
      Dim outSecond As String

      Dim insertResult As Integer

      Dim swap As Integer = 0

      Dim PDFEncryptGuid As New DebenuPDFLibraryDLL1011.PDFLibrary(Path.Combine(Application.StartupPath, "QuickPDF10.dll"))
      Dim License As Long = PDFEncryptGuid.UnlockKey(LicenseKey)

      ' Or does not short-circuit, so both files are always checked before the refusal is shown.
      If TypePassword.hasPassword(firstPDF, FileType.PDF) Or TypePassword.hasPassword(secondPDF, FileType.PDF) Then
         MsgBox("Encrypted files cannot be merged.", MsgBoxStyle.Exclamation, "Invalid Selection")
         Return 0
      End If

      ' The file that has bookmarks goes first. If the first file has an outline the order stays.
      ' If not, the second file is loaded, and if it has one the two are swapped. If neither has
      ' one, the given order is kept.
      PDFEncryptGuid.LoadFromFile(firstPDF, "")
      If PDFEncryptGuid.OutlineCount() > 0 Then
         outFirst = firstPDF
         outSecond = secondPDF

      Else
         PDFEncryptGuid.LoadFromFile(secondPDF, "")
         If PDFEncryptGuid.OutlineCount() > 0 Then
            outFirst = secondPDF
            outSecond = firstPDF
            swap = 1
         Else
            outFirst = firstPDF
            outSecond = secondPDF
         End If
      End If

      insertResult = PDFEncryptGuid.MergeFiles(outFirst, outSecond, outFirst.Replace(Path.GetExtension(outFirst), "2.PDF"))

      ' MergeFiles returns 0 on failure; the library's LastErrorCode is shown so the cause can be
      ' looked up.
      If insertResult = 0 Then
         MsgBox("An error occured during Merge Files.  Error: " & PDFEncryptGuid.LastErrorCode.ToString(), MsgBoxStyle.Exclamation, "Invalid Selection")
      End If

      ' Reporting 2 tells the caller that the output file is named after the second argument
      ' rather than the first.
      If insertResult = 1 And swap = 1 Then
         insertResult = 2
      End If

      Return insertResult

   End Function

   ''' <summary>
   ''' Opens Scan in mode 3 on the first selected file and reloads the list after the dialog closes.
   ''' Unless the dialog was cancelled, it logs "Document Scanned" to the .dat file beside the
   ''' document. For example, "D:\Smith\1040.pdf" is logged to "D:\Smith\1040.dat".
   ''' </summary>
   Private Sub UseDocumentFeederToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseDocumentFeederToolStripMenuItem2.Click
      If DdmListView1.SelectedItems.Count = 0 Then
         MsgBox("Please select at least one document.", MsgBoxStyle.Exclamation, "Invalid Selection")
         Exit Sub
      End If

      Dim scan As New Scan(3, DdmListView1.SelectedItems(0).SubItems(5).Text)
      scan.ShowDialog()

      DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))

      If scan.DialogResult <> Windows.Forms.DialogResult.Cancel Then
         AddDatInfo(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace(Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat"), 0, "Document Scanned")

      End If
   End Sub

   ''' <summary>
   ''' Forwards to the client upload item, so that handler's empty-selection check and dialog are
   ''' used.
   ''' </summary>
   Private Sub UploadToPortalToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadToPortalTSMI.Click
      Me.ClientUploadTSMI.PerformClick()
   End Sub

   ''' <summary>
   ''' Gets the account number through an UploadToPortal in Login mode, then asks the portal service
   ''' for the domain name. If the call or the XML parse throws, the message is shown and nothing
   ''' opens.
   ''' </summary>
   Private Sub GoToWebPortalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      Dim accountNumber As Integer

      Dim parm As UploadToPortal = New UploadToPortal(PortalCalledBy.Login)
      accountNumber = parm.GetAccountNumber()


      Dim portal As PortalServiceSoapClient = New PortalServiceSoapClient

      Dim strB As String = ""
      Dim dataB As String = "Authenticate, DomainName"
      Dim expXML As PortalXML

      Try

         strB = portal.ServiceEntry(dataB, accountNumber, "", "", "")
         expXML = New PortalXML(strB)


      Catch ex As Exception
         MsgBox(ex.Message)
         Exit Sub
      End Try

      ' The service answers "/NONE/" when the account number has no portal domain; the account
      ' number is then shown in BadAccountMessage.
      If expXML.DomainName = "/NONE/" Then
         Dim noAccts As BadAccountMessage = New BadAccountMessage(accountNumber.ToString)
         noAccts.ShowDialog()
      Else
         If portalLogin = "" Then
            Process.Start("http://" & expXML.DomainName.Trim & ".secureFilePro.com/portal/login.aspx")
         Else
            Process.Start("https://" & expXML.DomainName.Trim & ".secureFilePro.com/portal/login.aspx?un=" & portalLogin)
         End If
      End If
   End Sub


   ''' <summary>
   ''' Refuses an empty selection, then opens the upload dialog in public mode; the dialog itself
   ''' reads the selection.
   ''' </summary>
   Private Sub PublicUploadTSMI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      If DdmListView1.SelectedItems.Count = 0 Then
         MsgBox("Please select at least one document.", MsgBoxStyle.Exclamation, "Invalid Selection")
         Exit Sub
      End If

      Dim parm As UploadToPortal = New UploadToPortal(PortalCalledBy.UploadPublic)
      parm.ShowDialog()
   End Sub

   Private Sub PrivateUploadTSMI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      If DdmListView1.SelectedItems.Count = 0 Then
         MsgBox("Please select at least one document.", MsgBoxStyle.Exclamation, "Invalid Selection")
         Exit Sub
      End If

      Dim parm As UploadToPortal = New UploadToPortal(PortalCalledBy.UploadPrivate)
      parm.ShowDialog()
   End Sub


   ''' <summary>
   ''' The list is reloaded after the dialog closes so that downloaded files appear in the current
   ''' folder view.
   ''' </summary>
   Private Sub PublicDownloadTSMI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      Dim parm As DownloadFromPortal = New DownloadFromPortal(PortalCalledBy.DownloadPublic)
      parm.ShowDialog()

      DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))

   End Sub

   Private Sub PrivateDownloadTSMI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      Dim parm As DownloadFromPortal = New DownloadFromPortal(PortalCalledBy.DownloadPrivate)
      parm.ShowDialog()


      DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))

   End Sub

   ''' <summary>
   ''' Menu forwarding: the public upload item's handler runs, with its selection check.
   ''' </summary>
   Private Sub UploadToPublicPortalTSMI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadToPublicPortalTSMI.Click
      Me.PublicUploadTSMI.PerformClick()
   End Sub

   Private Sub UploadToPrivatePortalTSMI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadToPrivatePortalTSMI.Click
      Me.PrivateUploadTSMI.PerformClick()
   End Sub

   ''' <summary>
   ''' Runs the Copy to CD item's own handler.
   ''' </summary>
   Private Sub CopyToCDToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToCDToolStripMenuItem1.Click
      CopyToCDToolStripMenuItem.PerformClick()
   End Sub

   ''' <summary>
   ''' Count &lt; 1 is the same empty-selection test as = 0 in the other upload handlers.
   ''' </summary>
   Private Sub ClientUploadTSMI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClientUploadTSMI.Click
      If DdmListView1.SelectedItems.Count < 1 Then
         MsgBox("Please select at least one document.", MsgBoxStyle.Exclamation, "Invalid Selection")
         Exit Sub
      End If

      Dim parm As UploadToPortal = New UploadToPortal(PortalCalledBy.UploadClient)
      parm.ShowDialog()
   End Sub

   ''' <summary>
   ''' After a client download the list is reloaded from the tree's selected node so new files show
   ''' at once.
   ''' </summary>
   Private Sub ClientDownloadTSMI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClientDownloadTSMI.Click
      Dim parm As DownloadFromPortal = New DownloadFromPortal(PortalCalledBy.DownloadClient)
      parm.ShowDialog()

      DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))

   End Sub

   Private Sub PublicUploadTSMI_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PublicUploadTSMI.Click
      If DdmListView1.SelectedItems.Count = 0 Then
         MsgBox("Please select at least one document.", MsgBoxStyle.Exclamation, "Invalid Selection")
         Exit Sub
      End If

      Dim parm As UploadToPortal = New UploadToPortal(PortalCalledBy.UploadPublic)
      parm.ShowDialog()
   End Sub

   Private Sub PublicDownloadTSMI_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PublicDownloadTSMI.Click
      Dim parm As DownloadFromPortal = New DownloadFromPortal(PortalCalledBy.DownloadPublic)
      parm.ShowDialog()

      DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))

   End Sub

   Private Sub PrivateUploadTSMI_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrivateUploadTSMI.Click
      If DdmListView1.SelectedItems.Count = 0 Then
         MsgBox("Please select at least one document.", MsgBoxStyle.Exclamation, "Invalid Selection")
         Exit Sub
      End If

      Dim parm As UploadToPortal = New UploadToPortal(PortalCalledBy.UploadPrivate)
      parm.ShowDialog()
   End Sub

   Private Sub PrivateDownloadTSMI_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrivateDownloadTSMI.Click
      Dim parm As DownloadFromPortal = New DownloadFromPortal(PortalCalledBy.DownloadPrivate)
      parm.ShowDialog()

      DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))

   End Sub

   ''' <summary>
   ''' Same lookup as the handler above. The page is opened through xdg-open on Linux, detected by
   ''' "/" as the path separator, and passed directly to Process.Start elsewhere.
   ''' </summary>
   Private Sub GoToWebPortalToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoToWebPortalToolStripMenuItem.Click
      Dim accountNumber As Integer
      Dim parm As UploadToPortal = New UploadToPortal(PortalCalledBy.Login)
      accountNumber = parm.GetAccountNumber()

      Dim portal As PortalServiceSoapClient = New PortalServiceSoapClient

      Dim strB As String = ""
      Dim dataB As String = "Authenticate, DomainName"
      Dim expXML As PortalXML

      Try

         strB = portal.ServiceEntry(dataB, accountNumber, "", "", "")
         expXML = New PortalXML(strB)


      Catch ex As Exception
         MsgBox(ex.Message)
         Exit Sub
      End Try

      ' "/NONE/" marks an account with no portal domain, so no page is opened.
      If expXML.DomainName = "/NONE/" Then
         Dim noAccts As BadAccountMessage = New BadAccountMessage(accountNumber.ToString)
         noAccts.ShowDialog()
      Else
         ' With no stored login, the plain login page opens. Otherwise the user name is passed in
         ' the query string.
         ' Mono hands no address to a browser itself; on Linux the desktop's opener (xdg-open) does.
         Dim opener As String = If(Path.DirectorySeparatorChar = "/"c, "xdg-open", Nothing)
         If portalLogin = "" Then
            If opener Is Nothing Then Process.Start("http://" & expXML.DomainName.Trim & ".secureFilePro.com/portal/login.aspx") Else Process.Start(opener, "http://" & expXML.DomainName.Trim & ".secureFilePro.com/portal/login.aspx")

         Else
            If opener Is Nothing Then Process.Start("https://" & expXML.DomainName.Trim & ".secureFilePro.com/portal/login.aspx?un=" & portalLogin) Else Process.Start(opener, "https://" & expXML.DomainName.Trim & ".secureFilePro.com/portal/login.aspx?un=" & portalLogin)
         End If

      End If
   End Sub

   ''' <summary>
   ''' Reads the setup file as one fixed-width record and slices each field at fixed character
   ''' offsets. Backslashes become the platform separator, and a path that starts with "\" gets the
   ''' drive root of exeDir prepended. The text must hold at least 4254 characters (offset 4239 plus
   ''' 15), or Substring throws ArgumentOutOfRangeException.
   ''' </summary>
   Public Sub ReadTaxSetupFile(ByVal taxsetupPath As String)

      Dim setupFile As StreamReader = FileIO.FileSystem.OpenTextFileReader(taxsetupPath)

      Dim TSText As String = setupFile.ReadToEnd
      setupFile.Close()

      ' The first 256 characters hold the data path. When it contains "#", a trailing "\" and then
      ' any trailing "#" are removed; for example "C:\DATA#\" becomes "C:\DATA".
      pdataPath = TSText.Substring(0, 256).Trim.Replace("\"c, Path.DirectorySeparatorChar)
      If pdataPath.Contains("#") Then
         pdataPath = pdataPath.TrimEnd("\").TrimEnd("#")
      End If
      ' Rooting example: with exeDir "C:\Prog\bin" the root is "C:\", trimmed to "C:", so "\DATA"
      ' becomes "C:\DATA".
      If pdataPath.StartsWith("\") Then pdataPath = Path.GetPathRoot(exeDir).TrimEnd("\") & pdataPath

      ' Characters 1224-1225 hold a drive, followed by the last two digits of TAXYEAR. For
      ' example, "C:" gives "C:\BELRITEC14\DBF\". A blank drive gives a leading "\", which the next
      ' line roots.
      pdbfPath = (TSText.Substring(1224, 2).Trim & "\BELRITEC" & TAXYEAR.Substring(2) & "\DBF\").Replace("\"c, Path.DirectorySeparatorChar)
      If pdbfPath.StartsWith("\") Then pdbfPath = Path.GetPathRoot(exeDir).TrimEnd("\") & pdbfPath

      ' One character at 3846 is converted with CBool: "0" gives False and a nonzero digit gives
      ' True. A blank or non-numeric character makes CBool throw InvalidCastException.
      pIntOrExt = CBool(TSText.Substring(3846, 1).Trim)
      ' The 66 characters after that flag hold the external path, rooted like the other paths.
      pExtPath = TSText.Substring(3847, 66).Trim.Replace("\"c, Path.DirectorySeparatorChar)
      If pExtPath.StartsWith("\") Then pExtPath = Path.GetPathRoot(exeDir).TrimEnd("\") & pExtPath

      ' Ten characters at 1226, right after the two-character drive field, are read into acctNum.
      acctNum = TSText.Substring(1226, 10).Trim

      BBSPass = TSText.Substring(4239, 15).Trim

   End Sub

   ''' <summary>
   ''' Opens the batch dialog modally; the list is not reloaded afterwards.
   ''' </summary>
   Private Sub BatchUploadToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BatchUploadToolStripMenuItem.Click
      Dim gruntBatch As DorteMexBatch = New DorteMexBatch
      gruntBatch.ShowDialog()

   End Sub

   ''' <summary>
   ''' The status screen can change files, so the list is reloaded once it closes.
   ''' </summary>
   Private Sub StatusScreenToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusScreenToolStripMenuItem.Click
      Dim gruntStatus As DortemexStatus = New DortemexStatus
      gruntStatus.ShowDialog()

      DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
   End Sub

   ''' <summary>
   ''' The button's text names the next action, so "Show" shows the tree and switches the text to
   ''' "Hide".
   ''' </summary>
   Private Sub ShowHideBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowHideBTN.Click
      If ShowHideBTN.Text = "Show" Then
         ShowHideBTN.Text = "Hide"
         DdmTree1.ShowHide(True)
      Else
         ShowHideBTN.Text = "Show"
         DdmTree1.ShowHide(False)
      End If
   End Sub

   Private Sub TSB_DorteMex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSB_DorteMex.Click

      ' The client folder comes from GetClientFolderFromPath applied to the selected node's path.
      ' Example: dataPath "C:\D\" is passed as "C:\D\\", which the receiving program reads as
      ' C:\D\.
      Dim cmdLine As String
      ' Six quoted arguments are built, with an empty string first. The client folder is derived
      ' from the node selected in the tree.
      ' A path's trailing "\" would escape its closing quote (Mono refuses the line: "Unfinished quote"):
      ' doubled, it reads as one "\".
      cmdLine = """"" """ & dataPath & If(dataPath.EndsWith("\"), "\", "") & """ """ & dbfPath & If(dbfPath.EndsWith("\"), "\", "") & """ """ & preparerName & """ """ _
                & DdmTree1.GetClientFolderFromPath(DdmTree1.getPathFromNode(DdmTree1.SelectedNode)) & """ ""GW"""
      ' Path.Combine: Mono takes "out\DorteMex.exe" for a file of the folder above, where DorteMex's assemblies are not.
      Process.Start(Path.Combine(exeDir, "DorteMex.exe"), cmdLine)


   End Sub

   ''' <summary>
   ''' Opens the archiver without blocking, owned by this form, and hands it the tree's live node
   ''' collection rather than a list of paths.
   ''' </summary>
   Private Sub ARCHIVERBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ARCHIVERBTN.Click
      Dim arch As FENMEDEX.FENMEDEX = New FENMEDEX.FENMEDEX(DdmTree1.Nodes)
      arch.Show(Me)

   End Sub

   ''' <summary>
   ''' Forces the shown state, leaving the button and tree as if "Show" had just been clicked.
   ''' </summary>
   Private Sub RefreshBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshBTN.Click
      ShowHideBTN.Text = "Hide"
      DdmTree1.ShowHide(True)
   End Sub

   ''' <summary>
   ''' Exactly one file must be selected, and its path must end in ".PDF" in any case, since ToUpper
   ''' is applied before the test.
   ''' </summary>
   Private Sub TSB_Sign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSB_Sign.Click
      If DdmListView1.SelectedItems.Count <> 1 Then
         MsgBox("This procedure can only be performed on one document at a time.  Please select a single file.", MsgBoxStyle.Exclamation, "Sign Document")
         Exit Sub
      End If

      If Not DdmListView1.SelectedItems.Item(0).SubItems(5).Text.ToUpper.EndsWith(".PDF") Then
         MsgBox("Only PDF files can have an electronic signature.  Please select a PDF file.", MsgBoxStyle.Exclamation, "Sign Document")
         Exit Sub
      End If

      Dim PDFPath As String = DdmListView1.SelectedItems.Item(0).SubItems(5).Text

      ' The PDF path is passed in quotes, followed by "||".
      Process.Start(Path.Combine(Application.StartupPath, "WelraRio.exe"), """" & PDFPath & "||""")
   End Sub

   ''' <summary>
   ''' Opens the help video in the default browser, through xdg-open when the path separator is "/".
   ''' </summary>
   Private Sub PrintingReturnsToDDMToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PrintingReturnsToDDMToolStripMenuItem.Click
      ' Mono hands no address to a browser itself; on Linux the desktop's opener (xdg-open) does.
      If Path.DirectorySeparatorChar = "/"c Then
         Process.Start("xdg-open", "https://vimeo.com/80366139")
      Else
         Process.Start("https://vimeo.com/80366139")
      End If
   End Sub
End Class
