Imports System.Windows.Forms.Calendar
Imports System.IO
Imports FileHelpers

''' <summary>
''' Batch appointments (Admin): last season's appointments in a date range are booked again a year
''' later, on the same weekday (KeepDay) or the same date (KeepDates), only on the chosen weekdays
''' and not on the excluded dates (moved forward or back to the next free day). The new rows carry
''' the batch flag and one batch ID as their group, so "Undo batch" can remove them. The settings
''' are kept in batch.set and the excluded dates in exclude.lst beside appts.sch; the rows made are
''' listed in batch.rpt.
''' </summary>
Public Class FrmBatchSchedule
    Inherits Form

    ''' <summary>
    ''' These three fields are set only by the ShowDialog overload below. Folder reads itemsFile, so
    ''' the form has to be opened through that overload.
    ''' </summary>
    Private itemsFile As FileInfo
    Private items As List(Of CalendarItem)
    Private mainWindow As Form1

    Friend WithEvents StartDTP As New DateTimePicker With {.Format = DateTimePickerFormat.Short}
    Friend WithEvents EndDTP As New DateTimePicker With {.Format = DateTimePickerFormat.Short}
    ''' <summary>
    ''' There are seven boxes, indexed by DayOfWeek: 0 is Sunday and 6 is Saturday. Open looks them
    ''' up with CInt(d.DayOfWeek).
    ''' </summary>
    Friend DayCHK(6) As CheckBox
    Friend WithEvents KeepDayRDO As New RadioButton With {.Text = "Same weekday", .Checked = True, .AutoSize = True}
    Friend WithEvents KeepDatesRDO As New RadioButton With {.Text = "Same date", .AutoSize = True}
    Friend WithEvents RollForwardRDO As New RadioButton With {.Text = "Move forward", .Checked = True, .AutoSize = True}
    Friend WithEvents RollBackRDO As New RadioButton With {.Text = "Move back", .AutoSize = True}
    Friend WithEvents ExclusionsTXT As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical}
    Friend WithEvents GenerateBTN As New Button With {.Text = "Generate"}
    Friend WithEvents CancelBTN As New Button With {.Text = "Close", .DialogResult = DialogResult.Cancel}
    Friend WithEvents ResultLV As New ListView With {.View = View.Details, .FullRowSelect = True}

    Public Sub New()
        Text = "Batch Appointments"
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        ClientSize = New Size(640, 460)
        Controls.Add(New Label With {.Text = "Book this season's appointments from last season's, from", .Location = New Point(12, 15), .AutoSize = True})
        StartDTP.Location = New Point(12, 38) : StartDTP.Width = 110
        Controls.Add(New Label With {.Text = "to", .Location = New Point(128, 41), .AutoSize = True})
        EndDTP.Location = New Point(148, 38) : EndDTP.Width = 110
        Controls.AddRange({StartDTP, EndDTP})
        Dim x = 12
        For d = 0 To 6
            ' Each box shows the first three letters of the weekday's name. Monday to Friday (1 to
            ' 5) start ticked, and the boxes stand 58 pixels apart from x 12.
            DayCHK(d) = New CheckBox With {.Text = CType(d, DayOfWeek).ToString.Substring(0, 3), .Location = New Point(x, 70), .Width = 55, .Checked = d >= 1 AndAlso d <= 5}
            Controls.Add(DayCHK(d))
            x += 58
        Next
        Dim keep As New GroupBox With {.Text = "Book on", .Location = New Point(12, 100), .Size = New Size(200, 50)}
        KeepDayRDO.Location = New Point(8, 20) : KeepDatesRDO.Location = New Point(110, 20)
        keep.Controls.AddRange({KeepDayRDO, KeepDatesRDO})
        Dim roll As New GroupBox With {.Text = "A day not open", .Location = New Point(220, 100), .Size = New Size(220, 50)}
        RollForwardRDO.Location = New Point(8, 20) : RollBackRDO.Location = New Point(120, 20)
        roll.Controls.AddRange({RollForwardRDO, RollBackRDO})
        Controls.AddRange({keep, roll})
        Controls.Add(New Label With {.Text = "Closed dates (one a line, MM/dd/yyyy):", .Location = New Point(450, 15), .AutoSize = True})
        ExclusionsTXT.Location = New Point(450, 38) : ExclusionsTXT.Size = New Size(178, 112)
        ResultLV.Location = New Point(12, 160) : ResultLV.Size = New Size(616, 255)
        GenerateBTN.Location = New Point(472, 425) : CancelBTN.Location = New Point(553, 425)
        Controls.AddRange({ExclusionsTXT, ResultLV, GenerateBTN, CancelBTN})
        CancelButton = CancelBTN
    End Sub

    Private ReadOnly Property Folder As String
        Get
            Return itemsFile.DirectoryName
        End Get
    End Property

    ''' <summary>
    ''' The list passed in is the caller's own list, so the rows booked here are added to it
    ''' directly. The handle is turned back into the main window, which saves the rows.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal apptFile As FileInfo, ByVal calItems As List(Of CalendarItem), ByVal pHnd As IntPtr) As DialogResult
        itemsFile = apptFile
        items = calItems
        mainWindow = CType(Control.FromHandle(pHnd), Form1)
        Dim setFile = Path.Combine(Folder, "batch.set")
        If File.Exists(setFile) Then
            ' Only the first record of batch.set is read. An empty file leaves the pickers and
            ' boxes as the constructor set them.
            Dim s = New FileHelperEngine(Of BatchSettings)().ReadFile(setFile).FirstOrDefault()
            If s IsNot Nothing Then
                StartDTP.Value = s.startDate : EndDTP.Value = s.endDate
                Dim flags = {s.Sunday, s.Monday, s.Tuesday, s.Wednesday, s.Thursday, s.Friday, s.Saturday}
                For d = 0 To 6 : DayCHK(d).Checked = flags(d) = "Y" : Next
                ' Setting a radio button to True unchecks its partner in the group. "N" leaves
                ' both as they were, so the defaults (same weekday, move forward) hold unless "Y"
                ' is stored.
                KeepDatesRDO.Checked = s.KeepDates = "Y"
                RollBackRDO.Checked = s.RollBack = "Y"
            End If
        Else
            StartDTP.Value = Today
            EndDTP.Value = Today.AddMonths(3)
        End If
        Dim exFile = Path.Combine(Folder, "exclude.lst")
        If File.Exists(exFile) Then
            ' Closed dates are shown as MM/dd/yyyy, the same form GenerateBTN_Click parses back.
            ExclusionsTXT.Lines = New FileHelperEngine(Of ExclusionList)().ReadFile(exFile).Select(Function(x) x.theDate.ToString("MM/dd/yyyy")).ToArray()
        End If
        Return MyBase.ShowDialog()
    End Function

    Private Function Open(ByVal d As Date, ByVal closed As HashSet(Of Date)) As Boolean
        ' A day is open when its weekday is ticked and its date is not closed. The time of day is
        ' dropped before the lookup.
        Return DayCHK(CInt(d.DayOfWeek)).Checked AndAlso Not closed.Contains(d.Date)
    End Function

    Private Sub GenerateBTN_Click(sender As Object, e As EventArgs) Handles GenerateBTN.Click
        ' With no weekday ticked every day is closed, so every appointment would use up its 14
        ' moves and none would be booked.
        If Not DayCHK.Any(Function(c) c.Checked) Then
            MsgBox("Please choose at least one day of the week.", MsgBoxStyle.Exclamation, "MibeRex")
            Return
        End If
        Dim closed As New HashSet(Of Date)
        Dim exclusions As New List(Of ExclusionList)
        For Each line In ExclusionsTXT.Lines
            Dim d As Date
            ' A line that does not parse exactly as MM/dd/yyyy after trimming is skipped. Because
            ' only parsed dates are written to exclude.lst, such a line is gone the next time the
            ' form opens.
            If Date.TryParseExact(line.Trim, "MM/dd/yyyy", Nothing, Globalization.DateTimeStyles.None, d) Then
                closed.Add(d)
                exclusions.Add(New ExclusionList With {.theDate = d, .DayOfWeek = d.DayOfWeek.ToString, .Description = ""})
            End If
        Next
        ' The settings and closed dates are saved before any booking, so the next opening shows
        ' these choices even if nothing gets booked.
        Dim settings As New BatchSettings With {.MasterCode = "A", .RunBefore = "Y", .drive = "", .startDate = StartDTP.Value.Date, .endDate = EndDTP.Value.Date,
            .Sunday = YN(DayCHK(0).Checked), .Monday = YN(DayCHK(1).Checked), .Tuesday = YN(DayCHK(2).Checked), .Wednesday = YN(DayCHK(3).Checked),
            .Thursday = YN(DayCHK(4).Checked), .Friday = YN(DayCHK(5).Checked), .Saturday = YN(DayCHK(6).Checked),
            .RollForward = YN(RollForwardRDO.Checked), .RollBack = YN(RollBackRDO.Checked), .KeepDay = YN(KeepDayRDO.Checked), .KeepDates = YN(KeepDatesRDO.Checked)}
        Call New FileHelperEngine(Of BatchSettings)().WriteFile(Path.Combine(Folder, "batch.set"), {settings})
        Call New FileHelperEngine(Of ExclusionList)().WriteFile(Path.Combine(Folder, "exclude.lst"), exclusions)

        ' All rows made in this run share this one ID as their group ID.
        Dim batchID = Guid.NewGuid.ToString
        Dim report As New List(Of BatchList)
        ' The source appointments lie in the same range moved back one year.
        Dim lastYearStart = StartDTP.Value.Date.AddYears(-1), lastYearEnd = EndDTP.Value.Date.AddYears(-1)
        mainWindow.iAmSaving = True
        ' FindAll returns a separate list, so adding to items inside the loop does not disturb it.
        ' Rows already made by a batch are never copied again.
        For Each prior In items.FindAll(Function(x) Not x.deleted AndAlso Not x.batch AndAlso x.StartDate.Date >= lastYearStart AndAlso x.StartDate.Date <= lastYearEnd)
            ' Adding 364 days is exactly 52 weeks, so the weekday is kept. AddYears(1) keeps the
            ' month and day, but the weekday moves on by one or two.
            Dim day = If(KeepDayRDO.Checked, prior.StartDate.Date.AddDays(364), prior.StartDate.Date.AddYears(1))
            Dim steps = 0
            ' The day moves one step at a time until it is open. For example, with Monday to
            ' Friday ticked, a Saturday moved forward stops on Monday after 2 steps, while moved
            ' back it stops on Friday after 1 step.
            While Not Open(day, closed) AndAlso steps < 14
                day = day.AddDays(If(RollBackRDO.Checked, -1, 1))
                steps += 1
            End While
            ' When the loop has used all 14 moves, the appointment is not booked.
            If steps = 14 Then Continue For
            ' One booking per client and preparer: an appointment already there is kept.
            Dim p = prior
            ' The match ignores the time of day and includes earlier batch rows. Running the batch
            ' again over the same range therefore books nothing twice.
            If items.Exists(Function(x) Not x.deleted AndAlso x.StartDate.Date = day AndAlso x.preparer = p.preparer AndAlso x.AllNames = p.AllNames) Then Continue For
            ' The copy keeps the prior time of day and length. An appointment from 9:30 to 10:15
            ' becomes a 45-minute appointment at 9:30 on the new day.
            Dim appt = prior.GetAppointment()
            Dim item As New CalendarItem(mainWindow.Calendar1, appt)
            item.StartDate = day.Add(prior.StartDate.TimeOfDay)
            item.EndDate = item.StartDate.Add(prior.EndDate - prior.StartDate)
            ' The batch flag and the shared group ID are what mark these rows as one batch.
            item.batch = True
            item.groupFlag = True
            item.groupGUID = batchID
            ' Recurrence, import and export marks are cleared, so the copy belongs to no series
            ' and counts as neither imported nor exported.
            item.recurrenceGUID = ""
            item.recurrenceType = ""
            item.imported = False
            item.exported = False
            ' The record number is items.Count taken before the Add, which is the index the item
            ' takes in the list. SaveRecord writes it by that number.
            item.recordNumber = items.Count
            items.Add(item)
            mainWindow.SaveRecord(item.recordNumber)
            report.Add(New BatchList With {.RecordNumber = item.recordNumber.ToString, .ClientName = item.AllNames, .Phone = item.phoneDay, .Email = item.email,
                .Preparer = item.preparer, .PriorApptDate = prior.StartDate.ToString("MM/dd/yyyy"), .CurrentApptDate = item.StartDate.ToString("MM/dd/yyyy"), .ApptTime = item.StartDate.ToShortTimeString})
        Next
        mainWindow.iAmSaving = False
        ' batch.rpt is replaced on each run, so it lists only this run's rows.
        Call New FileHelperEngine(Of BatchList)().WriteFile(Path.Combine(Folder, "batch.rpt"), report)

        Dim lvw As New ListViewComparer
        lvw.ListViewMakeColumnHeaders(ResultLV, "Client", HorizontalAlignment.Left, "Preparer", HorizontalAlignment.Left, "Last season", HorizontalAlignment.Left, "Booked", HorizontalAlignment.Left, "Time", HorizontalAlignment.Left, "Phone", HorizontalAlignment.Left)
        ResultLV.Items.Clear()
        For Each r In report
            lvw.ListViewMakeRow(ResultLV, r.ClientName, r.Preparer, r.PriorApptDate, r.CurrentApptDate, r.ApptTime, r.Phone)
        Next
        ' The count covers only the rows booked; skipped appointments are not counted.
        MsgBox(report.Count & " appointments were booked.", MsgBoxStyle.Information, "Batch Appointments")
    End Sub

    Private Shared Function YN(ByVal b As Boolean) As String
        Return If(b, "Y", "N")
    End Function
End Class
