''' <summary>
''' Shows the client names passed in as a list, lets the user pick one or create a new portal, and
''' hands the outcome back through sResult. Picking a client also resets the .ddmpsp marker files in
''' the folder of the node selected in DDM.DdmTree1. Closing without a choice leaves "\DONTCALL\" in
''' sResult.
''' </summary>
Public Class PortalClientList

    ''' <summary>
    ''' Holds the chosen client name, the create dialog's result, or "\DONTCALL\" when the user
    ''' cancels or closes the form another way; read it after the form closes.
    ''' </summary>
    Public sResult As String

    Public Sub New(ByVal clientList As String())

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If IsNothing(clientList) = False Then
            ' A null list leaves the view empty; names are added in the given order, duplicates
            ' included.
            For Each sName As String In clientList
                FolderLVW.Items.Add(sName)
            Next
        End If
    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        sResult = "\DONTCALL\"
        Me.Close()
    End Sub

    Private Sub SelectBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectBTN.Click
        ' Exactly one selected item is required; with none selected the message box appears and
        ' the form stays open.
        If FolderLVW.SelectedItems.Count = 1 Then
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
    ''' Deletes every .ddmpsp file in the selected node's client folders path. If the chosen portal
    ''' differs from the tree's current client folder, it then writes one small placeholder named
    ''' after the portal, so choosing Acme leaves only Acme.ddmpsp.
    ''' </summary>
    Private Sub StorePortalName(ByVal portalName As String)
        If portalName = DDM.DdmTree1.selectedClientFolder Then
            'same client - remove any file that has a link to this client
            Try
                Dim sPath As String = DDM.DdmTree1.GetClientFoldersPathFromNode(DDM.DdmTree1.SelectedNode)
                ' Kill raises an error when no file matches the wildcard, so a folder with no
                ' marker yet is not a failure here.
                Kill(IO.Path.Combine(sPath, "*.ddmpsp"))
            Catch ex As Exception : End Try
        Else
            'not the same client...
            Try
                Dim sPath As String = DDM.DdmTree1.GetClientFoldersPathFromNode(DDM.DdmTree1.SelectedNode)
                Kill(IO.Path.Combine(sPath, "*.ddmpsp"))
            Catch ex As Exception : End Try

            Dim sFN As String = IO.Path.Combine(DDM.DdmTree1.GetClientFoldersPathFromNode(DDM.DdmTree1.SelectedNode), portalName & ".ddmpsp")
            Using sw As New IO.StreamWriter(sFN)
                sw.Write("buffer")
            End Using
        End If
    End Sub

    Private Sub CreateBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateBTN.Click
        Dim sf As New CreateClientPortal(DDM.DdmTree1.selectedClientFolder)
        sf.ShowDialog()
        ' The create dialog's result is passed through unchanged.
        sResult = sf.getResult
        Me.Close()
    End Sub

    Private Sub PortalClientList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' An unset (Nothing) string also compares equal to "" in VB, so any close without a
        ' result, including the window's close box, yields the sentinel.
        If sResult = "" Then sResult = "\DONTCALL\"
    End Sub
End Class
