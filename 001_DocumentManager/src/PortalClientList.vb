''' <summary>
''' Lists a client's portal folders. The caller reads sResult after the dialog closes, and
''' "\DONTCALL\" there means no folder was chosen.
''' </summary>
Public Class PortalClientList
    Public sResult As String

    Public Sub New(ByVal clientList() As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        If Not IsNothing(clientList) Then
            For Each folder As String In clientList
                FolderLVW.Items.Add(folder)
            Next
        End If
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        sResult = "\DONTCALL\"
        Me.Close()
    End Sub

    Private Sub SelectBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectBTN.Click
        ' MultiSelect is off, so a count of 1 is the only valid selection and 0 shows the message.
        If FolderLVW.SelectedItems.Count = 1 Then
            'add the portal name into DdmTree.SelectedNode folder.ddmpsp file
            StorePortalName(FolderLVW.SelectedItems(0).Text)
            sResult = FolderLVW.SelectedItems(0).Text
            Me.Close()
        Else
            MsgBox("Please select a client.", MsgBoxStyle.Critical, "Select Client")
        End If
    End Sub

    Private Sub FolderLVW_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderLVW.DoubleClick
        SelectBTN.PerformClick()
    End Sub
    ''' <summary>
    ''' Removes every .ddmpsp marker in the selected node's client folder. A new marker named after
    ''' portalName is written only when portalName differs from selectedClientFolder.
    ''' </summary>
    Private Sub StorePortalName(ByVal portalName As String)
        If portalName = DDM.DdmTree1.selectedClientFolder Then
            'same client, delete portal.ddmpsp file in folder.ddmp
            Try
                ' Kill throws when no file matches the pattern, so an already-empty folder is
                ' ignored here.
                Kill(IO.Path.Combine(DDM.DdmTree1.GetClientFoldersPathFromNode(DDM.DdmTree1.SelectedNode), "*.ddmpsp"))
            Catch ex As Exception
            End Try
        Else
            'different client then angle type, delete portal.ddmpsp file in old folder.ddmp and
            'create new one in new folder.ddmp with portalName portal name
            Try
                Kill(IO.Path.Combine(DDM.DdmTree1.GetClientFoldersPathFromNode(DDM.DdmTree1.SelectedNode), "*.ddmpsp"))
            Catch ex As Exception
            End Try
            Dim str As String = IO.Path.Combine(DDM.DdmTree1.GetClientFoldersPathFromNode(DDM.DdmTree1.SelectedNode), portalName & ".ddmpsp")

            ' Only the file name carries the portal name. The "buffer" content is never read here.
            Using sw As New IO.StreamWriter(str)
                sw.Write("buffer")
            End Using

        End If
    End Sub
    Private Sub CreateBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateBTN.Click
        Dim t As CreateClientPortal = New CreateClientPortal(DDM.DdmTree1.selectedClientFolder)
        t.ShowDialog()
        ' A blank result is replaced with "\DONTCALL\" by FormClosing.
        sResult = t.getResult
        Me.Close()
    End Sub

    Private Sub PortalClientList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing by Esc or the title bar leaves sResult blank. The caller gets the same value as
        ' Cancel.
        If sResult = "" Then
            sResult = "\DONTCALL\"
        End If
    End Sub
End Class
