' Implements a form for archiving clients: the user ticks top-level client nodes copied from a
' caller's tree, and a BackgroundWorker copies each ticked client's folders to an export path. The
' worker decodes each node's Name and passes it to the external EDMMGR function to get that path.
' It then walks the client's subtree, creating one folder per node and copying files from the
' folder held in each node's Tag. Progress events untick finished clients and update the label.
' CLOSEBTN's caption doubles as the mode flag for closing the form or cancelling the run.
Imports System.IO
Imports System.ComponentModel

Public Class FENMEDEX
    'Establish variables
    Dim cancelFlag As Boolean
    ''' <summary>
    ''' Number of ticked clients when the run starts; used as the "of" figure in every progress
    ''' message.
    ''' </summary>
    Dim totalFolders As Long
    ''' <summary>
    ''' Count of clients started so far; written by the worker and read by the completion handler.
    ''' </summary>
    Dim currentFolder As Long
    Private Declare Function EDMMGR Lib "..\FT\EDMMGR.DLL" Alias _
    "EDMMGR" (ByVal idNum As String) As String 'Declaration statement

    'Cancel process procedure when button is clicked
    Private Sub CLOSEBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CLOSEBTN.Click
        ' The caption is set to "&Cancel" while a run is active and back to "&Close" when it ends,
        ' so it picks between closing and cancelling.
        If CLOSEBTN.Text.ToUpper = "&CLOSE" Then
            Me.Close()
        Else
            ' Cancellation is only requested; DoWork checks it after finishing the current client.
            bkWorker.CancelAsync()
        End If
    End Sub

    'Start Bk worker when OK button is clicked, if at least one node is checked
    Private Sub OKBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBTN.Click
        Dim clientCount As Long = 0
        For Each tn As TreeNode In ClientTVW.Nodes
            If tn.Checked Then
                clientCount += 1
            End If
        Next
        If clientCount = 0 Then
            MsgBox("Please select at least one client to be archived.", MsgBoxStyle.Critical, "No Client Selected")
            Exit Sub
        End If

        ProgressLBL.Text = ""
        CLOSEBTN.Text = "&Cancel"

        cancelFlag = False
        ' Recounted so progress shows, for example, "1 of: 3" when three clients are ticked.
        totalFolders = 0
        Dim sFlag As Boolean = True
        For Each tn As TreeNode In ClientTVW.Nodes
            If Not tn.Checked Then
                sFlag = False
            Else
                totalFolders = totalFolders + 1
            End If
        Next

        ' Guards against a second start while a run is active.
        If Not bkWorker.IsBusy Then
            bkWorker.RunWorkerAsync(totalFolders)
        Else
            MsgBox("Process is currently running.", MsgBoxStyle.Information, "Archive")
        End If
    End Sub

    'See if silent mode has been entered
    Private Sub FENMEDEX_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Command.ToUpper = "SILENT" Then
        End If
    End Sub

    'Select all procedure
    Private Sub SelAllBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelAllBTN.Click
        For Each tn As TreeNode In ClientTVW.Nodes
            tn.Checked = True
        Next
    End Sub

    'Unselect all procedure
    Private Sub UnselAllBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnselAllBTN.Click
        For Each tn As TreeNode In ClientTVW.Nodes
            tn.Checked = False
        Next
    End Sub

    'Initialize process and show nodes
    Public Sub New(ByVal ddmNodes As TreeNodeCollection)

        ' This call is required by the windows form designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        For Each tn As TreeNode In ddmNodes
            ' The GENERAL node is skipped in any letter case, and only top-level nodes are looked
            ' at; each clone brings its child nodes, Name and Tag with it.
            If Not tn.Text.ToUpper = "GENERAL" Then
                Dim ntn As TreeNode = tn.Clone
                ClientTVW.Nodes.Add(ntn)
            End If
        Next
        ' Together with the BeforeExpand handler, this keeps the list flat so only clients can be
        ' ticked.
        ClientTVW.ShowPlusMinus = False
        ' With a single client there is nothing to choose, so it is ticked in advance.
        If ClientTVW.Nodes.Count = 1 Then
            ClientTVW.Nodes.Item(0).Checked = True
        End If
    End Sub
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    'Create DDMArchive Folder
    'and export all folders checked
    Private Sub bkWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bkWorker.DoWork
        currentFolder = 0
        For Each tn As TreeNode In ClientTVW.Nodes
            If tn.Checked Then
                currentFolder += 1
                ' Passing the node as UserState lets the UI-thread handler show its text and
                ' untick it.
                bkWorker.ReportProgress(currentFolder, tn)
                Dim eSSN As String = decryptSSN(tn.Name)
                ' The external function returns either an export root or the literal "No Path";
                ' any other text is used as a directory.
                Dim extPath As String = EDMMGR(eSSN)
                ' The client is only exported when the library returns a real path.
                If tn.Nodes.Count > 0 And Not extPath = "No Path" Then
                    ' Child folders are exported first, and then the client's own Tag folder is
                    ' copied into the root.
                    RecursiveDDMExport(tn, extPath)
                End If
                If Not extPath = "No Path" Then DDMFileExport(tn.Tag, extPath)
                ' Checked only between clients, so a cancel lets the current client finish.
                If bkWorker.CancellationPending Then
                    e.Cancel = True
                    Exit For
                End If
            End If
        Next
    End Sub

    'Show progress through process
    Private Sub bkWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bkWorker.ProgressChanged
        ProgressLBL.Text = "Archiving: " + e.ProgressPercentage.ToString _
                            + " of: " _
                            + totalFolders.ToString _
                            + vbNewLine _
                            + "Current folder: " _
                            + e.UserState.text
        ' Unticking finished clients means that after a cancel, pressing OK again goes on with
        ' only the remaining ones.
        e.UserState.Checked = False
    End Sub

    'Show completed status or cancel status
    Private Sub bkWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bkWorker.RunWorkerCompleted
        If e.Cancelled Then
            ' After a cancel, currentFolder counts the client that was in progress, since it
            ' finished before the check.
            ProgressLBL.Text = "Archiving: " + currentFolder.ToString _
                                + " of: " _
                                + totalFolders.ToString _
                                + vbNewLine _
                                + "Process Canceled"
        ElseIf e.Error IsNot Nothing Then
            ProgressLBL.Text = "Archiving: " + currentFolder.ToString _
                                + " of: " _
                                + totalFolders.ToString _
                                + vbNewLine _
                                + "Process Failed: " + e.Error.Message
        Else
            ProgressLBL.Text = "Archiving: " + currentFolder.ToString _
                               + " of: " _
                               + totalFolders.ToString _
                               + vbNewLine _
                               + "Process Complete"
        End If
        Me.WindowState = FormWindowState.Normal
        ' Restores the caption so the button closes the form again.
        CLOSEBTN.Text = "&Close"
    End Sub


    'Decrypt SSN of client
    Public Shared Function decryptSSN(ByVal encSSN As String) As String
        ' Reverses the characters, reads the result as hexadecimal, subtracts 235 and pads to nine
        ' digits. For example, "B0E" becomes "E0B", which is 3595; 3595 minus 235 is 3360, giving
        ' "000003360".
        Dim sn As Char() = encSSN.ToCharArray()
        Array.Reverse(sn)
        Dim rev_encSSN As New String(sn)
        Dim clean_ssn As String = (Val("&H" + rev_encSSN) - 235).ToString("000000000")
        Return clean_ssn
    End Function

    'Recall procedure to create DDMArchive folders
    Private Sub RecursiveDDMExport(ByVal tn As TreeNode, ByVal extPath As String)
        ' A failure to create the folder is ignored, and the export goes on.
        If Not My.Computer.FileSystem.DirectoryExists(extPath) Then
            Try
                My.Computer.FileSystem.CreateDirectory(extPath)
            Catch ex As Exception
            End Try
        End If
        For Each n As TreeNode In tn.Nodes
            ' The child's folder is created before its own files are copied in, and then the walk
            ' goes deeper.
            Call RecursiveDDMExport(n, Path.Combine(extPath, n.Text))
            Call DDMFileExport(n.Tag, Path.Combine(extPath, n.Text))
        Next
    End Sub

    'Export files into folders
    Private Sub DDMFileExport(ByVal intPath As String, ByVal extPath As String)
        ' Tag folders that do not exist are skipped without error.
        If My.Computer.FileSystem.DirectoryExists(intPath) Then
            For Each fileName In My.Computer.FileSystem.GetFiles(intPath)
                Dim fs As String = Path.Combine(extPath, Path.GetFileName(fileName))
                Dim intFileDate As Date = My.Computer.FileSystem.GetFileInfo(fileName).LastWriteTime
                If My.Computer.FileSystem.FileExists(fs) Then
                    Dim extFileDate As Date = My.Computer.FileSystem.GetFileInfo(fs).LastWriteTime
                    ' A file with the same name and the same last-write time is treated as already
                    ' archived.
                    If Not intFileDate = extFileDate Then
                        Dim ci As Long = 1
                        Dim uqName As String = fs
                        While My.Computer.FileSystem.FileExists(uqName)
                            extFileDate = My.Computer.FileSystem.GetFileInfo(uqName).LastWriteTime
                            If intFileDate = extFileDate Then
                                Exit While
                            Else
                                ' Each name is built from the original name, so the tries run
                                ' report(1).pdf, report(2).pdf and so on, not report(1)(2).pdf.
                                uqName = Path.Combine(extPath, Path.GetFileNameWithoutExtension(fs)) + "(" + ci.ToString + ")" + Path.GetExtension(fs)
                                ci = ci + 1
                            End If
                        End While
                        ' If the loop stopped on a copy with the same timestamp, the dates now
                        ' match and nothing is copied. If it stopped on a free name, extFileDate
                        ' still holds the last differing date, so the file is copied under uqName.
                        If Not intFileDate = extFileDate Then
                            My.Computer.FileSystem.CopyFile(fileName, uqName)
                        End If
                    End If
                Else
                    My.Computer.FileSystem.CopyFile(fileName, fs)
                End If
            Next
        Else
            'No files to export
        End If
    End Sub

    'Help file
    Private Sub HLPBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HLPBTN.Click
        ' The path is relative to the working directory, and the topic id is fixed.
        Help.ShowHelp(Me, "..\Help\DaltaNia.CHM", HelpNavigator.TopicId, "11440")
    End Sub

    'Prevents nodes from being expanded
    Private Sub ClientTVW_BeforeExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles ClientTVW.BeforeExpand
        ' Cancelling every expand keeps child folders hidden.
        e.Cancel = True
    End Sub
End Class
