' Dialog that lets the user pick a start and end time of day from two drop-down lists. The
' ShowDialog overload resolves the owner form from a handle. Load builds the entries from the
' owner's settings. The OK handler validates and stores the times, which ShowDialog then copies
' into its ByRef arguments.
Imports System
Imports System.Windows.Forms
Public Class FrmSelectTimes
    ''' <summary>
    ''' Owner form whose settings Load reads; it is set in ShowDialog before the base dialog opens.
    ''' </summary>
    Dim mainWindow As Form1
    Dim mTimeIntervals As New List(Of String)
    Dim mTimeIntervalsDisplay As New List(Of String)
    ''' <summary>
    ''' Filled only by a validated OK; both carry the same fixed date, so only the time of day is
    ''' compared.
    ''' </summary>
    Public StartTime As DateTime
    Public EndTime As DateTime
    Public Overloads Function ShowDialog(ByRef StartTimeOut As DateTime, ByRef EndTimeOut As DateTime, pHnd As IntPtr) As DialogResult
        mainWindow = Control.FromHandle(pHnd)

        ' Base ShowDialog raises Load, which needs mainWindow, so the handle is resolved first.
        Dim result As DialogResult = MyBase.ShowDialog

        ' Any result other than OK is reported as Cancel and leaves the ByRef arguments untouched.
        If result = Windows.Forms.DialogResult.OK Then
            StartTimeOut = Me.StartTime
            EndTimeOut = Me.EndTime
            Return Windows.Forms.DialogResult.OK
        Else
            Return Windows.Forms.DialogResult.Cancel
        End If
    End Function

    Private Sub CancelBTN_Click(sender As System.Object, e As System.EventArgs) Handles CancelBTN.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub OkBTN_Click(sender As System.Object, e As System.EventArgs) Handles OkBTN.Click
        'Parse the selected items to an actual time
        If cbStartTime.SelectedItem IsNot Nothing Then
            ' Current Time takes the clock reading at the moment OK is pressed, cut to short time.
            If cbStartTime.SelectedItem.ToString.ToLower = "current time" Then
                Me.StartTime = "01/01/2014 " & Now.ToShortTimeString
            Else
                Me.StartTime = "01/01/2014 " + cbStartTime.SelectedItem
            End If
        Else
            MsgBox("Please select a 'Starting Time'.", MsgBoxStyle.Information, "MibeRex")
            Exit Sub
        End If

        If cbEndTime.SelectedItem IsNot Nothing Then
            If cbEndTime.SelectedItem.ToString.ToLower = "current time" Then
                Me.EndTime = "01/01/2014 " & Now.ToShortTimeString
            Else
                Me.EndTime = "01/01/2014 " + cbEndTime.SelectedItem
            End If
        Else
            MsgBox("Please select a 'Ending Time'.", MsgBoxStyle.Information, "MibeRex")
            Exit Sub
        End If

        ' Equal times are rejected too; each message exits without closing, so the dialog stays
        ' open.
        If StartTime >= EndTime Then
            MsgBox("Please select a 'Ending Time' that is greater than the 'Starting Time'.", MsgBoxStyle.Information, "MibeRex")
            Exit Sub
        Else
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub FrmSelectTimes_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim StartTime As DateTime = New DateTime(1900, 1, 1, 0, 0, 0)
        Dim EndTime As DateTime = New DateTime(1900, 1, 1, 23, 45, 0)
        Dim CalendarScrollTimes() As String = {"Current Time", "12:00 AM", "1:00 AM", "2:00 AM", "3:00 AM", "4:00 AM", "5:00 AM", "6:00 AM", "7:00 AM", "8:00 AM", "9:00 AM", "10:00 AM", "11:00 AM", "12:00 PM", "1:00 PM", "2:00 PM", "3:00 PM", "4:00 PM", "5:00 PM", "6:00 PM", "7:00 PM", "8:00 PM", "9:00 PM", "10:00 PM", "11:00 PM"}

        Dim TimeIncrement() As Integer = {5, 10, 15, 20, 25, 30, 35, 40, 45, 50, 55, 60, 75, 90}
        Dim WhileTimeIncrement() As Integer = {15, 30, 60}

        mTimeIntervals.Add("Current Time")
        mTimeIntervalsDisplay.Add("Current Time")

        Do While (StartTime <= EndTime)
            mTimeIntervals.Add(StartTime.ToString("HH:mm"))
            mTimeIntervalsDisplay.Add(StartTime.ToString("t"))
            ' The setting indexes {15, 30, 60}: index 1 steps 30 minutes, giving 00:00 through
            ' 23:30, 48 entries after Current Time.
            StartTime = StartTime.AddMinutes(WhileTimeIncrement(mainWindow.settings.SchedulerIncrements))
        Loop

        cbStartTime.Items.AddRange(mTimeIntervalsDisplay.ToArray())
        cbEndTime.Items.AddRange(mTimeIntervalsDisplay.ToArray())

        'Set to default values
        Dim sCalScroll As String = CalendarScrollTimes(mainWindow.settings.CalendarScroll)
        ' Index 0 is Current Time and stays as text; other entries, e.g. index 9's 8:00 AM, are
        ' parsed invariantly and reformatted in short time to match the list text.
        If mainWindow.settings.CalendarScroll > 0 Then
            sCalScroll = DateTime.Parse(sCalScroll, Globalization.CultureInfo.InvariantCulture).ToString("t")
        End If
        Dim i As Integer = 0
        For Each sT As Object In cbStartTime.Items
            If sCalScroll = sT.ToString() Then
                Exit For
            End If
            i += 1
        Next
        cbStartTime.SelectedIndex = i
        ' End defaults to the last, latest interval.
        cbEndTime.SelectedIndex = cbEndTime.Items.Count - 1
    End Sub
End Class
