''' <summary>
''' After "save for all preparers" in the schedule setup: lists each preparer and whether the
''' schedule was written to their .dsh file.
''' </summary>
Public Class PrepListDisplayFromSave
    Inherits Form

    Friend WithEvents PrepLV As New ListView
    Friend WithEvents OKBTN As New Button

    Public Sub New()
        Text = "Preparer Schedules Saved"
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        ClientSize = New Size(360, 300)
        PrepLV.View = View.Details
        PrepLV.FullRowSelect = True
        PrepLV.Location = New Point(12, 12)
        PrepLV.Size = New Size(336, 240)
        PrepLV.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        OKBTN.Text = "OK"
        OKBTN.DialogResult = DialogResult.OK
        OKBTN.Location = New Point(273, 265)
        OKBTN.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Controls.AddRange({PrepLV, OKBTN})
        AcceptButton = OKBTN
    End Sub

    Public Overloads Function ShowDialog(ByVal preps As List(Of PrepFileList), ByVal saveType As FrmScheduleSetup.SaveType) As DialogResult
        Dim lvw As New ListViewComparer
        lvw.ListViewMakeColumnHeaders(PrepLV, "Preparer", HorizontalAlignment.Left, "Schedule", HorizontalAlignment.Left)
        PrepLV.Items.Clear()
        For Each prep In preps
            ' Without schedules only those that had no file are written; otherwise everyone's is.
            Dim written = saveType = FrmScheduleSetup.SaveType.SaveAllPreps OrElse Not prep.PrepFileExist
            lvw.ListViewMakeRow(PrepLV, prep.Prep, If(written, "saved", "kept (already had one)"))
        Next
        Return MyBase.ShowDialog()
    End Function
End Class
