Imports System.Windows.Forms.Calendar.Calendar
Imports System.Windows.Forms
Imports FileHelpers
Imports System.IO
Imports System.Text
Imports System.Windows.Forms.Calendar
Imports System.Data.OleDb
Imports System.Environment
Imports System.Runtime.InteropServices


''' <summary>
''' Main window for scheduler
''' </summary>
''' <remarks></remarks>
Partial Public Class Form1
    ''' <summary>
    ''' Handled by sendBack, the same routine that BackgroundWorker1 runs on its worker thread.
    ''' </summary>
    Public Event sendBackEvent()    ' delegate

    ''' <summary>
    ''' Stays True from the start of Form1_Load until its last step. While it is set,
    ''' SelectedPrepCMB changes do not rebuild the view, and closing the form does not overwrite the
    ''' saved window placement or preparer list.
    ''' </summary>
    Private bOnLoad As Boolean
    ''' <summary>
    ''' Set around every write or bulk change to the appointment file, so that
    ''' FileSystemWatcher1_Changed does not reload a file this instance is writing itself. LoadSCH
    ''' also sets it while it reads.
    ''' </summary>
    Public iAmSaving As Boolean
    ''' <summary>
    ''' Holds the appts.sch appointment file in the schedule directory. Its records are fixed width,
    ''' so record N starts at N times the record length.
    ''' </summary>
    Public ItemsFile As IO.FileInfo
    Public loggedUser As String
    ''' <summary>
    ''' Holds every appointment read from the file, in file order. An item's index in this list is
    ''' the record number SaveRecord writes it back to. batchUndo and importUndo rely on this when
    ''' they pass their loop counter as the record number.
    ''' </summary>
    Public items As New List(Of CalendarItem)
    Public extCal As Long = 2
    ''' <summary>
    ''' Set by ReadTaxSetupFile from the first 256 characters of the setup file.
    ''' </summary>
    Public pdataPath As String
    Public exeDir As String
    ''' <summary>
    ''' The schedule directory, ending in a separator. The appointment file, each user's .set file
    ''' and the .dsh highlight files live here. ReadSettings appends the user name to it directly.
    ''' </summary>
    Public schedDir As String
    ''' <summary>
    ''' The view chosen most recently. Handlers that rebuild the display after a preparer or
    ''' settings change switch on it, so the display stays in the same view.
    ''' </summary>
    Private LastView As View = View.Daily
    ''' <summary>
    ''' The form size at the end of the last resize. Form1_ResizeEnd compares against it, so a plain
    ''' move of the window does not recompute the columns.
    ''' </summary>
    Private PriorSize As New Size
    ''' <summary>
    ''' Set when the launch arguments carry a second value other than START. That value, trimmed, is
    ''' kept in SSNum and handed to a new ApptDetail window.
    ''' </summary>
    Private bIsSSNum As Boolean = False
    Private SSNum As String = ""
    ''' <summary>
    ''' The process started by ReportsBTN_Click. When BackgroundWorker1 completes, that process's
    ''' window is brought to the front and this field is cleared.
    ''' </summary>
    Public globalP As Process    'declaration
    Private lockOtherDTP As Boolean    'when true, selectionchanged event for other DTP control will not fire
    ''' <summary>
    ''' The current user's settings. Each ReadSettings call rebuilds this object from scratch.
    ''' </summary>
    Public settings As SchedulerSettings
    ''' <summary>
    ''' Types of views available
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum View
        ''' <summary>
        ''' Declaration order numbers these 0 to 3 (Daily, Weekly, Monthly, Preparer), the same
        ''' order settings.WhichCalendar uses in Form1_Shown. Calendar1.calendarView counts
        ''' differently: 1 daily, 2 weekly, 3 preparer, 4 monthly.
        ''' </summary>
        Daily
        Weekly
        Monthly
        Preparer
    End Enum

    ''' <summary>
    ''' SetForegroundWindow is called from BackgroundWorker1_RunWorkerCompleted with the main window
    ''' handle of the reports process.
    ''' </summary>
    Private Declare Function SetFocus Lib "user32.dll" (ByVal hwnd As IntPtr) As IntPtr
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As IntPtr
    ''' <summary>
    ''' The DLL path is relative, so it resolves against the process's current directory, like the
    ''' other ..\ paths in this class. Both functions take their string by reference as a BSTR, so
    ''' whatever the DLL leaves in it replaces the caller's variable. Form1_Load later splits
    ''' passList, and ReportsBTN_Click passes sReturn on.
    ''' </summary>
    Private Declare Function EXTSCHED Lib "..\FT\EXTSCHED.DLL" (<MarshalAs(UnmanagedType.BStr)> ByRef passedString As String) As Integer
    Private Declare Function GETPASSWORD Lib "..\FT\EXTSCHED.DLL" (<MarshalAs(UnmanagedType.BStr)> ByRef username As String) As Integer

    ''' <summary>
    ''' Handles a second launch while this window is open. The arguments match what Form1_Load
    ''' reads, minus the executable path. Argument 0 is SHUTDOWN, UPDATE or a preparer name;
    ''' argument 1 is START or a value kept in SSNum. With such a value, a new appointment is opened
    ''' for that preparer, and then the logged user and view are restored. Otherwise argument 0
    ''' becomes the active preparer.
    ''' </summary>
    Public Sub StartupNextInstance(ByVal e As Global.Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs)
        Dim s As String = ""
        Dim p As String = ""
        Dim flag As Boolean = False
        Dim sPrep As String = ""
        Dim appForm As ApptDetail
        Dim StartPos As System.Drawing.Point
        Dim ctrl As Object

        If e.CommandLine.Count > 0 Then

            If e.CommandLine(0) <> "" Then
                ' SHUTDOWN is ignored here; only a first launch closes on it, in Form1_Load.
                If e.CommandLine(0) = "SHUTDOWN" Then
                    Return
                ElseIf e.CommandLine(0) = "UPDATE" Then
                    ' UPDATE asks a running Reminder.exe to close by launching it again with
                    ' SHUTDOWN. Nothing else in this window changes.
                    If isRunning("Reminder") Then
                        Process.Start(System.IO.Path.Combine(exeDir, "Reminder.exe"), "SHUTDOWN")
                    End If

                    Return
                End If

                ' Reset on every launch, so a value left over from an earlier launch is not
                ' reused.
                bIsSSNum = False
                If e.CommandLine.Count > 1 Then
                    If e.CommandLine(1).ToUpper <> "START" Then
                        bIsSSNum = True
                        SSNum = e.CommandLine(1).Trim
                    End If
                End If

                If bIsSSNum Then
                    StartPos = New System.Drawing.Point
                    ' Remembers the current user, so SetPreparer can restore it after the
                    ' appointment window closes.
                    p = loggedUser.ToLower

                    'check if apptdetail is open
                    If Application.OpenForms.OfType(Of ApptDetail).Any Then

                        'grab pre-existing desktop setting
                        For Each ctrl In My.Application.OpenForms

                            ' When an ApptDetail window is already open, the new one is told so
                            ' through flag. It also gets the position of the last such window the
                            ' loop finds.
                            If ctrl.GetType Is GetType(ApptDetail) Then
                                StartPos = CType(ctrl, ApptDetail).Location
                            End If
                        Next

                        'set flag
                        flag = True
                    Else
                    End If

                    'setup preparer to assign appointment to
                    sPrep = e.CommandLine(0)

                    ' Names in the combo are lower case, so the preparer is lowered before the
                    ' lookup. A name not in the list gives -1, which leaves the combo with no
                    ' selection.
                    SelectedPrepCMB.SelectedIndex = SelectedPrepCMB.Items.IndexOf(sPrep.ToLower)

                    'preparer to active list
                    Dim sPrepList() As String = {loggedUser.ToLower}
                    ' While the dialog is open, PlaceItems shows only the logged user's
                    ' appointments.
                    Calendar1.prepList = sPrepList

                    'open new appointment
                    appForm = New ApptDetail(Now, sPrep, SSNum, Me.Handle, flag, StartPos)
                    ' ShowDialog blocks until the appointment window closes, so the restore steps
                    ' below run only afterwards.
                    appForm.ShowDialog()
                    appForm.Dispose()

                    ' SetPreparer restarts Reminder.exe when reminders are on. If the combo
                    ' selection changes, it also rebuilds the view through
                    ' SelectedPrepCMB_SelectedIndexChanged. The Select below then rebuilds the
                    ' view for LastView.
                    SetPreparer(p)

                    Select Case LastView
                        Case View.Daily
                            SetCalendarToDaily()
                        Case View.Weekly
                            SetCalendarToWeekly()
                        Case View.Preparer
                            SetCalendarToPreparer()
                        Case View.Monthly
                            SetCalendarToMonthly()
                        Case Else
                            SetCalendarToDaily()
                    End Select

                Else
                    'Set the Calendars preparer list with data sent in calling program
                    SetPreparer(e.CommandLine(0).ToLower)
                    ' The worker does almost nothing itself. Its completion handler brings a
                    ' reports process started by ReportsBTN_Click to the front. IsBusy is checked
                    ' first because RunWorkerAsync throws InvalidOperationException while the
                    ' worker is still running.
                    If Not BackgroundWorker1.IsBusy Then
                        BackgroundWorker1.RunWorkerAsync()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub sendBack() Handles Me.sendBackEvent
        ' Sleep(0) only gives up the rest of the thread's time slice. The step that matters runs
        ' in RunWorkerCompleted.
        System.Threading.Thread.Sleep(0)
    End Sub

    ''' <summary>
    ''' Switches to the one-preparer day view. It sets calendarView 1, uses the preparer shown in
    ''' SelectedPrepCMB, puts a day selection in MonthView1, and ends with that preparer's highlight
    ''' ranges; setHighlights also calls PlaceItems.
    ''' </summary>
    Private Sub SetCalendarToDaily()
        Dim prepList() As String
        ' All four view setups set this same height of 22, so the date picker panel looks the same
        ' in every view.
        DTPPanel.Size = New Size(DTPPanel.Size.Width, 22)

        DailyViewTS.Checked = True
        WeeklyViewTS.Checked = False
        MonthlyViewTS.Checked = False
        PreparerView.Checked = False

        VScrollBar1.Visible = True
        ' Layout is suspended while the selection mode and dates change. It is resumed before the
        ' highlights are drawn.
        Me.MonthView1.SuspendLayout()
        Calendar1.calendarView = 1

        Panel4.Visible = True
        Panel3.Visible = False
        LastView = View.Daily

        HScrollBar1.Visible = False

        'Setup Calendar prep data
        Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.SinglePreparer
        ' The combo text is used as it stands. PlaceItems compares it with each item's lower-cased
        ' preparer, so it matches only when lower case, which holds for names added from PrepsLB.
        prepList = {SelectedPrepCMB.Text}
        Calendar1.prepList = prepList

        'Setup Month view data
        MonthView1.SelectionMode = MonthView.MonthViewSelection.Days

        ' bNotLastView starts False and nothing in this class changes it, so the Else branch runs.
        ' The selection collapses to the single day in LastViewDate, which
        ' MonthView1_SelectionChanged records for the day and preparer views.
        If bNotLastView Then
            MonthView1.SelectionStart = MonthView1.SelectionStart
            MonthView1.SelectionEnd = MonthView1.SelectionStart
        Else
            MonthView1.SelectionStart = MonthView1.LastViewDate
            MonthView1.SelectionEnd = MonthView1.LastViewDate
            MonthView1.LastViewDate = MonthView1.SelectionStart
        End If

        Me.MonthView1.ResumeLayout()
        Me.setHighlights(Calendar1.calendarView)
    End Sub

    ''' <summary>
    ''' Switches to the week view. The seven DayOfWeek names take the place of preparer columns, and
    ''' the horizontal scroll bar pages through days when fewer than seven fit.
    ''' </summary>
    Private Sub SetCalendarToWeekly()
        Dim prepList() As String
        DTPPanel.Size = New Size(DTPPanel.Size.Width, 22)
        DailyViewTS.Checked = False
        WeeklyViewTS.Checked = True
        MonthlyViewTS.Checked = False
        PreparerView.Checked = False

        VScrollBar1.Visible = True
        Me.MonthView1.SuspendLayout()
        Calendar1.calendarView = 2

        Panel4.Visible = True
        Panel3.Visible = False
        LastView = View.Weekly

        'Setup Calendar prep data
        prepList = {SelectedPrepCMB.Text}
        Calendar1.prepList = prepList

        'Manage month
        MonthView1.SelectionMode = MonthView.MonthViewSelection.WeeksAndDays
        ' #12:00:00 AM# is the default Date value, used here to mean nothing has been selected
        ' yet.
        If MonthView1.SelectionStart = #12:00:00 AM# Then
            MonthView1.SelectionStart = Today
        End If
        If MonthView1.LastViewDate = #12:00:00 AM# Then
            MonthView1.LastViewDate = Today
        End If

        'manage selection week
        Me.lockOtherDTP = True
        ' Moves back to the first day of the week. With FirstDayOfWeek 0 (Sunday) and LastViewDate
        ' a Wednesday (3), it adds -3 days, and the end lands six days later, on Saturday.
        ' lockOtherDTP is held meanwhile, so SelectionChanged does not push the date into TopDTP.
        MonthView1.SelectionStart = MonthView1.LastViewDate.AddDays(MonthView1.FirstDayOfWeek - MonthView1.LastViewDate.DayOfWeek)
        MonthView1.SelectionEnd = MonthView1.SelectionStart.AddDays(6)
        Me.lockOtherDTP = False

        Me.MonthView1.ResumeLayout()

        'Set up week view data
        Dim Pnames() As String = [Enum].GetNames(GetType(DayOfWeek))
        ' The seven day names give prepListFull.Count 7, which becomes the scroll bar maximum
        ' below.
        Calendar1.prepListFull = Pnames
        Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.FullPreparerList

        'check how many days exist
        If Calendar1.prepListFull.Count >= Calendar1.prepsInView Then
            ' A scroll value v shows columns v - prepsInView through v - 1. The maximum of 7
            ' reaches the last day, the minimum of prepsInView shows the first, and each click
            ' moves one day.
            HScrollBar1.Maximum = Calendar1.prepListFull.Count
            SetHScrollMinimum(Calendar1.prepsInView)
            HScrollBar1.LargeChange = 1
            HScrollBar1.SmallChange = 1
            Calendar1.scrollStart = 0
            Calendar1.scrollEnd = Calendar1.prepsInView - 1

            'place items
            Calendar1.SetPrepListView(prepList(0))

            'Setup scroll bar & view
            'must set the correct order of operations here
            Calendar1.HScrollStart = Calendar1.ViewStart
            ' HScrollStart anchors the week at the current ViewStart, and ViewEnd covers
            ' prepsInView days from it; with 5 columns it ends four days later. HScrollEnd is
            ' fixed at six days after the start. ViewStart is then assigned to itself, so its
            ' setter runs again with the other values in place.
            Calendar1.ViewEnd = Calendar1.HScrollStart.Date.AddDays(Calendar1.prepsInView - 1)
            Calendar1.HScrollEnd = Calendar1.HScrollStart.Date.AddDays(6)
            Calendar1.ViewStart = Calendar1.ViewStart
            PlaceItems()
        End If

        ' Recomputes the column count for the current width, sets the week range again from
        ' HScrollStart, and redraws.
        SetHScrollResize()
    End Sub

    ''' <summary>
    ''' Shows the checked preparers side by side, or the logged user when none is checked
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetCalendarToPreparer()
        Dim prepList() As String
        ' Lays out the preparer view: calendarView 3, Panel3 shown in place of Panel4, and a day
        ' selection restored from LastViewDate.
        DTPPanel.Size = New Size(DTPPanel.Size.Width, 22)
        DailyViewTS.Checked = False
        WeeklyViewTS.Checked = False
        MonthlyViewTS.Checked = False
        PreparerView.Checked = True

        VScrollBar1.Visible = True

        Panel4.Visible = False
        Panel3.Visible = True
        LastView = View.Preparer
        Calendar1.calendarView = 3

        'Manage month
        MonthView1.SelectionMode = MonthView.MonthViewSelection.Days
        If bNotLastView Then
            If MonthView1.SelectionStart = #12:00:00 AM# Or MonthView1.SelectionEnd - MonthView1.SelectionStart > New TimeSpan(1, 0, 0, 0) Then
                MonthView1.SelectionStart = Calendar1.ViewStart.Date
                MonthView1.SelectionEnd = Calendar1.ViewStart.Date
            End If
        Else
            'put the month view back the way it was
            MonthView1.SelectionStart = MonthView1.LastViewDate
            MonthView1.SelectionEnd = MonthView1.LastViewDate
            MonthView1.LastViewDate = MonthView1.SelectionStart
        End If

        'setup prep list
        prepList = {loggedUser.ToLower}

        'Setup Preparer View Data
        ' does the prep list have any members?
        If PrepsLB.CheckedItems.Count = 0 Then
            'setup preparer object to show on first box
            Calendar1.prepList = prepList
            ' With nothing checked, both lists hold only the logged user, so only that user's
            ' items are placed and no scrolling is needed.
            Calendar1.prepListFull = prepList
            Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.SinglePreparer
            ' Assigning ViewStart to itself reruns its setter, so the calendar rebuilds in the new
            ' mode before PlaceItems.
            Calendar1.ViewStart = Calendar1.ViewStart
            PlaceItems()
            setHighlights(Calendar1.calendarView)
            HScrollBar1.Visible = False
        Else

            'draw preparer names in list on first screen.
            Calendar1.prepListFull = PrepsLB.CheckedItems.Cast(Of String)().ToArray()
            Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.CheckedList

            'setup preparer names across top.
            HScrollBar1.Maximum = Calendar1.prepListFull.Count
            SetHScrollMinimum(Calendar1.prepsInView)
            HScrollBar1.LargeChange = 1
            HScrollBar1.SmallChange = 1
            Calendar1.scrollStart = 0
            Calendar1.scrollEnd = Calendar1.prepsInView - 1

            'setup viewbox to display right preparers
            Calendar1.SetPrepListView(prepList(0))

            ' In CheckedList mode, SetHScrollResize rereads the checked items, resets the scroll
            ' to the first columns, places the items and draws the highlights. That is why this
            ' branch does not call those itself.
            SetHScrollResize()
        End If

    End Sub

    ''' <summary>
    ''' Shows one preparer with the whole calendar month selected in MonthView1, and neither scroll
    ''' bar. setHighlights has no case for view 4, so no highlight ranges are drawn.
    ''' </summary>
    Private Sub SetCalendarToMonthly()
        Dim prepList() As String
        DTPPanel.Size = New Size(DTPPanel.Size.Width, 22)
        DailyViewTS.Checked = False
        WeeklyViewTS.Checked = False
        MonthlyViewTS.Checked = True
        PreparerView.Checked = False

        Me.MonthView1.SuspendLayout()
        VScrollBar1.Visible = False
        Panel4.Visible = True
        Panel3.Visible = False
        LastView = View.Monthly

        'Manage month
        Calendar1.calendarView = 4
        HScrollBar1.Visible = False

        'Setup Preparer view data
        Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.SinglePreparer
        prepList = {SelectedPrepCMB.Text}
        Calendar1.prepList = prepList

        'Setup Month view data
        MonthView1.SelectionMode = MonthView.MonthViewSelection.Month

        If MonthView1.SelectionStart = #12:00:00 AM# Then
            MonthView1.SelectionStart = Today
        End If
        ' Moves to the first of the month. On the 17th, AddDays(1 - 17) goes back 16 days.
        MonthView1.SelectionStart = MonthView1.SelectionStart.AddDays(1 - MonthView1.SelectionStart.Day)

        ' Adds the month's length minus one. From the 1st of a 30-day month it adds 29 days,
        ' ending on the 30th.
        MonthView1.SelectionEnd = MonthView1.SelectionStart.AddDays(DateTime.DaysInMonth(MonthView1.SelectionStart.Year, MonthView1.SelectionStart.Month) - 1)

        Me.MonthView1.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Handles ItemCreating, raised when the user creates an item directly on the calendar. Both
    ''' branches open the full appointment window and then cancel the calendar's own item, so new
    ''' appointments enter items only through ApptDetail.
    ''' </summary>
    Private Sub Calendar1_ItemCreated(ByVal sender As Object, ByVal e As Windows.Forms.Calendar.CalendarItemCancelEventArgs) Handles Calendar1.ItemCreating
        'Prevent small form created appointment from appearing
        Calendar1.stopDetail = True

        ' stopDetail, set above, makes the next ItemDoubleClick return at once and reset the flag,
        ' so creating an item does not also open a second window. An item with no preparer opens a
        ' blank appointment for its date. Otherwise the item itself is passed, with the extra Long
        ' choosing a different ApptDetail constructor.
        If String.IsNullOrEmpty(e.Item.preparer) Then
            Dim appForm As New ApptDetail(e.Item.Date, Me.Handle)

            appForm.ShowDialog()

            'cancel the default box
            e.Cancel = True
        Else
            Dim appForm As New ApptDetail(e.Item, Me.Handle, CLng(1))

            appForm.ShowDialog()

            'cancel the default box
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' Runs after an item is dragged or resized. The moved item is written first. A grouped item
    ''' that is not recurring then moves every group member to the same start and end. A recurring
    ''' item, grouped or not, moves its whole series to the new times of day. AlreadyUpdated keeps a
    ''' grouped, non-recurring item from being handled twice.
    ''' </summary>
    Private Sub Calendar1_ItemDatesChanged(ByVal sender As Object, ByVal e As Windows.Forms.Calendar.CalendarItemEventArgs) Handles Calendar1.ItemDatesChanged
        'catches items dragged to new locations and saves changes
        Dim AlreadyUpdated As Boolean = False
        ' iAmSaving stays set until every record is written, so the watcher does not reload the
        ' file partway through the update.
        iAmSaving = True

        SaveRecord(e.Item.recordNumber)

        'handles group flag updating
        If e.Item.groupFlag Then

            'item is grouped, check if it is also recurring before updating the whole group
            If e.Item.recurrenceGUID IsNot Nothing Then
                ' A grouped item with a non-blank recurrence GUID skips the group update and is
                ' handled as recurring below.
                If e.Item.recurrenceGUID.Trim <> "" Then
                    AlreadyUpdated = False
                Else
                    UpdateGroupMembers(e, e.Item.groupGUID)
                    AlreadyUpdated = True
                End If
            Else
                UpdateGroupMembers(e, e.Item.groupGUID)
                AlreadyUpdated = True
            End If
        End If

        'adjust recurrence
        If e.Item.recurrenceGUID IsNot Nothing And AlreadyUpdated = False Then
            If e.Item.recurrenceGUID.Trim <> "" Then
                UpdateRecurMembers(e, e.Item.recurrenceGUID)
            End If
        End If

        iAmSaving = False
        ' Redraws from items, so moved group and series members appear in their new places.
        PlaceItems()
    End Sub

    ''' <summary>
    ''' Acts only when the dragged item is still inside the view's date range. Each member sharing
    ''' the groupGUID, the dragged item included, takes its exact start and end and is written back.
    ''' </summary>
    Private Sub UpdateGroupMembers(ByRef e As CalendarItemEventArgs, ByVal GroupGUID As String)
        'group item is registered, update the other members of the group
        Dim StartDate, EndDate As Date
        Dim StartTime, EndTime As String

        If e.Item.IsOnViewDateRange Then

            'get date
            StartDate = e.Item.StartDate
            EndDate = e.Item.EndDate

            'get times
            StartTime = e.Item.StartDate.ToShortTimeString
            EndTime = e.Item.EndDate.ToShortTimeString

            'loop to update members date w/ list of calendar objects which match group GUID
            For Each itemMember As CalendarItem In items.FindAll(Function(x) x.groupGUID = GroupGUID)
                itemMember.StartDate = e.Item.StartDate
                itemMember.EndDate = e.Item.EndDate
                SaveRecord(itemMember.recordNumber)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Keeps each series member on its own day but gives it the dragged item's times. If a 9:00 to
    ''' 10:00 series is dragged to 14:00 to 15:00, an occurrence on another day becomes 14:00 to
    ''' 15:00 on that day.
    ''' </summary>
    Private Sub UpdateRecurMembers(ByRef e As CalendarItemEventArgs, ByVal RecurGUID As String)
        'recurring item handles date/time change
        Dim StartDate, EndDate As Date

        If e.Item.IsOnViewDateRange Then

            'get date
            StartDate = e.Item.StartDate
            EndDate = e.Item.EndDate

            'get times
            Dim StartTime As String = e.Item.StartDate.ToShortTimeString
            Dim EndTime As String = e.Item.EndDate.ToShortTimeString

            'batch update all items w/ recurrence GUID
            Dim recurrList As New List(Of CalendarItem)
            recurrList = items.FindAll(Function(x) x.recurrenceGUID = RecurGUID)

            'cycle thorugh list to update each item's time & date
            For Each Element As CalendarItem In recurrList

                'save record
                With Element
                    ' Date and time are joined as text and parsed back with CDate, so the short
                    ' date and time formats both come from the current culture. The end keeps its
                    ' own date, so an item ending on a later day still does.
                    .StartDate = CDate(Element.StartDate.ToShortDateString & " " & StartTime)
                    .EndDate = CDate(Element.EndDate.ToShortDateString & " " & EndTime)

                    ' Each member is written separately, so a series of n items opens the file n
                    ' times.
                    SaveRecord(.recordNumber)

                End With
            Next
        End If

    End Sub

    ''' <summary>
    ''' Deleting on the calendar uses the single-item overload, which flags the record rather than
    ''' removing it.
    ''' </summary>
    Private Sub Calendar1_ItemDeleted1(ByVal sender As Object, ByVal e As System.Windows.Forms.Calendar.CalendarItemEventArgs) Handles Calendar1.ItemDeleted
        DeleteAppointment(e.Item.recordNumber)
    End Sub


    ''' <summary>
    ''' A soft delete: the record keeps its slot in the file, so other records' positions do not
    ''' move. The group link is cleared, so later group operations no longer reach this item.
    ''' </summary>
    Public Sub DeleteAppointment(ByVal p1 As Long)


        items(p1).deleted = True
        items(p1).groupFlag = False
        items(p1).groupGUID = ""

        'save record w/ delete flaag
        SaveRecord(p1)

        PlaceItems()
    End Sub

    ''' <summary>
    ''' Deletes the whole group: every item sharing items(p1).groupGUID is flagged and written, p1
    ''' included. The Long second argument is what separates this overload from the Date one further
    ''' down.
    ''' </summary>
    Public Sub DeleteAppointment(ByVal p1 As Long, ByVal groupFlag As Long)
        'sets the appointment and all members of its group to deleted
        items(p1).deleted = True
        For Each item In items.FindAll(Function(x) x.groupGUID = items(p1).groupGUID)


            item.deleted = True

            'save record w/ delete flaag
            SaveRecord(item.recordNumber)
        Next

        PlaceItems()
    End Sub

    ''' <summary>
    ''' Deletes only the members of p1's group whose start equals GroupStartDate exactly.
    ''' </summary>
    Public Sub DeleteAppointment(ByVal p1 As Long, ByVal groupFlag As Long, ByVal GroupStartDate As Date)
        'delete single item and all members of group w/ same time changes
        For Each item In items.FindAll(Function(x) x.StartDate = GroupStartDate And x.groupGUID = items(p1).groupGUID)
            item.deleted = True

            'save record w/ delete flaag
            SaveRecord(item.recordNumber)
        Next

        PlaceItems()
    End Sub

    ''' <summary>
    ''' Narrows the match further to the one preparer prep. The preparer is compared as stored, so
    ''' case matters.
    ''' </summary>
    Public Sub DeleteAppointment(ByVal p1 As Long, ByVal GroupStartDate As Date, ByVal prep As String)
        'delete single item and all members of group w/ same time changes
        For Each item In items.FindAll(Function(x) x.StartDate = GroupStartDate And x.groupGUID = items(p1).groupGUID _
                                           And x.preparer = prep)
            item.deleted = True

            'save record w/ delete flaag
            SaveRecord(item.recordNumber)
        Next

        PlaceItems()
    End Sub

    ''' <summary>
    ''' Deletes each member of p1's series that starts at or after RecurStartDate. Given the date of
    ''' a weekly series' third occurrence, the first two occurrences remain.
    ''' </summary>
    Public Sub DeleteAppointment(ByVal p1 As Long, ByVal RecurStartDate As Date)
        items(p1).deleted = True


        'delete items after recurring item
        For Each item In items.FindAll(Function(x) x.recurrenceGUID = items(p1).recurrenceGUID)
            If item.StartDate >= RecurStartDate Then
                item.deleted = True

                'save record w/ delete flaag
                SaveRecord(item.recordNumber)
            End If
        Next

        PlaceItems()
    End Sub


    ''' <summary>
    ''' Writes one appointment back into its fixed-width slot. FileHelpers turns the item into a
    ''' record string, and WriteRecord is then retried until it succeeds, 100 ms apart. The watcher
    ''' is paused meanwhile, so the write is not read back as an outside change.
    ''' </summary>
    Public Sub SaveRecord(ByVal recordNumber As Integer)
        'pause the file watcher while writing
        If Not FileWatcherPauseBW.IsBusy Then
            ' The pause worker turns FileSystemWatcher1 off for five seconds. If a pause is
            ' already running, that one is reused.
            FileWatcherPauseBW.RunWorkerAsync()
        End If

        Dim appList(0) As Appointment
        appList(0) = items(recordNumber).GetAppointment
        Dim engine As New FileHelperEngine(Of Appointment)
        engine.NewLineForWrite = vbCrLf   ' records are CRLF-ended (fixed width) on every system
        Dim result As String

        'turns object list into a record string
        result = engine.WriteString(appList)

        ' failCount runs from 0 to 20, which gives 21 tries over about 2.1 seconds before the user
        ' is asked. Yes sets failCount to 0, Next then makes it 1, and 20 more tries follow. No
        ' reloads the file from disk and leaves the loop, so this record's change is not written.
        Dim MaxFail As Long = 20
        For failCount As Long = 0 To MaxFail
            'calls filestream
            If WriteRecord(recordNumber, result) Then
                'success 
                Exit Sub
            End If
            Threading.Thread.Sleep(100)
            If failCount = MaxFail Then
                If MsgBoxResult.Yes = MsgBox("Appointment file is in use would you like to continue waiting?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "File In Use") Then
                    failCount = 0
                Else
                    'because of issue w/ appointment file being in use, reload the scheduler
                    LoadSCH()

                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' writes a record into the appointment file
    ''' </summary>
    ''' <param name="recordNumber"></param>
    ''' <param name="fileString"></param>
    ''' <remarks></remarks>
    Private Function WriteRecord(ByVal recordNumber As Integer, ByVal fileString As String) As Boolean
        Dim writeStream As Stream = Nothing
        Dim FileData() As Byte
        Dim retFlag As Boolean

        If IsNothing(fileString) Then
            MsgBox("FileString was blank.")
        End If

        ' ASCII encoding gives one byte per character, so the string length used for the offset
        ' equals the record's byte length. Characters outside ASCII become '?'.
        FileData = System.Text.Encoding.ASCII.GetBytes(fileString)
        ' OpenOrCreate with write access and ReadWrite sharing lets this write go ahead while
        ' readers keep the file open. An open or write that throws, for example while another
        ' process holds the file without sharing, lands in the Catch and returns False, so
        ' SaveRecord retries.
        Try

            'open the appointment file
            writeStream = Me.ItemsFile.Open(System.IO.FileMode.OpenOrCreate, _
                                                System.IO.FileAccess.Write, _
                                                System.IO.FileShare.ReadWrite)

            'this sets the filestream postions to write to
            writeStream.Seek(recordNumber * fileString.Length, SeekOrigin.Begin)
            ' The offset counts whole records, line ending included. With 300-character records,
            ' record 3 begins at byte 900 and overwrites exactly its own slot.
            writeStream.Write(FileData, 0, FileData.Length)
            retFlag = True

        Catch ex As Exception
            retFlag = False
        Finally
            ' A failure while flushing or closing also returns False, so that record is written
            ' again on the next try.
            Try
                If Not IsNothing(writeStream) Then
                    writeStream.Flush()
                    writeStream.Close()
                    writeStream.Dispose()

                End If

            Catch ex As Exception
                retFlag = False

            End Try
        End Try

        Return retFlag
    End Function

    ''' <summary>
    ''' A double-click that follows ItemCreating is swallowed once through stopDetail. An item whose
    ''' text contains "private", in any case, opens only for its own preparer. Other items open in
    ''' ApptDetail, and a slot whose text is empty or "0 : " opens a new appointment for its date.
    ''' </summary>
    Private Sub Calendar1_ItemDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.Calendar.CalendarItemEventArgs) Handles Calendar1.ItemDoubleClick
        'check if the small form is to show.
        If Calendar1.stopDetail Then
            Calendar1.stopDetail = False
            Exit Sub
        End If

        'If the selected block is private, only let the prepare click/change it
        If e.Item.Text.ToLower.Contains("private") Then
            'If the block is designated private, we will only let the preparer assigned to the appointment
            'change it.
            If loggedUser.ToLower <> e.Item.preparer.ToLower Then
                MsgBox("Only the preparers assigned to a Private appointment can view or modify the details.", MsgBoxStyle.OkOnly, "MibeRex")
                Exit Sub
            End If
        End If

        'Setting appointment form up
        If e.Item.Text <> "" And e.Item.Text <> "0 : " Then
            'open appointment window when existing block clicked
            Dim appForm As New ApptDetail(e.Item, Me.Handle)

            appForm.ShowDialog()
        Else
            'open appointment window when blank block clicked
            Dim appForm As New ApptDetail(e.Item.Date, Me.Handle)

            appForm.ShowDialog()

        End If


    End Sub

    ''' <summary>
    ''' Imports appointment file data into What's On Screen
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadSCH()
        Dim engine As FileHelpers.FileHelperEngine(Of Appointment)
        Dim succRecs() As Appointment
        'tries to read the data file


        If Me.ItemsFile.Exists Then

            'clear items
            items.Clear()

            'loading flag
            iAmSaving = True

            ' Reading replaces the whole list, so list positions again match the file's record
            ' numbers. iAmSaving, set just above, keeps the watcher from reloading while the list
            ' is empty and being refilled.
            engine = New FileHelperEngine(Of Appointment)
            engine.NewLineForWrite = vbCrLf
            engine.Encoding = System.Text.Encoding.ASCII   ' as WriteRecord writes them: no byte-order mark
            ' SaveAndContinue collects unreadable records instead of throwing, and ReadFile
            ' returns only the records it could read.
            engine.ErrorManager.ErrorMode = FileHelpers.ErrorMode.SaveAndContinue

            'datafile name
            succRecs = engine.ReadFile(Me.ItemsFile.FullName)

            'check for import errors
            If engine.ErrorManager.HasErrors Then

                ' Each bad record gets its own message box, with NUL characters shown as spaces.
                For Each err As FileHelpers.ErrorInfo In engine.ErrorManager.Errors
                    Dim str As New StringBuilder

                    str.Append("There was an error reading record number ")
                    str.Append(err.LineNumber.ToString + " This appointment will need to be re-entered.  ")
                    str.Append(" record contents: ")
                    str.Append(vbCrLf)
                    str.Append(err.RecordString.Replace(Chr(0), " ").Trim)
                    MsgBox(str.ToString)
                Next

                ' Rewrites the file with only the readable records. Each dropped record moves
                ' every later record up one slot, and the positions in items then match the
                ' rewritten file.
                engine.WriteFile(Me.ItemsFile.FullName, succRecs)


            End If

            ' Each record becomes a CalendarItem bound to Calendar1, appended in file order.
            For Each succRec As Appointment In succRecs
                'converts scheduler appointment file into a system.windows.forms.calendar.calendar item for list view.
                Dim x As New System.Windows.Forms.Calendar.CalendarItem(Calendar1, succRec)

                'clean up bad data.
                If (x.recurrenceGUID <> "" AndAlso x.recurrenceGUID(0) = ChrW(0)) Then   ' a blank field reads as ""
                    ' A GUID starting with a NUL character is cleared, so the group and recurrence
                    ' checks elsewhere treat it as absent.
                    x.recurrenceGUID = ""
                End If

                If (x.groupGUID <> "" AndAlso x.groupGUID(0) = ChrW(0)) Then   ' a blank field reads as ""
                    x.groupGUID = ""
                End If

                'set locked to be a group if it was batched (needs it)
                If x.batch Then
                    ' A batch item with a group GUID is flagged as grouped. It then draws in the
                    ' group colour and moves and deletes along with its group.
                    If x.groupGUID.Trim <> "" Then
                        x.groupFlag = True
                    End If
                End If

                items.Add(x)
            Next

            ' The list is drawn before the watcher block is released.
            PlaceItems()

            iAmSaving = False
        End If
    End Sub


    ''' <summary>
    ''' A close during Form1_Load, whether on shutdown, a cancelled login or missing setup, skips
    ''' saving, so the stored placement and preparer list are kept.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not bOnLoad Then
            SavePriorSettings()
        End If
    End Sub

    Private Sub Form1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'Shortcut keys

        If e.Control Then
            ' The Ctrl shortcuts call the same handlers as the buttons; Ctrl+U and other keys do
            ' nothing.
            Select Case e.KeyCode
                Case Keys.N   'New Appt
                    Me.NewApptBTN_Click(sender, e)
                Case Keys.S   'Search for Appt
                    Me.SearchBTN_Click(sender, e)
                Case Keys.P   'Print Appt
                    Me.PrintBTN_Click(sender, e)
                Case Keys.R   'Reports
                    Me.ReportsBTN_Click(sender, e)
                Case Keys.E   'Export to Excel
                    Me.ExportBTN_Click(sender, e)
                Case Keys.T   'Setup 
                    Me.SetupBTN_Click(sender, e)
                Case Keys.X   'Batch 
                    Me.GenerateBatchAppointmentsToolStripMenuItem_Click(sender, e)
                Case Keys.U
                Case Else

            End Select
        End If

        If e.Alt Then
        End If

        If e.KeyCode = Keys.Escape Then
            Exit Sub
        End If


        If e.KeyCode = Keys.F1 Then
            'Open help file here
            Me.HelpBTN_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Reads fixed positions from the tax program's setup file. Characters 0 to 255, trimmed, give
    ''' pdataPath. The two characters at offset 1224, trimmed, are put in front of the fixed
    ''' schedule subfolder to form schedDir. The file must hold at least 1226 characters, or
    ''' Substring throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub ReadTaxSetupFile(ByVal taxsetupPath As String)
        'This reads in the Taxsetup.dat file to gather all 2nd level directory paths.  This is done so
        'changes to this file do not affect the code in the FT.EXE file.
        Dim MyReader As StreamReader
        Dim mystring As String

        MyReader = FileIO.FileSystem.OpenTextFileReader(taxsetupPath)

        mystring = MyReader.ReadToEnd()
        MyReader.Close()
        pdataPath = mystring.Substring(0, 256).Trim

        'Setup pickups Path
        If pdataPath.Contains("#") Then
            ' When a "#" is present, trailing backslashes and then trailing "#" are cut: "\PD\#\"
            ' becomes "\PD\".
            pdataPath = pdataPath.TrimEnd("\"c).TrimEnd("#"c)
        End If

        If pdataPath.StartsWith("\") Then
            ' A path starting with "\" is made absolute on the executable's drive. With exeDir
            ' under C:\, "\PD\" becomes "C:\PD\".
            pdataPath = System.IO.Path.GetPathRoot(exeDir).TrimEnd("\"c) & pdataPath
        End If

        'Setup Schedule Path
        schedDir = mystring.Substring(1224, 2).Trim & System.IO.Path.DirectorySeparatorChar & System.IO.Path.Combine("BELRITEC14", "SCHEDULE") & System.IO.Path.DirectorySeparatorChar
        ' The same applies to schedDir. When the two characters are blank, the path starts with
        ' "\" and takes the executable's drive.
        If schedDir.StartsWith("\") Then
            schedDir = System.IO.Path.GetPathRoot(exeDir).TrimEnd("\"c) & schedDir
        End If
    End Sub

    ''' <summary>
    ''' Startup order: read the arguments, handle SHUTDOWN and UPDATE, find the schedule directory,
    ''' then read the user's settings. Next it either starts reminders and closes, or logs in, fills
    ''' the preparer lists, opens the appointment file and restores the last session. schedDir and
    ''' loggedUser must be set before ReadSettings, which builds its path from both.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mainI As Integer = 0
        Dim loginWindow As New LoginScreen
        Dim passList As String = ""
        Dim login As String = ""
        Dim independentOpen As Boolean = False
        bOnLoad = True

        'set directory data is stored
        exeDir = System.Windows.Forms.Application.StartupPath


        'pass variables from exe call / batch file into forms 
        'to know what to do next
        Dim commands() As String = Environment.GetCommandLineArgs

        ' commands(0) is the executable path, so commands(1) is the first real argument: a login
        ' name, SHUTDOWN or UPDATE. Exactly one argument only starts reminders; none leaves login
        ' empty, so the login window is shown.
        If commands.Count > 1 Then

            If commands(1) <> "" Then
                login = commands(1).ToLower
            End If

            If commands.Count > 2 Then

                If commands(2).ToUpper <> "START" Then
                    bIsSSNum = True
                    SSNum = commands(2).Trim
                End If
            Else
                independentOpen = True
            End If
        End If

        ' A Close inside Load still lets Shown run on some platforms, which is why Form1_Shown
        ' checks IsDisposed.
        If login.ToUpper = "SHUTDOWN" Then
            Me.Close()
        ElseIf login.ToUpper = "UPDATE" Then
            If isRunning("Reminder") Then
                Process.Start(System.IO.Path.Combine(exeDir, "Reminder.exe"), "SHUTDOWN")
            End If
            Me.Close()
        Else
            loggedUser = login

            'Gather script info in setup from FT.EXE
            Dim taxsetupPath As String = System.IO.Path.Combine(Replace(exeDir, "DDM", "", Compare:=CompareMethod.Text), "cf", "Config.14")
            ' Where the scheduler is not in the tax program's folder, the tax program's own (as below).
            If Not My.Computer.FileSystem.FileExists(taxsetupPath) Then taxsetupPath = System.IO.Path.Combine("..", "cf", "Config.14")
            If My.Computer.FileSystem.FileExists(taxsetupPath) Then
                ReadTaxSetupFile(taxsetupPath)
            Else
                ' Without a setup file, the schedule folder is this fixed path on the executable's
                ' drive.
                schedDir = "\BELRITEC14\SCHEDULE\"
                schedDir = System.IO.Path.GetPathRoot(exeDir).TrimEnd("\"c) & schedDir
            End If

            'Setup schedule instance defaults
            ReadSettings()

            ' A launch with only a login starts Reminder.exe with "user|schedule directory" when
            ' reminders are on. The form then closes without showing the scheduler.
            If independentOpen Then
                If Not IsNothing(settings.RemindersOnOff) Then
                    If settings.RemindersOnOff Then
                        Process.Start(System.IO.Path.Combine(exeDir, "Reminder.exe"), loggedUser & "|" & schedDir)
                    End If
                End If

                Me.Close()
                Exit Sub
            End If


            'Setup
            If Not My.Computer.FileSystem.FileExists(System.IO.Path.Combine(Replace(schedDir, "SCHEDULE", "CF", Compare:=CompareMethod.Text), "TAXPREP")) Then
                ' Reached when there is no TAXPREP file in the folder found by replacing SCHEDULE
                ' with CF in schedDir, ignoring case.
                MsgBox("The Belritec Tax Software has not yet been setup.  Please open the Belritec Tax Software and add preparers under Setup>Preparers.", MsgBoxStyle.Critical, "Files Missing")
                Me.Close()

            Else

                'Check login id and password
                Do While mainI < 1
                    ' A login handed over by the caller is sent with a fixed marker in place of a
                    ' password. A login typed in the window sends "id|password".
                    If login <> "" Then
                        mainI = 1
                        passList = login & "|&%PASSEDFROM!~TAXSOFTWARE%&"
                        loggedUser = login
                    Else
                        If Not String.IsNullOrEmpty(My.Settings.LastLoggedUser) Then
                            loginWindow.IDTXT.Text = My.Settings.LastLoggedUser
                        End If
                        loginWindow.ShowDialog()
                        If (loginWindow.DialogResult = Windows.Forms.DialogResult.Cancel) Then
                            Me.Close()
                            Exit Sub
                        End If
                        If String.IsNullOrEmpty(loginWindow.IDTXT.Text) Then
                            MsgBox("Please enter a user name.")
                            Continue Do
                        End If

                        passList = loginWindow.IDTXT.Text & "|" & loginWindow.PWDTXT.Text
                    End If

                    Try

                        ' The result decides the outcome: 0 means a wrong ID or password, below 0
                        ' means no scheduler access, and 1 or more means logged in.
                        mainI = EXTSCHED(passList)
                    Catch ex As Exception
                        MsgBox("EX = " & ex.Message)
                    End Try

                    If (mainI = 0) Then
                        MsgBox("Invalid preparer ID or password.", MsgBoxStyle.Critical, "Login Failed")
                    ElseIf (mainI < 0) Then
                        MsgBox("This preparer ID does not have access rights to the Scheduler.", MsgBoxStyle.Critical, "Login Failed")
                    End If
                    If login <> "" Then
                        ' A preparer the tax program passed that the DLL refuses logs in at the window instead.
                        If (mainI < 1) Then login = ""
                    Else
                        loggedUser = loginWindow.IDTXT.Text.Trim
                    End If
                    If (mainI < 1) Then
                        Continue Do
                    End If
                    ' Remembered so the login window is prefilled with this user next time.
                    My.Settings.LastLoggedUser = loggedUser
                    Exit Do
                Loop
                'Scrub the Preppers Listbox clean
                PrepsLB.Items.Clear()

                If Not (String.IsNullOrEmpty(passList)) Then
                    ' After the call, passList holds whatever the DLL left in it. Each non-blank
                    ' "|"-separated entry, trimmed and lower cased, becomes a preparer in PrepsLB.
                    For Each prepShortName In passList.Split("|"c)
                        If prepShortName.ToLower.Trim() <> "" Then PrepsLB.Items.Add(prepShortName.ToLower.Trim())
                    Next
                End If

                'Recheck if the config.dat was opened during the opening sequence
                If (My.Computer.FileSystem.FileExists(System.IO.Path.Combine("..", "cf", "Config.14"))) Then
                    ' A setup file found through the relative path is read again, so its paths win
                    ' over those found earlier.
                    ReadTaxSetupFile(System.IO.Path.Combine("..", "cf", "Config.14"))
                End If

                'Set file import covers and folder location
                ItemsFile = New IO.FileInfo(System.IO.Path.Combine(schedDir, "appts.sch"))

                'Watch the appointment file for changes
                FileSystemWatcher1.Path = ItemsFile.DirectoryName
                ' The watcher reports changes to appts.sch only, in the schedule folder.
                FileSystemWatcher1.Filter = "appts.sch"
                iAmSaving = False

                ' Read again because the login window may have changed loggedUser, and settings
                ' are kept per user.
                ReadSettings()

                'Removes Horizontal Scrollbar items that are not in use.
                HScrollBar1.Visible = False
                Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.SinglePreparer

                'Clear out the preparer names list in the appointment viewer window
                SelectedPrepCMB.Items.Clear()
                ' The same lower-case preparer names fill both the calendar's active list and the
                ' combo.
                If PrepsLB.Items.Count > 0 Then
                    Calendar1.prepList = PrepsLB.Items.Cast(Of String)().ToArray()
                    SelectedPrepCMB.Items.AddRange(PrepsLB.Items.Cast(Of String)().ToArray())
                End If
                ' Order matters here. Items are loaded before SetPreparer selects the user.
                ' GetPriorSettings then restores the window placement, the checked preparers and
                ' loggedUser from the last session. bOnLoad is cleared last, so combo changes
                ' raised along the way do not rebuild the view.
                LoadSCH()
                SetPreparer(loggedUser)
                GetPriorSettings()
                PriorSize = Me.Size
                bOnLoad = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes prep the logged user and the only active preparer. Reminder.exe is started with
    ''' "user|schedule directory" on every call while reminders are on. Selecting the combo entry
    ''' raises SelectedPrepCMB_SelectedIndexChanged, which rebuilds the view once loading is
    ''' finished.
    ''' </summary>
    Public Sub SetPreparer(ByVal prep As String)
        'set user
        loggedUser = prep

        If settings.RemindersOnOff Then
            Process.Start(System.IO.Path.Combine(exeDir, "Reminder.exe"), loggedUser & "|" & schedDir)
        End If

        'set selected person in combo box
        Me.SelectedPrepCMB.SelectedIndex = SelectedPrepCMB.Items.IndexOf(loggedUser.ToLower)

        'set active preparer list - only one preparer in list
        Dim activelist() As String = {loggedUser}
        Calendar1.prepList = activelist

    End Sub

    ''' <summary>
    ''' Rebuilds Calendar1.Items from items. An item is shown when it falls in the view range, is
    ''' not deleted, and its lower-cased preparer is in prepList; it takes the group or appointment
    ''' colour from settings. Outside preparer view (calendarView 3), only the first group member
    ''' found at a given start is added, so four preparers booked together at 9:00 appear once.
    ''' </summary>
    Public Sub PlaceItems()
        Calendar1.Items.Clear()

        For Each item As CalendarItem In items
            If (Calendar1.ViewIntersects(item)) And (Not item.deleted) AndAlso Calendar1.prepList.Contains(item.preparer.ToLower) Then
                If item.groupFlag Then


                    If Not IsNothing(settings) Then
                        item.BackgroundColor = settings.GroupAppointmentColor
                    End If

                    ' FindIndex returns -1 when no item already shown has this start and
                    ' groupGUID.
                    Dim TempIndex As Integer = Calendar1.Items.FindIndex(Function(x) x.StartDate = item.StartDate And x.groupGUID = item.groupGUID)

                    'show only one member of a group per time slot, except in preparer view
                    If (Calendar1.calendarView = 3) Or (TempIndex = -1) Then
                        Calendar1.Items.Add(item)
                    End If

                Else


                    If Not IsNothing(settings) Then
                        item.BackgroundColor = settings.AppointmentColor
                    End If

                    Calendar1.Items.Add(item)

                End If
            End If
        Next
    End Sub

    'watches for data file changes
    Private Sub FileSystemWatcher1_Changed(ByVal sender As System.Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Changed
        'watches appointment file for changes
        If Not iAmSaving Then
            ' A write by another instance reloads the whole file. This instance's own writes are
            ' skipped through iAmSaving.
            LoadSCH()
        End If

        ' After any change the watcher is paused for five seconds, which absorbs the further
        ' events from the same write, so one save does not cause several reloads.
        If Not Me.FileWatcherPauseBW.IsBusy Then
            'makes sure watcher does not incite a problem when it notices the data was refreshed on the screen
            Me.FileWatcherPauseBW.RunWorkerAsync()
        End If
    End Sub

    Private Sub MonthView1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MonthView1.MouseClick
        ' For the day, week and preparer views, setHighlights also calls PlaceItems.
        setHighlights(Calendar1.calendarView)
    End Sub

    Private Sub MonthView1_SelectionChanged(sender As Object, e As EventArgs) Handles MonthView1.SelectionChanged
        ' Acts only on a selection whose end is later than its start and less than 33 days after
        ' it. A 31-day month, whose end is 30 days after its start, passes.
        If MonthView1.SelectionEnd > MonthView1.SelectionStart Then
            If MonthView1.SelectionEnd - MonthView1.SelectionStart < New TimeSpan(33, 0, 0, 0) Then

                ' lockOtherDTP breaks the loop with TopDTP_ValueChanged. Whichever side starts a
                ' change holds the lock, so the other side's handler does nothing.
                If Not lockOtherDTP Then
                    'keep the date picker in step
                    lockOtherDTP = True
                    Me.TopDTP.Value = MonthView1.SelectionStart
                    lockOtherDTP = False
                End If

                'Manage month
                Calendar1.SetViewRange(MonthView1.SelectionStart, MonthView1.SelectionEnd)
                PlaceItems()

                MonthView1.ResumeLayout()

                'hack to make monthview stay
                If (Calendar1.calendarView = 1 Or Calendar1.calendarView = 3) And Not bNotLastView Then
                    ' While bNotLastView is False, the day and preparer views record the selected
                    ' start in LastViewDate, where SetCalendarToDaily and SetCalendarToPreparer
                    ' restore the selection from.
                    If MonthView1.SelectionMode <> MonthView.MonthViewSelection.Month Then
                        MonthView1.LastViewDate = MonthView1.SelectionStart
                    End If
                End If

                If Calendar1.calendarView = 2 And Not bNotLastView Then
                    If MonthView1.SelectionMode <> MonthView.MonthViewSelection.Month Then
                        MonthView1.LastViewDate = MonthView1.SelectionStart
                    End If
                    ' In week view, the new selection becomes the first day of the scroll range,
                    ' and SetHScrollResize lays out the columns from there.
                    Calendar1.HScrollStart = MonthView1.SelectionStart
                    Calendar1.HScrollEnd = Calendar1.HScrollStart.Date.AddDays(6)
                    SetHScrollResize()
                End If

            End If
        End If
    End Sub

    Private Sub DailyViewTS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DailyViewTS.Click
        SetCalendarToDaily()
    End Sub

    Private Sub WeeklyViewTS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WeeklyViewTS.Click
        SetCalendarToWeekly()
    End Sub

    Private Sub MonthlyViewTS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonthlyViewTS.Click
        SetCalendarToMonthly()
    End Sub



    Private Sub TBProforma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub TBDataEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub TBOrganizer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Close()
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub


    Private Sub PreparerView_Click(sender As Object, e As EventArgs) Handles PreparerView.Click
        SetCalendarToPreparer()
    End Sub

    ''' <summary>
    ''' Reads the first record of the user's .set file through FileHelpers and applies it with
    ''' SetSettings. A missing file, a Nothing result or a read error falls back to
    ''' SetDefaultSettings. An empty file leaves settings as a new SchedulerSettings with nothing
    ''' applied.
    ''' </summary>
    Private Sub ReadSettings()
        settings = New SchedulerSettings
        Dim settingsPath As String = schedDir & loggedUser & ".set"

        If My.Computer.FileSystem.FileExists(settingsPath) Then
            Try
                Dim engine As New FileHelperEngine(GetType(SchedulerSettings))
                Dim answers() As SchedulerSettings
                answers = CType(engine.ReadFile(settingsPath), SchedulerSettings())

                If Not IsNothing(answers) Then
                    If answers.Length > 0 Then
                        settings = answers(0)
                        SetSettings()
                    End If
                Else

                    SetDefaultSettings()
                End If


            Catch
                MsgBox("Unable to read settings file for " & loggedUser & ".set.  Default settings will be used.  Settings can be reset by going to Setup.", MsgBoxStyle.Critical, "MibeRex")
                SetDefaultSettings()
            End Try

        Else
            SetDefaultSettings()
        End If
    End Sub

    ''' <summary>
    ''' Window resize event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Form1_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        ' Only the column views depend on width, and a ResizeEnd that left the size unchanged is
        ' skipped.
        If Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.FullPreparerList Or Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.CheckedList Then
            If Me.Size.Height <> PriorSize.Height Or Me.Size.Width <> PriorSize.Width Then
                SetHScrollResize()
            End If
        End If


        PriorSize = Me.Size
    End Sub

    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim apptForm As ApptDetail
        Dim startPos As System.Drawing.Point
        Dim sPrep As String
        If IsDisposed Then Return   ' closed in Load (Mono still raises Shown then)
        ReadSettings()
        ' WhichCalendar uses the View numbering: 0 daily, 1 weekly, 2 monthly, 3 preparer. Any
        ' other value falls back to the daily view.
        Select Case settings.WhichCalendar
            Case 0 To 3
                Select Case settings.WhichCalendar
                    Case 0
                        SetCalendarToDaily()
                    Case 1
                        SetCalendarToWeekly()
                    Case 2
                        SetCalendarToMonthly()
                    Case 3
                        SetCalendarToPreparer()
                End Select
            Case Else
                SetCalendarToDaily()
        End Select

        ' The scroll bar holds the negated offset, so an offset of -16 puts the bar at 16.
        VScrollBar1.Value = -1 * Calendar1.TimeUnitsOffset

        MonthView1.Font = Font

        ' A launch that carried an SSNum value opens its new appointment for the logged user once
        ' the window is visible. The flag is then cleared so this happens only once.
        If bIsSSNum Then
            startPos = New System.Drawing.Point
            sPrep = loggedUser
            apptForm = New ApptDetail(Now, sPrep, SSNum, Me.Handle, False, startPos)
            apptForm.ShowDialog()
            apptForm.Dispose()
            bIsSSNum = False
        End If
        ItemToolTip.SetToolTip(Calendar1, "Calendar")
    End Sub

    Private Sub VScrollBar1_Scroll(sender As Object, e As ScrollEventArgs) Handles VScrollBar1.Scroll
        ' The inverse of the mapping set up in Form1_Shown.
        Calendar1.TimeUnitsOffset = -1 * VScrollBar1.Value
    End Sub

    ''' <summary>
    ''' The last mouse position inside Calendar1, used to tell real movement from repeated MouseMove
    ''' events at the same point.
    ''' </summary>
    Dim priorLoc As System.Drawing.Point

    Private Sub Calendar1_ItemMouseHover(ByVal sender As Object, ByVal e As System.Windows.Forms.Calendar.CalendarItemEventArgs) Handles Calendar1.ItemMouseHover
        ' Shows the item's text 8 pixels right of and 5 below the cursor, unless the control's own
        ' tooltip already shows that text.
        If Not (ItemToolTip.GetToolTip(DirectCast(sender, Control)) = e.Item.Text) Then
            ItemToolTip.Show(e.Item.Text, CType(sender, IWin32Window), Calendar1.PointToClient(MousePosition).X + 8, Calendar1.PointToClient(MousePosition).Y + 5)
        End If
    End Sub

    Private Sub Calendar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Calendar1.MouseMove
        If Not IsNothing(priorLoc) Then

            ' Tooltips are cleared once the mouse moves, except while the previous position still
            ' has X or Y at 0, as on the first move.
            If priorLoc.X <> 0 And priorLoc.Y <> 0 And priorLoc <> e.Location Then
                ItemToolTip.RemoveAll()

            End If

        End If

        priorLoc = e.Location


    End Sub

    Private Sub Calendar1_MouseHover(sender As Object, e As EventArgs) Handles Calendar1.MouseHover

    End Sub

    Private Sub Calendar1_Scroll(sender As Object, e As MouseEventArgs) Handles Calendar1.MouseWheel
        ' The value is copied only when it lies strictly between Minimum and Maximum, because
        ' assigning an out-of-range value to ScrollBar.Value throws.
        If (-1 * Calendar1.TimeUnitsOffset) > VScrollBar1.Minimum And (-1 * Calendar1.TimeUnitsOffset) < VScrollBar1.Maximum Then
            VScrollBar1.Value = -1 * Calendar1.TimeUnitsOffset
        End If

    End Sub


    Private Sub CollapseBTN_Click(sender As Object, e As EventArgs) Handles CollapseBTN.Click
        If CollapseBTN.Text = "<" Then
            ' The splitter toggles between 22 and 242 pixels, and the arrow text records which
            ' state is current. The calendar's width changes with it, so the columns are
            ' recomputed.
            SplitContainer1.SplitterDistance = 22
            CollapseBTN.Text = ">"
        Else
            SplitContainer1.SplitterDistance = 242
            CollapseBTN.Text = "<"

        End If
        SetHScrollResize()
    End Sub

    Private Sub SelectedPrepCMB_MouseClick(sender As Object, e As MouseEventArgs) Handles SelectedPrepCMB.MouseClick

    End Sub

    Private Sub SelectedPrepCMB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SelectedPrepCMB.SelectedIndexChanged
        ' Combo changes raised during loading are ignored. After loading, the current view is
        ' rebuilt for the chosen preparer.
        If Not bOnLoad Then
            Select Case LastView
                Case View.Daily
                    SetCalendarToDaily()
                Case View.Weekly
                    SetCalendarToWeekly()
                Case View.Preparer
                    SetCalendarToPreparer()
                Case View.Monthly
                    SetCalendarToMonthly()
                Case Else
                    SetCalendarToDaily()
            End Select
        End If
    End Sub


    Private Sub ExitBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitBTN.Click
        Me.Close()
    End Sub

    Private Sub SearchBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchBTN.Click
        Dim AppChoice As New AppointmentSearch(Me.Handle)
        AppChoice.ShowDialog()
    End Sub

    Private Sub NewApptBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewApptBTN.Click
        ' A selected start still at the default Date value, or no selection at all, opens a new
        ' appointment at the current time. Otherwise it opens on the selected date.
        If Not IsNothing(Calendar1.SelectedElementStart) Then
            If Calendar1.SelectedElementStart.Date = #12:00:00 AM# Then
                Dim appForm As New ApptDetail(Now, Me.Handle)
                appForm.ShowDialog()
            Else
                Dim appForm As New ApptDetail(Calendar1.SelectedElementStart.Date, Me.Handle)
                appForm.ShowDialog()
            End If
        Else
            Dim appForm As New ApptDetail(Now, Me.Handle)
            appForm.ShowDialog()
        End If

    End Sub

    Private Sub SetupBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetupBTN.Click
        Dim OffsetVal As Integer

        Dim appForm As New FrmSettings(Me.Handle)
        appForm.ShowDialog()

        ' The settings window may change the settings file, so it is reread and the current view
        ' rebuilt. The time offset is kept and restored, so the visible hours stay where they
        ' were.
        OffsetVal = Calendar1.TimeUnitsOffset
        ReadSettings()
        Select Case LastView
            Case View.Daily
                SetCalendarToDaily()
            Case View.Weekly
                SetCalendarToWeekly()
            Case View.Preparer
                SetCalendarToPreparer()
            Case View.Monthly
                SetCalendarToMonthly()
            Case Else
                SetCalendarToDaily()
        End Select
        Calendar1.TimeUnitsOffset = OffsetVal

    End Sub

    Private Sub PrepsLB_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles PrepsLB.ItemCheck
        ' ItemCheck fires before the check state changes, so CheckedItems would still hold the old
        ' state. The handler is detached while it applies the new state itself, which would
        ' otherwise raise ItemCheck again. The preparer view is then rebuilt from the updated
        ' list.
        Dim cbo = DirectCast(sender, CheckedListBox)

        RemoveHandler cbo.ItemCheck, AddressOf PrepsLB_ItemCheck

        cbo.SetItemCheckState(e.Index, e.NewValue)

        AddHandler cbo.ItemCheck, AddressOf PrepsLB_ItemCheck

        If Calendar1.calendarView = 3 Then SetCalendarToPreparer()
    End Sub

    Private Sub PrepsLB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PrepsLB.SelectedIndexChanged
        ' Only the preparer view depends on this list.
        If Calendar1.calendarView = 3 Then SetCalendarToPreparer()
    End Sub

    ''' <summary>
    ''' Used by batch process for item
    ''' </summary>
    ''' <remarks></remarks>
    Public Function batchUndo() As Boolean
        'do you want to undo all 
        If MsgBoxResult.Yes = MsgBox("Are you sure you want to undo appointments previously made through the batch process?", _
           MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
           "UNDO Batch") Then
            ' index counts items in list order, so it is the record number SaveRecord writes for
            ' each item. Entries are changed in place, which For Each allows because the list's
            ' length does not change.
            Dim index As Integer = 0
            Dim NumberAffected As Integer = 0
            Dim beenAffected As Boolean = False

            Me.Cursor = Cursors.WaitCursor
            iAmSaving = True
            'selected appointments

            For Each item As CalendarItem In items

                ' Batch items already deleted are skipped, so the count covers only the
                ' appointments undone by this run.
                If item.batch And Not item.deleted Then
                    'save to item.deleted
                    items(index).deleted = True
                    items(index).groupFlag = False
                    items(index).groupGUID = ""
                    'save record w/ delete flaag
                    SaveRecord(index)

                    'keep track of # items
                    beenAffected = True
                    NumberAffected += 1
                End If

                index += 1
            Next

            ' The count is reported even when it is zero.
            MsgBox("There have been " & NumberAffected.ToString & " batch appointments undone.", _
                       MsgBoxStyle.Information, _
                       "UNDO Batch")

            PlaceItems()

            iAmSaving = False
            Me.Cursor = Cursors.Default

            ' Returns True whenever the user confirmed and False otherwise, whatever the number
            ' undone.
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub importUndo(sender As Object, e As EventArgs) Handles RemoveImportedBTN.Click
        'do you want to undo all 
        If MsgBoxResult.Yes = MsgBox("Are you sure you want to remove all imported appointments from everyone's schedule?", _
           MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
           "Remove Imported") Then
            'removes all items which are set to imported

            Dim index As Integer = 0
            Dim beenAffected As Boolean = False
            ' Works like batchUndo for items flagged imported. Every such item is rewritten as
            ' deleted, no count is shown, and the calendar is redrawn only when at least one item
            ' matched.
            iAmSaving = True

            For Each item As CalendarItem In items
                If item.imported Then
                    'save to item.deleted
                    items(index).deleted = True
                    items(index).groupFlag = False
                    items(index).groupGUID = ""
                    'save record w/ delete flaag
                    SaveRecord(index)

                    'keep track of # items
                    beenAffected = True
                End If


                index += 1
            Next

            If beenAffected Then
                PlaceItems()
            End If

            iAmSaving = False
        End If


    End Sub


    Private Sub SendApptsBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendApptsBTN.Click
        Dim AppChoice As New PushAppts(Me.Handle)
        AppChoice.ShowDialog()
    End Sub

    Private Sub PullApptsBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PullApptsBTN.Click
        Dim appChoice As New PullAppts(Me.Handle)
        appChoice.ShowDialog()

        ' Pulled appointments may have changed items, so the calendar is redrawn.
        PlaceItems()

    End Sub

    Private Sub ExportBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportBTN.Click

        ' Type.GetType returns Nothing when the type cannot be resolved. A missing interop
        ' assembly then shows the message instead of failing partway through the export.
        If (System.Type.GetType("Microsoft.Office.Interop.Excel.Application, Office") Is Nothing) Then   ' Mono has no GetTypeFromProgID: the interop assembly
            MsgBox("MS Excel will need to be installed in order to export appointments.", MsgBoxStyle.Exclamation, "MibeRex")
        Else
            ' exportExcel reads this form through mainForm1. The export button passes True and the
            ' print button passes False.
            exportExcel.mainForm1 = Me
            exportExcel.ExportExcel(True)
        End If
    End Sub

    Private Sub setHighlights(ByVal iView As Integer)
        'sets the highlighted time ranges for the current calendar view
        Dim calendarHighlightsObj As PrepScheduleWork = New PrepScheduleWork(Me.Handle)
        Dim highlightRanges As List(Of CalendarHighlightRange) = New List(Of CalendarHighlightRange)
        Dim sprep As String

        Select Case iView
            Case 1
                'single preparer pick

                If SelectedPrepCMB.SelectedIndex = -1 Then Exit Sub
                'single day
                sprep = SelectedPrepCMB.SelectedItem.ToString

                'setup defaults for highlight data
                calendarHighlightsObj.setHighLightsDefaultsOff(highlightRanges)

                'set data to highlight
                calendarHighlightsObj.sFileName = System.IO.Path.Combine(ItemsFile.DirectoryName, sprep & ".dsh")
                calendarHighlightsObj.isPreparerView = False

                'set highlights on screen
                calendarHighlightsObj.setViewHighLights()

                PlaceItems()

            Case 2

                'single preparer pick
                If (Calendar1.Days.Count = 7) Or Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.FullPreparerList Then
                    If SelectedPrepCMB.SelectedIndex = -1 Then Exit Sub
                    'single day
                    sprep = SelectedPrepCMB.SelectedItem.ToString

                    'setup defaults for highlight data
                    calendarHighlightsObj.setHighLightsDefaultsOff(highlightRanges)

                    'set data to highlight
                    calendarHighlightsObj.sFileName = System.IO.Path.Combine(ItemsFile.DirectoryName, sprep & ".dsh")
                    calendarHighlightsObj.isPreparerView = False

                    'set highlights on screen
                    calendarHighlightsObj.setViewHighLights()

                    PlaceItems()
                End If

            Case 3

                If PrepsLB.CheckedItems.Count > 0 Then
                    'setup defaults for highlight data
                    calendarHighlightsObj.setHighLightsDefaultsOff(highlightRanges)
                    ' Preparer view passes an empty file name and leaves the choice of data to
                    ' PrepScheduleWork.
                    calendarHighlightsObj.sFileName = ""
                    calendarHighlightsObj.isPreparerView = True

                    'set highlights on screen
                    calendarHighlightsObj.setViewHighLights()

                    PlaceItems()
                End If
        End Select
    End Sub

    Private Sub GenerateBatchAppointmentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenerateBatchAppointmentsToolStripMenuItem.Click
        ' Only the user named admin, in any case, may run or undo batches. The batch window
        ' receives the appointment file and the items list itself, and the calendar is redrawn
        ' afterwards.
        If loggedUser.ToLower = "admin" Then
            FrmBatchSchedule.ShowDialog(ItemsFile, items, Me.Handle)
            PlaceItems()
        Else
            With New StringBuilder()
                .Append("Batch appointment functions can only be performed by the 'Admin' user. Please contact or sign in as the 'Admin' user to perform a batch process.")
                MessageBox.Show(.ToString(), "MibeRex", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End With
        End If
    End Sub

    Private Sub UndoBatchGeneratedAppointmentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoBatchGeneratedAppointmentsToolStripMenuItem.Click
        If loggedUser.ToLower = "admin" Then
            batchUndo()
        Else
            With New StringBuilder()
                .Append("Batch appointment functions can only be performed by the 'Admin' user. Please contact or sign in as the 'Admin' user to perform a batch process.")
                MessageBox.Show(.ToString(), "MibeRex", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End With
        End If
    End Sub

    Private Sub HelpBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpBTN.Click
        ' The help file path is relative to the current directory.
        Help.ShowHelp(Me, "..\Help\BelritecHlp.CHM", HelpNavigator.TopicId, "10310")
    End Sub

    Private Sub PrintBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintBTN.Click
        exportExcel.mainForm1 = Me
        exportExcel.ExportExcel(False)
    End Sub

    Private Sub ReportsBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportsBTN.Click
        'opens only the reports section of the tax software to allow instant running of reports.
        Dim sReturn As String
        Dim iRes As Long
        sReturn = loggedUser
        ' GETPASSWORD receives loggedUser by reference. When it returns 1, the string it left
        ' behind is sent in a LOGIN argument as "user|value"; otherwise only the reports argument
        ' is passed.
        iRes = GETPASSWORD(sReturn)
        If iRes = 1 Then
            ' The process is kept in globalP, so a later StartupNextInstance run can bring its
            ' window forward.
            globalP = Process.Start(Path.Combine("..", "FT", "Belritec14.exe"), """Reports=Scheduler"" ""LOGIN=" & loggedUser.Trim & "|" & sReturn & """")
        Else
            globalP = Process.Start(Path.Combine("..", "FT", "Belritec14.exe"), """Reports=Scheduler""")
        End If


    End Sub

    Private Sub HScrollBar1_ValueChanged(sender As Object, e As EventArgs) Handles HScrollBar1.ValueChanged
        Dim scrollVal As Integer
        ' Pages the columns. A value v with prepsInView n shows columns v - n through v - 1, so n
        ' 3 and v 5 gives columns 2 to 4. In week mode the view then starts two days after
        ' HScrollStart and ends two days later, capped at the week's end. In checked-list mode
        ' only scrollStart and scrollEnd move.
        Dim sPrep As String() = {SelectedPrepCMB.Text}

        ' sender is the scroll bar, and late binding reads its Value.
        scrollVal = sender.Value

        If Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.FullPreparerList Then

            Calendar1.scrollStart = scrollVal - Calendar1.prepsInView

            If scrollVal <= Calendar1.prepListFull.Count Then
                Calendar1.scrollEnd = scrollVal - 1
            Else
                ' A value past the column count sets scrollEnd to the value itself.
                Calendar1.scrollEnd = scrollVal


            End If

            'setup scroll bar & view
            'must set the correct order of operations here
            Dim tempDate As Date = Calendar1.HScrollStart.Date.AddDays(scrollVal - Calendar1.prepsInView)
            Dim tempEndDate As Date = tempDate.Date.AddDays(Calendar1.prepsInView - 1)

            Calendar1.ViewStart = tempDate

            ' An end inside the week is used as it is. Otherwise HScrollEnd is reset to six days
            ' after HScrollStart, and the view ends there.
            If tempEndDate < Calendar1.HScrollEnd Then
                Calendar1.ViewEnd = tempEndDate
            Else
                Calendar1.HScrollEnd = Calendar1.HScrollStart.Date.AddDays(6)
                Calendar1.ViewEnd = Calendar1.HScrollEnd
            End If

            Calendar1.SetPrepListView(sPrep(0))
        End If

        If Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.CheckedList Then

            'check how many preparers exist
            HScrollBar1.Maximum = Calendar1.prepListFull.Count

            Calendar1.scrollStart = scrollVal - Calendar1.prepsInView

            If scrollVal <= Calendar1.prepListFull.Count Then
                Calendar1.scrollEnd = scrollVal - 1
            Else
                Calendar1.scrollEnd = scrollVal
            End If
            Calendar1.SetPrepListView(sPrep(0))
        End If
        ' Assigning ViewStart to itself rebuilds the calendar for the new range before items and
        ' highlights are placed.
        Calendar1.ViewStart = Calendar1.ViewStart

        'place items
        PlaceItems()

        'overrides the calendar settings here in the code. alter in the button click which sets up the calendar day view.
        setHighlights(Calendar1.calendarView)

    End Sub


    'changed width code to this dynamic 
    Private Sub SetHScrollResize()
        ' Chooses how many columns fit Calendar1's width and shows the scroll bar only when there
        ' are more columns than fit. In week and checked-list modes it also resets the scroll to
        ' the first columns, sets the view and redraws items and highlights. Single-preparer mode
        ' gets only the column count.
        Dim sPrep As String() = {SelectedPrepCMB.Text}

        HScrollBar1.Refresh()
        Dim screenScrollIncrement As Long = 50

        'change number of preparers between scroll view

        Select Case Me.Calendar1.Width
            ' Widths up to 750 map to fixed counts: 2 columns up to 400 pixels, rising one per
            ' band to 7 for widths from 701 to 750.
            Case 1 To 400
                Calendar1.prepsInView = 2
                If Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.CheckedList Then

                    If Calendar1.prepListFull.Count > 2 Then
                        HScrollBar1.Visible = True
                    Else
                        HScrollBar1.Visible = False

                    End If
                End If

            Case 401 To 500
                Calendar1.prepsInView = 3
                If Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.CheckedList Then
                    If Calendar1.prepListFull.Count > Calendar1.prepsInView Then
                        HScrollBar1.Visible = True
                    Else
                        HScrollBar1.Visible = False

                    End If
                End If

            Case 501 To 600
                Calendar1.prepsInView = 4
                If Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.CheckedList Then
                    If Calendar1.prepListFull.Count > Calendar1.prepsInView Then
                        HScrollBar1.Visible = True
                    Else
                        HScrollBar1.Visible = False

                    End If
                End If

            Case 601 To 650
                Calendar1.prepsInView = 5
                If Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.CheckedList Then
                    If Calendar1.prepListFull.Count > Calendar1.prepsInView Then
                        HScrollBar1.Visible = True
                    Else
                        HScrollBar1.Visible = False

                    End If
                End If
            Case 651 To 700
                Calendar1.prepsInView = 6
                If Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.CheckedList Then
                    If Calendar1.prepListFull.Count > Calendar1.prepsInView Then
                        HScrollBar1.Visible = True
                    Else
                        HScrollBar1.Visible = False

                    End If
                End If

            Case 701 To 750
                Calendar1.prepsInView = 7
                ' Seven columns show the whole week, so the week needs no scroll bar.
                If Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.FullPreparerList Then
                    HScrollBar1.Visible = False
                End If
                If Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.CheckedList Then
                    If PrepsLB.CheckedItems.Count > Calendar1.prepsInView Then
                        HScrollBar1.Visible = True
                    Else
                        HScrollBar1.Visible = False
                    End If
                End If

            ' For wider calendars, and for a width of 0 or less, the week stays at 7 columns.
            ' Other modes get one column per 85 pixels, rounded: 1020 gives 12, 800 gives 9, and 0
            ' gives 0.
            Case Else
                If Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.FullPreparerList Then
                    Calendar1.prepsInView = 7
                    HScrollBar1.Visible = False
                Else
                    Calendar1.prepsInView = CInt(Calendar1.Width / 85)
                End If

                If Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.CheckedList Then
                    If PrepsLB.CheckedItems.Count > Calendar1.prepsInView Then
                        HScrollBar1.Visible = True
                    Else
                        HScrollBar1.Visible = False
                    End If
                End If


        End Select


        'Setup week view
        If Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.FullPreparerList Then
            Dim tempDate As Date
            SetHScrollMinimum(Calendar1.prepsInView)

            Calendar1.scrollStart = 0
            Calendar1.scrollEnd = Calendar1.prepsInView - 1

            ' With scrollStart at 0, the view runs from HScrollStart to prepsInView days later, so
            ' seven columns give a range ending seven days after the start.
            tempDate = Calendar1.HScrollStart.Date.AddDays(Calendar1.scrollStart + Calendar1.prepsInView)

            Calendar1.ViewStart = Calendar1.HScrollStart
            Calendar1.ViewEnd = tempDate

            ' A value equal to prepsInView is the first page, columns 0 to prepsInView - 1, which
            ' matches scrollStart and scrollEnd above.
            HScrollBar1.Value = Calendar1.prepsInView

            Calendar1.SetPrepListView(sPrep(0))
            Calendar1.ViewStart = Calendar1.ViewStart

            'place items
            PlaceItems()

            'overrides the calendar settings here in the code. alter in the button click which sets up the calendar day view.
            setHighlights(Calendar1.calendarView)

            '7 days in week
            If Calendar1.prepsInView >= 7 Then
                HScrollBar1.Visible = False
            Else
                HScrollBar1.Visible = True
            End If

        End If

        'setup preparer view
        If Calendar1.PreparerMode = Windows.Forms.Calendar.Calendar.CalendarPreparerMode.CheckedList Then
            ' The checked names are reread, so checks changed since the preparer view was built
            ' are included.
            Calendar1.prepListFull = PrepsLB.CheckedItems.Cast(Of String)().ToArray()

            HScrollBar1.Maximum = Calendar1.prepListFull.Count
            SetHScrollMinimum(Calendar1.prepsInView)

            Calendar1.scrollStart = 0
            Calendar1.scrollEnd = Calendar1.prepsInView - 1

            HScrollBar1.Value = Calendar1.prepsInView
            Calendar1.SetPrepListView(sPrep(0))
            Calendar1.ViewStart = Calendar1.ViewStart

            'place items
            PlaceItems()

            'overrides the calendar settings here in the code. alter in the button click which sets up the calendar day view.
            setHighlights(Calendar1.calendarView)
        End If
    End Sub

    Public Function isRunning(p1 As String) As Boolean
        Dim runningList As Process()
        ' GetProcessesByName expects the name without its .exe extension, as callers here pass it.
        runningList = Process.GetProcessesByName(p1)
        If runningList.Count > 0 Then
            runningList = Nothing
            Return True
        End If
        runningList = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Gets the prior settings from the last time the user was active with the scheduler
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetPriorSettings()
        Dim localPrep As String
        'Place window here.
        If ((Control.ModifierKeys And Keys.Shift) = 0) Then

            ' Holding Shift while the form loads skips all restoring. A normal window gets its
            ' saved "x,y,width,height" when ValidateWindowPosition accepts it, and keeps its
            ' current bounds otherwise. A maximized or minimized window only gets its state back.
            If My.Settings.WindowState = FormWindowState.Normal Then

                Dim saveLocat As String = My.Settings.InitialLocation
                Dim aPos As System.Drawing.Point = Me.Location
                Dim aSize As System.Drawing.Size = Me.Size


                If Not String.IsNullOrWhiteSpace(saveLocat) Then
                    Dim parts() As String = saveLocat.Split(",".ToCharArray())

                    If ValidateWindowPosition(parts) Then
                        If parts.Length >= 2 Then
                            ' Integer.Parse throws on a part that is not a whole number.
                            aPos = New System.Drawing.Point(Integer.Parse(parts(0)), Integer.Parse(parts(1)))

                        End If

                        If parts.Length >= 4 Then
                            aSize = New System.Drawing.Size(Integer.Parse(parts(2)), Integer.Parse(parts(3)))
                        End If
                    End If
                End If

                'sets the size to the size of the edit
                Me.Size = aSize

                'sets the position with the edit (adjusted for initial size)
                Me.Location = aPos

            Else
                'sets the window state to the state of the last time the app was opened
                Me.WindowState = My.Settings.WindowState
            End If


            'restores the last logged user
            loggedUser = My.Settings.LastLoggedUser

            ' LastPrepList is the "|"-joined list that SavePriorSettings wrote. Each PrepsLB entry
            ' matching one of its names, ignoring case, is checked, which raises
            ' PrepsLB_ItemCheck. Empty entries are skipped.
            Dim priorPrepsSelected As String() = My.Settings.LastPrepList.Split("|"c)

            For C As Integer = 0 To PrepsLB.Items.Count - 1
                localPrep = CType(PrepsLB.Items(C), String)

                For Each prepInGroup As String In priorPrepsSelected
                    If Not prepInGroup = "" Then
                        If prepInGroup.ToLower = localPrep.ToLower Then
                            'set item checked.
                            PrepsLB.SetItemChecked(C, True)
                            Exit For
                        End If
                    End If
                Next
            Next

        End If
        ' Runs whether or not Shift was held.
        BatchBTN.Enabled = True
        BatchBTN.Visible = True
    End Sub

    ''' <summary>
    ''' Encapsulates position validation in one call. Exits as soon as a position
    ''' or position component fails validation
    ''' </summary>
    ''' <param name="parts">Array of string components from the saved InitialLocation 
    ''' configuration setting. Must be at least four components long, or the function 
    ''' will return True.
    ''' </param>
    ''' <returns>True, if the saved window position would be visible on the screen. 
    ''' False otherwise.</returns>
    ''' <remarks></remarks>
    Private Function ValidateWindowPosition(ByVal parts() As String) As Boolean
        Dim IsVisible As Boolean = True
        Dim ScreenArea As Rectangle = Screen.PrimaryScreen.WorkingArea
        Dim rightEdge As Integer
        Dim leftEdge As Integer
        Dim topEdge As Integer
        Dim bottomEdge As Integer

        ' if the location string needs at least four parts
        If (parts.Length >= 4) Then
            ' ensure that the computed rectangle fits within the current working area
            If (Val(parts(0)) < 0) Or (Val(parts(1)) < 0) Then
                ' can't have negative coordinates
                Return False
            End If
            ' With parts x,y,w,h: bottomEdge is y + h, leftEdge is x + w, topEdge works back to y
            ' and rightEdge back to x. In a 1920 by 1040 working area at 0,0, "100,50,800,600"
            ' passes, while "1500,50,800,600" fails because 1500 + 800 = 2300 exceeds the width.
            bottomEdge = Val(parts(1)) + Val(parts(3))
            leftEdge = Val(parts(0)) + Val(parts(2))
            topEdge = bottomEdge - Val(parts(3))
            rightEdge = leftEdge - Val(parts(2))

            If (topEdge < ScreenArea.Y) Or (bottomEdge > ScreenArea.Height) _
                       Or (leftEdge > ScreenArea.Width) Or (rightEdge < ScreenArea.X) Then
                IsVisible = False
            End If
        End If

        Return IsVisible
    End Function

    Private Sub SavePriorSettings()

        Dim preps As String()

        ' Holding Shift skips saving the placement, matching GetPriorSettings. The user and the
        ' "|"-joined checked preparers are always stored, and the settings are saved.
        If (Control.ModifierKeys And Keys.Shift) = 0 Then
            Dim ptLocat As System.Drawing.Point = Me.Location
            Dim ptSize As System.Drawing.Size = Me.Size
            Dim strLoc As String = String.Join(",", New Object() {ptLocat.X, _
                                              ptLocat.Y, _
                                              ptSize.Width, _
                                              ptSize.Height})
            My.Settings.InitialLocation = strLoc
            My.Settings.WindowState = Me.WindowState

        End If

        My.Settings.LastLoggedUser = loggedUser
        preps = PrepsLB.CheckedItems.Cast(Of String)().ToArray()
        If (preps.Count > 0) Then
            My.Settings.LastPrepList = String.Join("|", preps)
        Else
            My.Settings.LastPrepList = ""
        End If

        My.Settings.Save()

    End Sub

    Private Sub CheckBoxAll_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxAll.CheckedChanged
        For index As Integer = 0 To PrepsLB.Items.Count - 1
            ' Each SetItemChecked raises PrepsLB_ItemCheck, so while in preparer view the view is
            ' rebuilt once per preparer. The final call switches to the preparer view from
            ' whatever view was showing.
            PrepsLB.SetItemChecked(index, sender.checked)
        Next

        SetCalendarToPreparer()
    End Sub

    Private Sub SetDefaultSettings()

        ' Defaults for a user without a readable settings file; the admin user starts in preparer
        ' view (WhichCalendar 3). SetSettings applies them at the end.
        settings.CalendarScroll = 0
        settings.WhichCalendar = 0

        If loggedUser.ToUpper = "ADMIN" Then
            settings.WhichCalendar = 3
        End If


        settings.SchedulerIncrements = 0
        settings.RemindersOnOff = False
        settings.ReminderTime = 10
        settings.BackgroundColor = System.Drawing.SystemColors.ControlDark
        settings.SchedulerColor = FrmSettings.Combine(System.Drawing.SystemColors.Control, System.Drawing.SystemColors.ControlLightLight)
        settings.AppointmentColor = CalendarColorTable.FromHex("#C0D3EA")
        settings.GroupAppointmentColor = System.Drawing.SystemColors.InactiveCaption
        settings.ApptDuration = 2
        settings.ZipCodeAuto = True
        settings.PrivateDefault = False
        settings.ExportCal = 0

        SetSettings()

    End Sub

    ''' <summary>
    ''' Starts False and nothing in this class changes it, so the view setups restore their day from
    ''' LastViewDate.
    ''' </summary>
    Private bNotLastView As Boolean = False


    'file watcher pause
    Private Sub FileWatcherPauseBW_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles FileWatcherPauseBW.DoWork
        ' Runs on the worker's thread. The watcher is off for five seconds after a save or a
        ' detected change, then on again; changes made by others during those seconds raise no
        ' event.
        FileSystemWatcher1.EnableRaisingEvents = False

        System.Threading.Thread.Sleep(5000)

        FileSystemWatcher1.EnableRaisingEvents = True
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' Only yields; the useful step is the completion handler, which runs back on the UI
        ' thread.
        sendBack()
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' Select Case True runs the first Case whose expression is True. When a reports process
        ' was started, its main window is brought forward and the reference dropped, so this
        ' happens once.
        Select Case True
            Case Not IsNothing(globalP)
                SetForegroundWindow(globalP.MainWindowHandle)
                globalP = Nothing
        End Select
    End Sub

    Private Sub TopDTP_ValueChanged(sender As Object, e As EventArgs) Handles TopDTP.ValueChanged
        If Not lockOtherDTP Then
            'manage other object's values
            lockOtherDTP = True
            MonthView1.SetSelection(TopDTP.Value)

            Select Case Calendar1.calendarView
                Case 1
                    SetCalendarToDaily()
                Case 2
                    SetCalendarToWeekly()
                Case 3
                    SetCalendarToPreparer()
                Case 4
                    SetCalendarToMonthly()
            End Select

            lockOtherDTP = False
        End If
    End Sub


    Private Sub ShutdownWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ShutdownWorker.DoWork
        ' After a 50 ms wait on the worker thread, the completion handler on the UI thread shows a
        ' message and closes the form.
        System.Threading.Thread.Sleep(50)
    End Sub

    Private Sub ShutdownWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ShutdownWorker.RunWorkerCompleted
        MsgBox("pause")
        Me.Close()
    End Sub
End Class
