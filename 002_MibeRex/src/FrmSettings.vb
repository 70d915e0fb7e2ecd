Imports FileHelpers

''' <summary>
''' Setup: the logged preparer's scheduler settings, kept in &lt;schedDir&gt;&lt;user&gt;.set (one
''' SchedulerSettings record). Also opens the preparers' schedule setup (FrmScheduleSetup, their
''' .dsh files) and the e-mail setup.
''' </summary>
Public Class FrmSettings
    Inherits Form

    ''' <summary>
    ''' s is the main window's own settings object, not a copy. Colours picked in ColorBTN_Click go
    ''' into it at once, and Save writes it to the file.
    ''' </summary>
    Private ReadOnly mainWindow As Form1
    Private ReadOnly s As SchedulerSettings

    Friend WithEvents ApptDurationCMB As New ComboBox
    Friend WithEvents IncrementsCMB As New ComboBox
    Friend WithEvents CalendarScrollCMB As New ComboBox
    Friend WithEvents WhichCalendarCMB As New ComboBox
    Friend WithEvents ExportCalCMB As New ComboBox
    Friend WithEvents RemindersCHK As New CheckBox
    Friend WithEvents ReminderTimeTXT As New TextBox
    Friend WithEvents ZipCodeAutoCHK As New CheckBox
    Friend WithEvents PrivateDefaultCHK As New CheckBox
    Friend WithEvents EmailSubjectTXT As New TextBox
    Friend WithEvents BackgroundColorBTN As New Button
    Friend WithEvents SchedulerColorBTN As New Button
    Friend WithEvents AppointmentColorBTN As New Button
    Friend WithEvents GroupColorBTN As New Button
    Friend WithEvents ScheduleSetupBTN As New Button
    Friend WithEvents EmailSetupBTN As New Button
    Friend WithEvents SaveBTN As New Button
    Friend WithEvents CancelBTN As New Button

    ' The lists the settings index (ApptDetail, FrmSelectTimes and SetSettings read them so).
    Public Shared ReadOnly DurationMinutes() As Integer = {5, 10, 15, 20, 25, 30, 35, 40, 45, 50, 55, 60, 75, 90}
    ''' <summary>
    ''' The settings store an index into these lists, not minutes. For example, SchedulerIncrements
    ''' 1 means a 30-minute row.
    ''' </summary>
    Public Shared ReadOnly IncrementMinutes() As Integer = {15, 30, 60}

    Public Sub New(ByVal pHnd As IntPtr)
        mainWindow = CType(Control.FromHandle(pHnd), Form1)
        s = mainWindow.settings
        Text = "Setup"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(420, 440)

        Dim y = 12
        ' The lambda shares y with the constructor. Each call places a label and its control and
        ' then moves y down 28, so after the ten rows y is 12 + 10 × 28 = 292, where the colour
        ' buttons go.
        Dim row = Sub(label As String, c As Control)
                      Controls.Add(New Label With {.Text = label, .Location = New Point(12, y + 3), .AutoSize = True})
                      c.Location = New Point(200, y)
                      ' Check boxes keep their own width; other controls narrower than 200 pixels
                      ' are widened to 200.
                      If c.Width < 200 AndAlso Not TypeOf c Is CheckBox Then c.Width = 200
                      Controls.Add(c)
                      y += 28
                  End Sub
        For Each m In DurationMinutes : ApptDurationCMB.Items.Add(m & " minutes") : Next
        For Each m In IncrementMinutes : IncrementsCMB.Items.Add(m & " minutes") : Next
        CalendarScrollCMB.Items.Add("Current Time")
        ' Index 0 is "Current Time" and index h + 1 is hour h. This is the CalendarScroll rule
        ' SetSettings uses, so index 9 opens the day at 8:00 AM. The date serves only to format
        ' the hour.
        For h = 0 To 23 : CalendarScrollCMB.Items.Add(New Date(1900, 1, 1, h, 0, 0).ToString("h:mm tt")) : Next
        WhichCalendarCMB.Items.AddRange({"Day", "Week", "Month", "Preparers"})
        ' ExportCal's index 0 is "None", and 1 to 3 follow the MibeRexExportImportProduct values.
        ExportCalCMB.Items.AddRange({"None", "Google Calendar", "Outlook", "Outlook.com"})
        For Each cb In {ApptDurationCMB, IncrementsCMB, CalendarScrollCMB, WhichCalendarCMB, ExportCalCMB}
            cb.DropDownStyle = ComboBoxStyle.DropDownList
        Next
        row("Appointment length:", ApptDurationCMB)
        row("Calendar time increments:", IncrementsCMB)
        row("Scroll the day to:", CalendarScrollCMB)
        row("Calendar view at start:", WhichCalendarCMB)
        row("External calendar:", ExportCalCMB)
        row("Reminders:", RemindersCHK)
        row("Remind minutes before:", ReminderTimeTXT)
        row("Fill city and state from ZIP:", ZipCodeAutoCHK)
        row("New appointments private:", PrivateDefaultCHK)
        row("E-mail subject:", EmailSubjectTXT)
        BackgroundColorBTN.Text = "Background..." : SchedulerColorBTN.Text = "Scheduler..."
        AppointmentColorBTN.Text = "Appointment..." : GroupColorBTN.Text = "Group..."
        Dim x = 12
        For Each b In {BackgroundColorBTN, SchedulerColorBTN, AppointmentColorBTN, GroupColorBTN}
            b.Location = New Point(x, y) : b.Size = New Size(95, 26) : Controls.Add(b) : x += 100
        Next
        y += 40
        ScheduleSetupBTN.Text = "Preparer Schedules..." : ScheduleSetupBTN.Location = New Point(12, y) : ScheduleSetupBTN.Size = New Size(150, 26)
        EmailSetupBTN.Text = "E-mail Setup..." : EmailSetupBTN.Location = New Point(170, y) : EmailSetupBTN.Size = New Size(120, 26)
        y += 40
        SaveBTN.Text = "Save" : SaveBTN.Location = New Point(250, y)
        CancelBTN.Text = "Cancel" : CancelBTN.Location = New Point(333, y) : CancelBTN.DialogResult = DialogResult.Cancel
        Controls.AddRange({ScheduleSetupBTN, EmailSetupBTN, SaveBTN, CancelBTN})
        CancelButton = CancelBTN

        ' A stored index outside a list shows its first item. An ApptDuration of 20 against 14
        ' lengths shows 5 minutes.
        ApptDurationCMB.SelectedIndex = Clamp(s.ApptDuration, DurationMinutes.Length)
        IncrementsCMB.SelectedIndex = Clamp(s.SchedulerIncrements, IncrementMinutes.Length)
        CalendarScrollCMB.SelectedIndex = Clamp(s.CalendarScroll, CalendarScrollCMB.Items.Count)
        WhichCalendarCMB.SelectedIndex = Clamp(s.WhichCalendar, 4)
        ExportCalCMB.SelectedIndex = Clamp(s.ExportCal, 4)
        RemindersCHK.Checked = s.RemindersOnOff
        ReminderTimeTXT.Text = s.ReminderTime
        ZipCodeAutoCHK.Checked = s.ZipCodeAuto
        PrivateDefaultCHK.Checked = s.PrivateDefault
        EmailSubjectTXT.Text = s.EmailSubject
        ShowColors()
    End Sub

    Private Shared Function Clamp(ByVal v As Long, ByVal count As Integer) As Integer
        ' The index is below count here, so CInt always fits.
        Return CInt(If(v < 0 OrElse v >= count, 0, v))
    End Function

    Private Sub ShowColors()
        BackgroundColorBTN.BackColor = s.BackgroundColor
        SchedulerColorBTN.BackColor = s.SchedulerColor
        AppointmentColorBTN.BackColor = s.AppointmentColor
        GroupColorBTN.BackColor = s.GroupAppointmentColor
    End Sub

    Private Sub ColorBTN_Click(sender As Object, e As EventArgs) Handles BackgroundColorBTN.Click, SchedulerColorBTN.Click, AppointmentColorBTN.Click, GroupColorBTN.Click
        ' The dialog opens on the button's colour, which ShowColors keeps equal to the matching
        ' setting.
        Using dlg As New ColorDialog With {.Color = CType(sender, Button).BackColor}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            ' The button that was clicked, compared by reference, picks which colour setting
            ' changes.
            If sender Is BackgroundColorBTN Then s.BackgroundColor = dlg.Color
            If sender Is SchedulerColorBTN Then s.SchedulerColor = dlg.Color
            If sender Is AppointmentColorBTN Then s.AppointmentColor = dlg.Color
            If sender Is GroupColorBTN Then s.GroupAppointmentColor = dlg.Color
        End Using
        ShowColors()
    End Sub

    Private Sub SaveBTN_Click(sender As Object, e As EventArgs) Handles SaveBTN.Click
        ' The reminder minutes must be numeric text. They are stored trimmed and still as text.
        If Not IsNumeric(ReminderTimeTXT.Text) Then
            MsgBox("Please enter the reminder time in minutes.", MsgBoxStyle.Exclamation, "MibeRex")
            Return
        End If
        ' The combo indexes are stored as they are and read back through Clamp and the lists
        ' above.
        s.ApptDuration = ApptDurationCMB.SelectedIndex
        s.SchedulerIncrements = IncrementsCMB.SelectedIndex
        s.CalendarScroll = CalendarScrollCMB.SelectedIndex
        s.WhichCalendar = WhichCalendarCMB.SelectedIndex
        s.ExportCal = ExportCalCMB.SelectedIndex
        s.RemindersOnOff = RemindersCHK.Checked
        s.ReminderTime = ReminderTimeTXT.Text.Trim
        s.ZipCodeAuto = ZipCodeAutoCHK.Checked
        s.PrivateDefault = PrivateDefaultCHK.Checked
        s.EmailSubject = EmailSubjectTXT.Text
        WriteSettings(mainWindow, s)
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub ScheduleSetupBTN_Click(sender As Object, e As EventArgs) Handles ScheduleSetupBTN.Click
        ' The schedule setup is given the main window's handle, just as this form is.
        Using setup As New FrmScheduleSetup(mainWindow.Handle)
            setup.ShowDialog(Me)
        End Using
    End Sub

    Private Sub EmailSetupBTN_Click(sender As Object, e As EventArgs) Handles EmailSetupBTN.Click
        Using setup As New EmailSetup
            setup.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>Writes the settings record to &lt;schedDir&gt;&lt;user&gt;.set, where ReadSettings reads it.</summary>
    Public Shared Sub WriteSettings(ByVal main As Form1, ByVal settings As SchedulerSettings)
        Dim engine As New FileHelperEngine(GetType(SchedulerSettings))
        ' The file is rewritten with this one record. Its path joins schedDir, the user name and
        ' ".set" by plain concatenation, so no separator is added between them.
        engine.WriteFile(main.schedDir & main.loggedUser & ".set", New SchedulerSettings() {settings})
    End Sub

    ''' <summary>The colour halfway between two colours (each channel averaged).</summary>
    Public Shared Function Combine(ByVal a As Color, ByVal b As Color) As Color
        ' Widening to Integer keeps the sum from overflowing a Byte: 200 + 100 = 300. Integer
        ' division then truncates, so 255 and 0 give 127.
        Return Color.FromArgb((CInt(a.A) + b.A) \ 2, (CInt(a.R) + b.R) \ 2, (CInt(a.G) + b.G) \ 2, (CInt(a.B) + b.B) \ 2)
    End Function
End Class
