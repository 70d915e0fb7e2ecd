' A dialog for choosing a daily, weekly or monthly repeat pattern for a calendar appointment. The
' constructor fills its controls from the appointment date, start time and the item's recurrence
' fields, and keeps the originals. OK builds a new CalendarItem and checks it.
' SaveAppointment.CreateRecurList expands it into dates, and a verification dialog must accept it
' before it goes into returnItem. Cancel hands back the original item, and Remove hands back one
' with blank recurrence fields. The bOnLoad flag stops the end-date checks from running while
' code, not the user, sets the picker.
Imports System.Windows.Forms.Calendar

Public Class RecurrenceScreen

    Private apptWindow As ApptDetail
    ''' <summary>
    ''' Read by the caller after the form closes. It holds the original item after Cancel or Escape,
    ''' the new pattern after OK, and a blanked item after Remove; any other way of closing leaves
    ''' its earlier value.
    ''' </summary>
    Public returnItem As CalendarItem
    Private ApptCalItem As CalendarItem
    ''' <summary>
    ''' Built in the constructor from the appointment's date and the start picker's time. It is the
    ''' lowest allowed end date, and one year later is the highest.
    ''' </summary>
    Public ApptStartDate As Date
    Private PrepName As String = ""

    Private origCalItem As CalendarItem
    ''' <summary>
    ''' The end-picker value at the end of the constructor, put back whenever the user picks an end
    ''' date out of range.
    ''' </summary>
    Private origDate As Date

    ''' <summary>
    ''' True while code itself assigns EndDateDTP, so EndDateDTP_ValueChanged skips its range
    ''' checks.
    ''' </summary>
    Private bOnLoad As Boolean = False

    ''' <summary>
    ''' Each day is its own power of two, so any set of days adds up to one weekDays integer. For
    ''' example, Monday, Wednesday and Friday give 2 + 8 + 32 = 42, and EveryDay is 127.
    ''' </summary>
    Private Const Sunday As Integer = 1
    Private Const Monday As Integer = 2
    Private Const Tuesday As Integer = 4
    Private Const Wednesday As Integer = 8
    Private Const Thursday As Integer = 16
    Private Const Friday As Integer = 32
    Private Const Saturday As Integer = 64
    Private Const WeekendDays As Integer = Sunday + Saturday
    Private Const WorkDays As Integer = Monday + Tuesday + Wednesday + Thursday + Friday
    Private Const EveryDay As Integer = WorkDays + WeekendDays

    ''' <summary>
    ''' Each recurrence radio button shows only its own options pane and hides the other two.
    ''' </summary>
    Private Sub DailyRDO_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DailyRDO.CheckedChanged
        If DailyRDO.Checked = True Then
            MonthlyPane.Visible = False
            WeeklyPane.Visible = False
            DailyPane.Visible = True
        End If
    End Sub

    Private Sub WeeklyRDO_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WeeklyRDO.CheckedChanged
        If WeeklyRDO.Checked = True Then
            MonthlyPane.Visible = False
            ' The weekly pane is moved to a fixed spot each time it is shown.
            WeeklyPane.Left = 74
            WeeklyPane.Top = 16
            WeeklyPane.Visible = True
            DailyPane.Visible = False
        End If
    End Sub

    Private Sub MonthlyRDO_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonthlyRDO.CheckedChanged
        If MonthlyRDO.Checked = True Then
            DailyPane.Visible = False
            WeeklyPane.Visible = False
            MonthlyPane.Visible = True
            ' Keeps the monthly pane drawn above any sibling pane it overlaps.
            MonthlyPane.BringToFront()
        End If
    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        ' The item given to the constructor is passed back unchanged.
        returnItem = origCalItem
        Me.Close()
    End Sub

    Private Sub OKBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBTN.Click
        ' Only the recurrence fields of this fresh item are filled in; the caller reads them from
        ' returnItem.
        Dim myItem As New CalendarItem(Form1.Calendar1)

        ' The picker's handler has already held this between ApptStartDate and one year later.
        myItem.recurrenceEnd = EndDateDTP.Value

        If DailyRDO.Checked = True Then
            myItem.recurrenceType = "D"
        ElseIf WeeklyRDO.Checked = True Then
            myItem.recurrenceType = "W"
        ElseIf MonthlyRDO.Checked = True Then
            myItem.recurrenceType = "M"
        End If

        ' An existing non-blank GUID is kept so the series stays the same one; a Nothing or
        ' whitespace GUID gets a new GUID.
        If origCalItem.recurrenceGUID IsNot Nothing Then
            If origCalItem.recurrenceGUID.Trim <> "" Then
                myItem.recurrenceGUID = origCalItem.recurrenceGUID
            Else
                myItem.recurrenceGUID = Guid.NewGuid.ToString
            End If
        Else
            myItem.recurrenceGUID = Guid.NewGuid.ToString
        End If

        ' Daily adds each checked day's flag, so Tuesday and Thursday add 4 + 16 = 20. Weekly
        ' stores nothing more. Monthly stores 0 for a fixed day of the month, or the combo index
        ' plus one, so the third entry (index 2) gives 3.
        Select Case myItem.recurrenceType
            Case "D"
                If SundayCHK.Checked = True Then
                    myItem.weekDays = myItem.weekDays + Sunday
                End If
                If MondayCHK.Checked = True Then
                    myItem.weekDays = myItem.weekDays + Monday
                End If
                If TuesdayCHK.Checked = True Then
                    myItem.weekDays = myItem.weekDays + Tuesday
                End If
                If WednesdayCHK.Checked = True Then
                    myItem.weekDays = myItem.weekDays + Wednesday
                End If
                If ThursdayCHK.Checked = True Then
                    myItem.weekDays = myItem.weekDays + Thursday
                End If
                If FridayCHK.Checked = True Then
                    myItem.weekDays = myItem.weekDays + Friday
                End If
                If SaturdayCHK.Checked = True Then
                    myItem.weekDays = myItem.weekDays + Saturday
                End If
            Case "W"
            Case "M"
                If DayOfMonthRDO.Checked = True Then
                    myItem.weekOfMonth = 0
                End If
                If WeekOfMonthRDO.Checked = True Then
                    myItem.weekOfMonth = WeekOfMonthNumberCMB.SelectedIndex + 1
                End If
        End Select


        ' In daily mode, at least one day must be checked. The message box offers only OK, so this
        ' always returns with the form still open.
        Dim mybDaily As Boolean = False
        If DailyRDO.Checked = True Then
            If SundayCHK.Checked = True Then
                mybDaily = True
            End If
            If MondayCHK.Checked = True Then
                mybDaily = True
            End If
            If TuesdayCHK.Checked = True Then
                mybDaily = True
            End If
            If WednesdayCHK.Checked = True Then
                mybDaily = True
            End If
            If ThursdayCHK.Checked = True Then
                mybDaily = True
            End If
            If FridayCHK.Checked = True Then
                mybDaily = True
            End If
            If SaturdayCHK.Checked = True Then
                mybDaily = True
            End If
            If mybDaily = False Then
                If MsgBoxResult.Ok = MsgBox("You must have at least one day of the week selected.", vbQuestion, "MibeRex") Then
                    Exit Sub
                End If
            End If
        End If

        ' CreateRecurList expands the pattern from the start date. Nothing, or fewer than two
        ' dates, means nothing repeats, and the user stays on this form to change the entry.
        Dim recurList As New List(Of Date)
        Dim myStartDate As Date = apptstartdate
        Dim mySave As New SaveAppointment
        recurList = mySave.CreateRecurList(myItem, myStartDate, True)
        If IsNothing(recurList) = True Then
            If MsgBoxResult.Ok = MsgBox("No recurrence detected.  Please check your entry and try again.", vbQuestion, "MibeRex") Then
                Exit Sub
            End If
        ElseIf recurList.Count < 2 Then
            If MsgBoxResult.Ok = MsgBox("No recurrence detected.  Please check your entry and try again.", vbQuestion, "MibeRex") Then
                Exit Sub
            End If
        End If


        ' The verification dialog shows the expanded dates. Any result above zero marks the
        ' parent's SaveAppointment to change all occurrences; zero clears that mark and keeps this
        ' form open.
        Dim myResult As DialogResult = RecurrenceScreenVerify.ShowDialog(myItem, PrepName, myStartDate, False, recurList)
        If myResult > 0 Then
            apptWindow.oSaveAppointment.ChangAllRecur = True
            ApptStartDate = myStartDate
        Else
            apptWindow.oSaveAppointment.ChangAllRecur = False
            Exit Sub
        End If

        returnItem = myItem
        Me.Close()
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' pHnd is the handle of the owning appointment window, turned back into its control so OK can
    ''' set that window's save flag.
    ''' </summary>
    Public Sub New(ByVal ApptDate As Date, ByVal CalItem As CalendarItem, ByVal StartTimeDTP As Date, ByVal sPrepName As String, ByVal pHnd As IntPtr)

        ' This call is required by the designer.
        InitializeComponent()

        bOnLoad = True

        apptWindow = Control.FromHandle(pHnd)

        ApptCalItem = CalItem

        ' The date part and the time part are joined as text and converted back to a Date. For
        ' example, a 14:30 start on the appointment day gives that day at 14:30.
        ApptStartDate = ApptDate.ToShortDateString & " " & StartTimeDTP.ToShortTimeString

        PrepName = sPrepName

        ' Zero-based week of the month: days 1–7 give 0, day 15 gives floor(14/7) = 2, and days
        ' 29–31 give 4, the combo's last entry.
        Dim WeekNumber As Long = Math.Floor((ApptDate.Day - 1) / 7)
        WeekOfMonthNumberCMB.SelectedIndex = WeekNumber
        DayOfWeekTXT.Text = ApptDate.DayOfWeek.ToString
        lblWeekOfMonth.Text = ApptDate.DayOfWeek.ToString & "  of the month."

        DayOfMonthTXT.Text = ApptDate.Day.ToString
        lblDayOfMonth.Text = ApptDate.Day.ToString & "  of the month"

        lblWeeklyMessage.Text = "This weekly recurrence will occur every " & ApptStartDate.DayOfWeek.ToString & " until " & ApptStartDate.ToShortDateString


        Dim myApptDate As Date = ApptDate

        ' Three cases. With no GUID, or with a blank GUID, the screen starts fresh: the caller's
        ' item gets the appointment date as StartDate, the end date equals the appointment date,
        ' and no day is checked. A non-blank GUID loads the stored pattern.
        If CalItem.recurrenceGUID Is Nothing Then
            btnRemoveRecur.Visible = False
            CalItem.StartDate = myApptDate
            EndDateDTP.Value = ApptDate
            SundayCHK.Checked = False
            MondayCHK.Checked = False
            TuesdayCHK.Checked = False
            WednesdayCHK.Checked = False
            ThursdayCHK.Checked = False
            FridayCHK.Checked = False
            SaturdayCHK.Checked = False
        ElseIf CalItem.recurrenceGUID.Trim <> "" Then
            btnRemoveRecur.Visible = True
            ' bOnLoad is still true here, so a stored end date is accepted even if it falls
            ' outside the one-year window.
            EndDateDTP.Value = CalItem.recurrenceEnd

            lblWeeklyMessage.Text = "This weekly recurrence will occur every " & ApptStartDate.DayOfWeek.ToString & " until " & EndDateDTP.Value.ToShortDateString

            Select Case CalItem.recurrenceType
                Case "D"
                    ' Checking the radio button fires its CheckedChanged handler, which shows the
                    ' matching pane.
                    DailyRDO.Checked = True
                    ' OR with a flag leaves weekDays unchanged only if that bit is already set.
                    ' With 42, 42 Or 8 = 42 checks Wednesday, but 42 Or 4 = 46 leaves Tuesday
                    ' clear.
                    If (CalItem.weekDays Or Sunday) = CalItem.weekDays Then
                        SundayCHK.Checked = True
                    End If
                    If (CalItem.weekDays Or Monday) = CalItem.weekDays Then
                        MondayCHK.Checked = True
                    End If
                    If (CalItem.weekDays Or Tuesday) = CalItem.weekDays Then
                        TuesdayCHK.Checked = True
                    End If
                    If (CalItem.weekDays Or Wednesday) = CalItem.weekDays Then
                        WednesdayCHK.Checked = True
                    End If
                    If (CalItem.weekDays Or Thursday) = CalItem.weekDays Then
                        ThursdayCHK.Checked = True
                    End If
                    If (CalItem.weekDays Or Friday) = CalItem.weekDays Then
                        FridayCHK.Checked = True
                    End If
                    If (CalItem.weekDays Or Saturday) = CalItem.weekDays Then
                        SaturdayCHK.Checked = True
                    End If
                Case "W"
                    WeeklyRDO.Checked = True
                Case "M"
                    MonthlyRDO.Checked = True
                    If CalItem.weekOfMonth = 0 Then
                        DayOfMonthRDO.Checked = True
                    Else
                        ' The stored 1-based week replaces the week computed from the appointment
                        ' date.
                        WeekOfMonthNumberCMB.SelectedIndex = CalItem.weekOfMonth - 1
                        WeekOfMonthRDO.Checked = True
                    End If
                Case Else
            End Select

        Else
            CalItem.StartDate = myApptDate
            EndDateDTP.Value = ApptDate
            btnRemoveRecur.Visible = False
            SundayCHK.Checked = False
            MondayCHK.Checked = False
            TuesdayCHK.Checked = False
            WednesdayCHK.Checked = False
            ThursdayCHK.Checked = False
            FridayCHK.Checked = False
            SaturdayCHK.Checked = False
        End If

        ' Taken after all setup, so a rejected end date returns to the loaded value rather than
        ' the picker's designer default.
        origDate = EndDateDTP.Value
        origCalItem = CalItem

        bOnLoad = False

    End Sub

    Private Sub WeekOfMonthNumberCMB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WeekOfMonthNumberCMB.SelectedIndexChanged
        ' Index 4 is the last entry, and shows "Day" in place of the appointment's weekday name.
        If WeekOfMonthNumberCMB.SelectedIndex = 4 Then
            DayOfWeekTXT.Text = "Day"
        Else : DayOfWeekTXT.Text = ApptStartDate.DayOfWeek.ToString
        End If
    End Sub

    Private Sub EndDateDTP_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EndDateDTP.ValueChanged
        If bOnLoad = False Then
            ' A date before the start, or more than a year after it, shows a message and restores
            ' origDate. bOnLoad is raised around the restore so that assignment does not run these
            ' checks again.
            If CType(sender, DateTimePicker).Value < ApptStartDate Then
                MsgBox("Please select a date later than the current appointment start date.", MsgBoxStyle.Information, "MibeRex")
                bOnLoad = True
                CType(sender, DateTimePicker).Value = origDate
                bOnLoad = False
            ElseIf CType(sender, DateTimePicker).Value > ApptStartDate.AddYears(1) Then
                Dim myMess As New System.Text.StringBuilder
                myMess.Append("Invalid Date. End date must be between ")
                myMess.Append(ApptStartDate.ToShortDateString)
                myMess.Append(" and ")
                myMess.Append(ApptStartDate.AddYears(1).ToShortDateString & ".")
                MsgBox(myMess.ToString, MsgBoxStyle.Information, "MibeRex")
                bOnLoad = True

                CType(sender, DateTimePicker).Value = origDate
                bOnLoad = False
            Else
                ' A valid end date refreshes the weekly summary text.
                lblWeeklyMessage.Text = "This weekly recurrence will occur every " & ApptStartDate.DayOfWeek.ToString & " until " & EndDateDTP.Value.ToShortDateString

            End If
        End If
    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click

    End Sub

    ''' <summary>
    ''' The Ctrl shortcuts do nothing. Alt+R, Alt+C and Alt+O run Remove, Cancel and OK, and Escape
    ''' runs Cancel.
    ''' </summary>
    Private Sub RecurrenceScreen_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.C
                Case Keys.D
                Case Keys.F
                Case Keys.H
                Case Keys.O
            End Select
        End If
        If e.Alt Then
            Select Case e.KeyCode
                Case Keys.R
                    btnRemoveRecur_Click(sender, e)
                Case Keys.C
                    CancelBTN_Click(sender, e)
                Case Keys.O
                    OKBTN_Click(sender, e)
                Case Else
            End Select
        End If
        Select Case e.KeyCode
            Case Keys.Escape
                ' call function to exit - closing form doesn't always work.
                CancelBTN_Click(sender, e)

            Case Keys.F1

        End Select
    End Sub

    Private Sub RecurrenceScreen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Answering No keeps the form open. Yes returns an item whose GUID and type are empty strings
    ''' and whose end date is the earliest Date, and the caller treats it as the series being
    ''' removed.
    ''' </summary>
    Private Sub btnRemoveRecur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveRecur.Click
        Dim myMsg As String = "Do you want to delete all future recurring appointments?"
        If MsgBoxResult.No = MsgBox(myMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "MibeRex") Then
            Exit Sub
            ' delete all recurring appointments following this on in the future.
        Else
            Dim myItem As New CalendarItem(Form1.Calendar1)
            myItem.recurrenceEnd = CDate("01/01/0001 00:00:00")
            myItem.recurrenceGUID = ""
            myItem.recurrenceType = ""
            myItem.weekDays = Nothing
            myItem.weekOfMonth = Nothing
            returnItem = myItem
            Me.Close()
        End If
    End Sub

    Private Sub DayOfWeekTXT_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DayOfWeekTXT.TextChanged

    End Sub

    Private Sub DayOfMonthTXT_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DayOfMonthTXT.TextChanged

    End Sub
End Class
