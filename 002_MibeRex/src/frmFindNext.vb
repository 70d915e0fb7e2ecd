' Lets the user pick one free time slot from a list, five at a time, and returns the chosen slot's
' ItemCount. ShowDialog stores the list and resets the paging position. setTimeSlots then fills
' five radio buttons from the unoccupied entries, starting at that position. The Next and Previous
' buttons move the position by five and refill. After OK, the checked radio button's Tag is read
' back as the result.
Imports System.Text

Public Class frmFindNext
    Private ToolTip1 As New ToolTip()
    Private myItems As List(Of PreparerTimeSlots)
    Private iStart As Integer
    ''' <summary>
    ''' The 1-based position, counted among unoccupied slots only, of the first slot on the current
    ''' page. It is 0 before the first fill, and setTimeSlots turns it into 1 once a full page has
    ''' been shown.
    ''' </summary>
    Private iRealStartCount As Integer
    Private iRealEndCount As Integer
    ''' <summary>
    ''' Shadows the base ShowDialog. It returns the selected slot's ItemCount converted to
    ''' DialogResult, or DialogResult.None when the form is not closed with OK.
    ''' </summary>
    Public Shadows Function ShowDialog(ByVal items As List(Of PreparerTimeSlots), ByVal sPrepName As String) As DialogResult
        myItems = items
        Me.GroupBox1.Text = "Select A Time Slot For: " & sPrepName

        ToolTip1.SetToolTip(btnNext, "Show the next 5 available time slots.")
        ToolTip1.SetToolTip(btnPrev, "Show the previous 5 available time slots.")
        ToolTip1.IsBalloon = True
        ToolTip1.ToolTipIcon = ToolTipIcon.Info
        ToolTip1.UseAnimation = True

        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        ' Zero counters make the first fill begin at the first unoccupied slot.
        iRealStartCount = 0
        iRealEndCount = 0
        iStart = 1
        setTimeSlots()


        If MyBase.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Dim RES As Integer = 0
            ' Exit For leaves only the radio-button loop, so if several group boxes hold a checked
            ' button, the last one found sets RES.
            For Each gbox As GroupBox In Me.Controls.OfType(Of GroupBox)()
                For Each rb As RadioButton In gbox.Controls.OfType(Of RadioButton)()
                    If rb.Checked Then
                        RES = rb.Tag
                        Exit For
                    End If
                Next
            Next
            Return RES
        Else
            Return Windows.Forms.DialogResult.None
        End If

    End Function

    Private Sub setTimeSlots()
        Dim nCnt As Integer = 1
        Dim iCnt As Integer = 1

        Dim sDisp As New StringBuilder
        If myItems.Count > 0 Then
            'First, clear all values.
            rbTimeSlot1.Visible = False
            rbTimeSlot2.Visible = False
            rbTimeSlot3.Visible = False
            rbTimeSlot4.Visible = False
            rbTimeSlot5.Visible = False

            For Each ps As PreparerTimeSlots In myItems
                If ps.Occupied = False Then
                    ' iCnt numbers each unoccupied slot from 1. Slots numbered below
                    ' iRealStartCount belong to earlier pages and are skipped, so a start of 0 or
                    ' 1 both begin at the first free slot.
                    If iCnt < iRealStartCount Then
                        iCnt += 1
                        Continue For
                    End If

                    iCnt += 1

                    sDisp.Append(ps.StartTime.ToShortDateString)
                    sDisp.Append(" From ")
                    sDisp.Append(ps.StartTime.ToShortTimeString())
                    sDisp.Append(" To ")
                    sDisp.Append(ps.Endtime.ToShortTimeString())

                    Select Case nCnt
                        Case 1
                            rbTimeSlot1.Text = sDisp.ToString
                            rbTimeSlot1.Visible = True
                            rbTimeSlot1.Tag = ps.ItemCount
                            ' Each refill selects the first shown slot, so OK has a checked button
                            ' whenever at least one slot is visible.
                            rbTimeSlot1.Checked = True
                        Case 2
                            rbTimeSlot2.Text = sDisp.ToString
                            rbTimeSlot2.Visible = True
                            rbTimeSlot2.Tag = ps.ItemCount
                        Case 3
                            rbTimeSlot3.Text = sDisp.ToString
                            rbTimeSlot3.Visible = True
                            rbTimeSlot3.Tag = ps.ItemCount
                        Case 4
                            rbTimeSlot4.Text = sDisp.ToString
                            rbTimeSlot4.Visible = True
                            rbTimeSlot4.Tag = ps.ItemCount
                        Case 5
                            rbTimeSlot5.Text = sDisp.ToString
                            rbTimeSlot5.Visible = True
                            rbTimeSlot5.Tag = ps.ItemCount
                    End Select
                    nCnt += 1
                    sDisp.Length = 0
                    ' After five buttons are filled, the page is recorded. For example, the first
                    ' page ends with iCnt 6, giving iRealStartCount 1 and iRealEndCount 6. A
                    ' shorter page never reaches this, so iRealStartCount keeps the value Next
                    ' gave it.
                    If nCnt >= 6 Then
                        iRealStartCount = iCnt - 5
                        iRealEndCount = iCnt
                        Exit For

                    End If
                End If


            Next
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' Pages forward only while a free slot exists at the new start. With 12 free slots, start
        ' 1 moves to 6 (6 ≤ 12), then to 11 (11 ≤ 12), which shows slots 11 and 12. From 11, 16 >
        ' 12, so the message appears.
        If iRealStartCount + 5 <= myItems.Where(Function(p) p.Occupied = False).Count() Then
            iRealStartCount = iRealStartCount + 5
            setTimeSlots()
        Else
            MsgBox("No more time slots")
        End If
    End Sub

    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click

        ' A start of 1 (or 0 after a short first page) means the first page is showing. From 6 or
        ' higher, stepping back 5 lands on the previous page's first slot.
        If iRealStartCount > 5 Then
            iRealStartCount = iRealStartCount - 5
            setTimeSlots()
        Else
            MsgBox("You are at the start of the time slot list.")
        End If

    End Sub
End Class
