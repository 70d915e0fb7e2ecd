' Runs the appointment detail dialog, which shows one appointment, validates it, and saves or
' deletes it through the main window's item list. Each constructor copies the main window's
' preparer names into PrepsLB and calls one FillInformation overload while bOnLoad is raised, so
' change handlers stay quiet during the fill. The item being edited lives in Me.Tag, or Me.Tag is
' Nothing for a blank slot, and saveRecurFields snapshots that item's recurrence and group values.
' CheckIfChanged compares against that snapshot, and the discard path restores it. Saving checks
' the form, copies every field into the shared oSaveAppointment through SetSaveProperties, asks
' that object for an update type, and then calls its row-writing methods in a fixed order for each
' case. Toolbar handlers call a native library for client data, zip lookup, email text and a login
' value, and start an external program with the ID field.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Public Class ApptDetail
    ''' <summary>
    ''' Set in every constructor from the window handle the caller passes. It supplies the shared
    ''' items list, the settings, the preparer combo that seeds PrepsLB, and the iAmSaving flag used
    ''' during a save.
    ''' </summary>
    Private mainWindow As Form1
    ''' <summary>
    ''' While True, ValidatePhone and IDTXT_TextChanged do nothing. It is raised while a constructor
    ''' fills the fields, while a phone error from SaveAppointment is shown and focus is moved, and
    ''' from the start of FormClosing onward.
    ''' </summary>
    Private bOnLoad As Boolean
    ''' <summary>
    ''' The save and delete paths set this after they write, so FormClosing skips the
    ''' unsaved-changes prompt for a form that has just been saved or deleted.
    ''' </summary>
    Private bOnSave As Boolean = False
    ''' <summary>
    ''' The start and end shown when a blank or copied appointment first opens. For a new
    ''' appointment, CheckIfChanged compares the current pickers with these values to decide whether
    ''' the times were edited.
    ''' </summary>
    Dim NewStartDate As Date
    Dim NewEnddate As Date
    ''' <summary>
    ''' One instance per form, reused by every save and delete. Each caller sets its mainWindow,
    ''' apptWindow, oldAppt and PrepsLB before asking it for an update type.
    ''' </summary>
    Public oSaveAppointment As New SaveAppointment
    Public RecurChangeNotification As Boolean = False
    ''' <summary>
    ''' The recurrence and group values of the item as it was loaded, filled by saveRecurFields.
    ''' RecurrenceBTN_Click writes new values straight onto the Me.Tag item, so these fields hold
    ''' the only copy of the originals. CheckIfChanged compares against them, CheckIfDirty restores
    ''' them when changes are discarded, and SaveAppointment reads _priorRecurrenceGUID in the
    ''' DeleteRecur and GroupToRecurGroupe branches.
    ''' </summary>
    Private _priorRecurrenceEnd As Date
    Private _priorRecurrenceType As String
    Private _priorRecurrenceGUID As String
    Private _priorWeekDays As Int32
    Private _priorWeekOfMonth As Int32
    Private _groupFlag As Boolean
    Private _groupGUID As String


    ''' <summary>
    ''' The ID text is marshalled as a BSTR by reference together with its length, so the native
    ''' side can hand back a different string in the same variable. LoadDemoData reads the reply
    ''' from that variable, not from the Int32 result.
    ''' </summary>
    <DllImport("..\ft\EXTSCHED.dll", EntryPoint:="READDEMO", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> Private Shared Function READDEMO(<MarshalAs(UnmanagedType.BStr)> ByRef passedString As String, ByVal len As Integer) As Int32
    End Function

    'Function to read zip code data
    <DllImport("..\FT\EXTSCHED.DLL", EntryPoint:="ZIPSEARCH", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> Private Shared Function ZIPSEARCH(<MarshalAs(UnmanagedType.BStr)> ByRef passedString As String) As Int64
    End Function
    'Function to get the email text from ft
    <DllImport("..\FT\EXTSCHED.DLL", EntryPoint:="GETEMAILLETTER", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> Private Shared Function GETEMAILLETTER(<MarshalAs(UnmanagedType.BStr)> ByRef passedString As String) As Int64
    End Function
    ''' <summary>
    ''' The string goes in by reference and can come back replaced. The toolbar handlers send a copy
    ''' of the logged user name and treat a result of 1 as meaning that the replaced string belongs
    ''' in the LOGIN argument.
    ''' </summary>
    <DllImport("..\FT\EXTSCHED.DLL", EntryPoint:="GETPASSWORD", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> Private Shared Function GETPASSWORD(<MarshalAs(UnmanagedType.BStr)> ByRef username As String) As Integer
    End Function

    ''' <summary>
    ''' Blank-slot entry point used by the date-only constructor; everything is done by LoadNewAppt.
    ''' </summary>
    Private Sub FillInformation(ByVal p1 As Date)
        LoadNewAppt(p1)
    End Sub


    ''' <summary>
    ''' Opens an existing item for editing. Me.Tag is set first so that SetUpdatetype and
    ''' saveRecurFields both work from the same item the save and close logic will read later.
    ''' </summary>
    Private Sub FillInformation(ByVal calendarItem As Calendar.CalendarItem)
        Dim cItem As Calendar.CalendarItem = calendarItem

        Me.Tag = calendarItem
        oSaveAppointment.SetUpdatetype(Me.Tag)
        saveRecurFields(calendarItem)
        ApptDateDTP.Value = cItem.StartDate
        StartTimeDTP.Value = cItem.StartDate
        EndTimeDTP.Value = cItem.EndDate
        If IsNothing(cItem.recordNumber) Then
            RecordNumberTXT.Text = ""
        Else
            ' A record number of 0 is shown only when the main list has items. When the list is
            ' empty the box stays blank, and SaveAppointment then sees blank text with
            ' recordNumber 0, which is not above 0, so it takes the new-appointment branch.
            If Not (cItem.recordNumber = 0 And mainWindow.items.Count = 0) Then
                RecordNumberTXT.Text = cItem.recordNumber.ToString
            Else
                RecordNumberTXT.Text = ""
            End If
        End If
        FirstNameTXT.Text = cItem.firstName
        LastNameTXT.Text = cItem.lastName
        CompanyNameTXT.Text = cItem.companyName
        IDTXT.Text = cItem.sSN
        ' FormatPhone reads Length, which would fail on Nothing. The empty string is also written
        ' back to the item, so later comparisons in CheckIfChanged see a string rather than
        ' Nothing.
        If IsNothing(cItem.phoneDay) Then cItem.phoneDay = ""
        PhoneDayTXT.Text = FormatPhone(cItem.phoneDay)
        ExtDayTXT.Text = cItem.eXTDay
        If IsNothing(cItem.phoneEve) Then cItem.phoneEve = ""
        PhoneEveTXT.Text = FormatPhone(cItem.phoneEve)
        ExtEveTXT.Text = cItem.eXTEve
        If IsNothing(cItem.phoneCell) Then cItem.phoneCell = ""
        PhoneCellTXT.Text = FormatPhone(cItem.phoneCell)
        StreetTXT.Text = cItem.street
        CityTXT.Text = cItem.city
        STTXT.Text = cItem.st
        ZipTXT.Text = cItem.zIP
        EmailTXT.Text = cItem.email
        ReminderCHK.Checked = cItem.reminder
        PrivateCHK.Checked = cItem.privateFlag
        CommentTXT.Text = cItem.comment

        ' Each combo is rebuilt from its enum type and then set to the code stored on the item, so
        ' values from a previous load never linger.
        Dim clientTypeCombo As New EnumComboBox(cboClientType, GetType(clientStat))
        clientTypeCombo.setEnumValues()
        clientTypeCombo.SetComboSelected(cItem.clientStat)

        Dim apptTypeCombo As New EnumComboBox(cboAppointType, GetType(apptType))
        apptTypeCombo.setEnumValues()
        apptTypeCombo.SetComboSelected(cItem.apptType)

        Dim prepList As New List(Of String)
        ' For a grouped item, every live item with the same group GUID and the same start time
        ' adds its preparer. A group booked for three preparers at 9:00 therefore opens with all
        ' three selected in the multi-select PrepsLB.
        If cItem.groupFlag Then
            ' Find items that match the selected item by BatchID
            For Each item As Calendar.CalendarItem In mainWindow.items.FindAll(Function(x) x.groupGUID = cItem.groupGUID And Not x.deleted And x.StartDate = cItem.StartDate)
                ' Add to list of Prep Names
                prepList.Add(item.preparer)
            Next
        Else
            If Not String.IsNullOrEmpty(cItem.preparer) Then
                ' Just show the preparer name of the selected item
                prepList.Add(cItem.preparer)
            End If
        End If

        ' Find the Prep to be Selected
        PrepsLB.SelectedItems.Clear()
        ' With no preparer on the item, the preparer currently chosen in the main window is
        ' selected instead, so SaveAppointment's preparer check can pass.
        If prepList.Count = 0 Then
            ' No prep selected in the appt so find the prep selected in the main window list
            PrepsLB.SelectedItem = mainWindow.SelectedPrepCMB.SelectedItem
        Else
            For Each prep As String In prepList

                ' Select proper prep
                If Not IsNothing(prep) Then

                    ' FindStringExact ignores case and returns -1 when nothing matches, so a
                    ' preparer no longer in the list is skipped and the rest stay selected.
                    Dim Index As Long = PrepsLB.FindStringExact(prep)
                    If Index <> -1 Then
                        PrepsLB.SelectedIndices.Add(Index)
                    End If

                End If
            Next
        End If


    End Sub


    ''' <summary>
    ''' Opens a new appointment copied from an existing client's item. When newFromPrepView is
    ''' nonzero, the end time comes from the duration setting instead of the item's end. The setting
    ''' is an index into iApptDurationMinutes and must be 13 or less. For example, setting 5 picks
    ''' 30 minutes, so a 9:00 start ends at 9:30, and a negative setting picks index 2, which is 15
    ''' minutes.
    ''' </summary>
    Private Sub FillInformation(ByVal calendarItem As Calendar.CalendarItem, ByVal newFromPrepView As Int64)
        Dim iApptDurationMinutes() As Integer = {5, 10, 15, 20, 25, 30, 35, 40, 45, 50, 55, 60, 75, 90}
        Dim cItem As Calendar.CalendarItem = calendarItem

        Me.Tag = calendarItem
        oSaveAppointment.SetUpdatetype(Me.Tag)
        saveRecurFields(calendarItem)
        ApptDateDTP.Value = cItem.StartDate
        StartTimeDTP.Value = cItem.StartDate
        If newFromPrepView Then
            ' add prep duration to start time for end time
            If mainWindow.settings.ApptDuration >= 0 Then
                EndTimeDTP.Value = cItem.StartDate.AddMinutes(iApptDurationMinutes(mainWindow.settings.ApptDuration))

            Else
                EndTimeDTP.Value = cItem.StartDate.AddMinutes(iApptDurationMinutes(2))

            End If
        Else
            EndTimeDTP.Value = cItem.EndDate
        End If

        ' The box is left blank, so SaveAppointment decides between new and existing from the
        ' tagged item's recordNumber rather than from this text.
        RecordNumberTXT.Text = ""

        ' These become the baseline that CheckIfChanged uses when it treats this form as a new
        ' appointment.
        NewStartDate = StartTimeDTP.Value
        NewEnddate = EndTimeDTP.Value

        FirstNameTXT.Text = cItem.firstName
        LastNameTXT.Text = cItem.lastName
        CompanyNameTXT.Text = cItem.companyName
        IDTXT.Text = cItem.sSN
        If IsNothing(cItem.phoneDay) Then cItem.phoneDay = ""
        PhoneDayTXT.Text = FormatPhone(cItem.phoneDay)
        ExtDayTXT.Text = cItem.eXTDay
        If IsNothing(cItem.phoneEve) Then cItem.phoneEve = ""
        PhoneEveTXT.Text = FormatPhone(cItem.phoneEve)
        ExtEveTXT.Text = cItem.eXTEve
        If IsNothing(cItem.phoneCell) Then cItem.phoneCell = ""
        PhoneCellTXT.Text = FormatPhone(cItem.phoneCell)
        StreetTXT.Text = cItem.street
        CityTXT.Text = cItem.city
        STTXT.Text = cItem.st
        ZipTXT.Text = cItem.zIP
        EmailTXT.Text = cItem.email
        ReminderCHK.Checked = cItem.reminder
        PrivateCHK.Checked = cItem.privateFlag
        CommentTXT.Text = cItem.comment

        Dim clientTypeCombo As New EnumComboBox(cboClientType, GetType(clientStat))
        clientTypeCombo.setEnumValues()
        clientTypeCombo.SetComboSelected(cItem.clientStat)

        Dim apptTypeCombo As New EnumComboBox(cboAppointType, GetType(apptType))
        apptTypeCombo.setEnumValues()
        apptTypeCombo.SetComboSelected(cItem.apptType)

        Dim prepList As New List(Of String)
        ' Unlike the edit overload, this match uses the group GUID alone, without the deleted or
        ' start-time filters, so every member of the group contributes its preparer.
        If cItem.groupFlag Then
            ' Find items that match the selected item by BatchID
            For Each item As Calendar.CalendarItem In mainWindow.items.FindAll(Function(x) x.groupGUID = cItem.groupGUID)
                ' Add to list of Prep Names
                prepList.Add(item.preparer)
            Next
        Else
            If Not String.IsNullOrEmpty(cItem.preparer) Then
                ' Just show the preparer name of the selected item
                prepList.Add(cItem.preparer)
            End If
        End If

        ' Find the Prep to be Selected
        PrepsLB.SelectedItems.Clear()
        If prepList.Count = 0 Then
            ' No prep selected in the appt so find the prep selected in the main window list
            PrepsLB.SelectedItem = mainWindow.SelectedPrepCMB.SelectedItem
        Else
            For Each prep As String In prepList

                ' Select proper prep
                If Not IsNothing(prep) Then
                    ' Items.IndexOf needs an exact, case-sensitive match, whereas the edit
                    ' overload uses FindStringExact, which ignores case.
                    Dim idx = PrepsLB.Items.IndexOf(prep)
                    If idx <> -1 Then
                        PrepsLB.SelectedIndices.Add(idx)
                    End If

                End If
            Next
        End If
        ' add reminder if set in settings
        If mainWindow.settings.RemindersOnOff Then
            ReminderCHK.Checked = True
        End If
        ' add Private if set in settings
        If mainWindow.settings.PrivateDefault Then
            PrivateCHK.Checked = True
        End If


    End Sub


    ''' <summary>
    ''' New appointment for a given date, preparer and ID. IDTXT is set while the constructor holds
    ''' bOnLoad, so the TextChanged handler stays silent, and LoadDemoData is called directly with
    ''' False to fill from the ID without asking.
    ''' </summary>
    Private Sub FillInformation(ByVal p1 As Date, ByVal PrepName As String, ByVal SSNum As String, ByVal bShiftApptWindow As Boolean, ByVal OpenLocation As Point)

        LoadNewAppt(p1)
        Me.StartPosition = FormStartPosition.CenterScreen

        PrepsLB.SelectedItem = mainWindow.SelectedPrepCMB.Items.IndexOf(PrepName.ToLower)
        IDTXT.Text = SSNum
        LoadDemoData(False)

        ' The shifted position overrides the CenterScreen set above. For example, an OpenLocation
        ' of (100, 200) places the window at (125, 225), offset from the window that opened it.
        If bShiftApptWindow Then
            Dim p2 = Me.Location
            p2 = New Point(OpenLocation.X + 25, OpenLocation.Y + 25)
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = p2
        End If



    End Sub

    ''' <summary>
    ''' Me.Tag of Nothing is what marks a new appointment to SaveAppointment, CheckIfChanged and
    ''' RecurrenceBTN_Click. saveRecurFields(Nothing) resets the snapshot to empty values to match.
    ''' </summary>
    Private Sub LoadNewAppt(ByVal p1 As Date)
        Dim iApptDurationMinutes() As Integer = {5, 10, 15, 20, 25, 30, 35, 40, 45, 50, 55, 60, 75, 90}


        Me.Tag = Nothing
        oSaveAppointment.SetUpdatetype(Me.Tag)
        saveRecurFields(Nothing)

        ' Only the date part is kept here. SetSaveProperties later joins this date with the time
        ' of day from the start and end pickers, so the date held by StartTimeDTP does not affect
        ' what is saved.
        ApptDateDTP.Value = p1.Date
        StartTimeDTP.Value = p1
        ' The setting is an index into the duration table. For example, 11 gives 60 minutes, so a
        ' 13:00 slot ends at 14:00, and a negative value falls back to 15 minutes.
        If mainWindow.settings.ApptDuration >= 0 Then
            EndTimeDTP.Value = p1.AddMinutes(iApptDurationMinutes(mainWindow.settings.ApptDuration))
        Else
            EndTimeDTP.Value = p1.AddMinutes(iApptDurationMinutes(2))
        End If

        NewStartDate = StartTimeDTP.Value
        NewEnddate = EndTimeDTP.Value

        RecordNumberTXT.Text = ""

        PrepsLB.SelectedItem = mainWindow.SelectedPrepCMB.SelectedItem

        ' No value is selected after filling, so each combo shows its default. CheckIfChanged
        ' treats a client status other than "x" or a type other than "i" as an edit on a new form,
        ' so those defaults must stay in step with these combos.
        Dim clientTypeCombo As New EnumComboBox(cboClientType, GetType(clientStat))
        ' Default the values
        clientTypeCombo.setEnumValues()
        Dim apptTypeCombo As New EnumComboBox(cboAppointType, GetType(apptType))
        ' Default the values
        apptTypeCombo.setEnumValues()
        ' add reminder if set in settings
        If mainWindow.settings.RemindersOnOff Then
            ReminderCHK.Checked = True
        End If
        ' add Private if set in settings
        If mainWindow.settings.PrivateDefault Then
            PrivateCHK.Checked = True
        End If

    End Sub


    ''' <summary>
    ''' PrepsLB is filled before FillInformation runs because every fill path selects preparers by
    ''' name or by position in that list. The handle is turned back into the main form through
    ''' Control.FromHandle.
    ''' </summary>
    Public Sub New(ByVal p1 As Date, ByVal pHnd As IntPtr)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mainWindow = Control.FromHandle(pHnd)
        PrepsLB.Items.AddRange(mainWindow.SelectedPrepCMB.Items.Cast(Of String)().ToArray())
        bOnLoad = True
        FillInformation(p1)
        bOnLoad = False

    End Sub

    'Overloaded new method to use when new clicked on client
    Public Sub New(ByVal cItem As Calendar.CalendarItem, ByVal pHnd As IntPtr, ByVal NewFromPrepView As Int64)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mainWindow = Control.FromHandle(pHnd)
        PrepsLB.Items.AddRange(mainWindow.SelectedPrepCMB.Items.Cast(Of String)().ToArray())
        bOnLoad = True
        FillInformation(cItem, 1)
        bOnLoad = False

    End Sub

    Public Sub New(ByVal cItem As Calendar.CalendarItem, ByVal pHnd As IntPtr)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mainWindow = Control.FromHandle(pHnd)
        PrepsLB.Items.AddRange(mainWindow.SelectedPrepCMB.Items.Cast(Of String)().ToArray())
        bOnLoad = True
        FillInformation(cItem)
        bOnLoad = False

    End Sub

    ''' <summary>
    ''' The location and shift flag are passed to the fill, which positions the window once the
    ''' fields are loaded.
    ''' </summary>
    Public Sub New(ByVal p1 As Date, ByVal PrepName As String, ByVal SSNum As String, ByVal pHnd As IntPtr, ByVal bShiftApptWindow As Boolean, ByVal OpenLocation As Point)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.
        mainWindow = Control.FromHandle(pHnd)
        PrepsLB.Items.AddRange(mainWindow.SelectedPrepCMB.Items.Cast(Of String)().ToArray())
        bOnLoad = True
        FillInformation(p1, PrepName, SSNum, bShiftApptWindow, OpenLocation)
        bOnLoad = False

    End Sub

    ''' <summary>
    ''' SaveAppointment returns -1 when validation fails or the user cancels. Any other value is the
    ''' saved record number and is used directly as an index into mainWindow.items. This works
    ''' because new appointments are numbered with the list's count in SetSaveProperties.
    ''' </summary>
    Private Sub TBSaveAppt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBSaveAppt.Click
        Dim reply As Int32
        Dim apptNumber As Int32
        Dim Push As PushAppts

        apptNumber = SaveAppointment()
        If apptNumber <> -1 Then
            'call push form if selected
            If PushCHK.Checked Then
                Push = New PushAppts(mainWindow.items(apptNumber), Form1.Handle)
                Push.ShowDialog()
                PushCHK.Checked = False
            End If
            ' On Yes, bOnSave is set before Close so that FormClosing does not ask about unsaved
            ' changes right after a save. On No the form stays open for further edits.
            reply = MessageBox.Show("Appointment has been saved.  Would you like to exit the Appointment Detail?", "MibeRex", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If reply = DialogResult.No Then
                Return
            ElseIf reply = DialogResult.Yes Then
                bOnSave = True
                Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Order matters: first decide whether the appointment is new, then validate times, name,
    ''' preparer and phones, then check for conflicts, and only then raise iAmSaving and write.
    ''' Every early exit before the write returns -1 without touching the main window's flag. The
    ''' cancel branches inside the write reset that flag themselves.
    ''' </summary>
    Private Function SaveAppointment() As Int32

        Dim bIsNewAppointment As Boolean = False
        Dim updateAnswer As Int32
        Dim checkTempID1 As String
        Dim checkTempID2 As String
        Dim checkTempID3 As String
        Dim checkRecurGUID As String
        Dim checkApptNumber As Int32
        Dim newPrepBatchID As System.Guid
        Dim checkApptStartDate As Date


        oSaveAppointment.mainWindow = mainWindow
        oSaveAppointment.apptWindow = Control.FromHandle(Me.Handle)


        ' An existing appointment, or a new one that gained a Tag through the recurrence button.
        ' The number in the record box decides what SetSaveProperties will use.
        If Not IsNothing(Me.Tag) Then
            'Only should run this if Me.Tag exist which means we are trying to save
            'an existing appointment.
            oSaveAppointment.oldAppt = Me.Tag
            ' A blank box with a positive stored number is restored from the item, so the save
            ' updates that record. For example, recordNumber 42 puts "42" back, and
            ' SetSaveProperties then uses 42 instead of the list count.
            If RecordNumberTXT.Text.Trim = "" And oSaveAppointment.oldAppt.recordNumber > 0 Then
                bIsNewAppointment = False
                RecordNumberTXT.Text = oSaveAppointment.oldAppt.recordNumber.ToString
            ElseIf RecordNumberTXT.Text.Trim = "" Then
                bIsNewAppointment = True
            End If

        Else
            oSaveAppointment.oldAppt = New Calendar.CalendarItem(mainWindow.Calendar1)
            bIsNewAppointment = True
        End If

        ' Only the time of day is compared, because both end points are rebuilt on the same date
        ' from ApptDateDTP. For example, a 14:00 start with a 13:30 end is refused, and so is an
        ' end equal to the start.
        If StartTimeDTP.Value.TimeOfDay >= EndTimeDTP.Value.TimeOfDay Then
            MsgBox("End time must be after Start time.", MsgBoxStyle.Exclamation, "MibeRex")
            Return -1
        End If


        ' At least one of first, last or company name must be non-empty.
        If FirstNameTXT.Text + LastNameTXT.Text.Trim() + CompanyNameTXT.Text.Trim() = "" Then
            MsgBox("Please enter a name for this appointment.", MsgBoxStyle.Exclamation, "MibeRex")
            Return -1
        End If


        If PrepsLB.SelectedItems.Count = 0 Then
            MsgBox("Please select a preparer.", MsgBoxStyle.Exclamation, "MibeRex")
            Return -1
        End If

        'Check for proper phone numbers before saving
        oSaveAppointment.PrepsLB = PrepsLB
        ' The message box and the Focus call move focus and can fire a phone box's LostFocus.
        ' Holding bOnLoad makes ValidatePhone return early, so only one message appears. The flag
        ' is then lowered so later edits are validated again.
        If Not ValidatePhoneOnSave(PhoneDayTXT.Text) Then
            'Returns false if phone number in not empty and is invalid format
            bOnLoad = True
            MsgBox("Invalid Phone! Please enter 7 or 10 digits", MsgBoxStyle.Exclamation, "MibeRex")
            PhoneDayTXT.Focus()
            bOnLoad = False
            Return -1
        End If

        If Not ValidatePhoneOnSave(PhoneEveTXT.Text) Then
            bOnLoad = True
            MsgBox("Invalid Phone! Please enter 7 or 10 digits", MsgBoxStyle.Exclamation, "MibeRex")
            PhoneEveTXT.Focus()
            bOnLoad = False
            Return -1
        End If

        If Not ValidatePhoneOnSave(PhoneCellTXT.Text) Then
            bOnLoad = True
            MsgBox("Invalid Phone! Please enter 7 or 10 digits", MsgBoxStyle.Exclamation, "MibeRex")
            PhoneCellTXT.Focus()
            bOnLoad = False
            Return -1
        End If

        If bIsNewAppointment Then
            ' A new appointment uses the plain conflict check. An existing one uses the
            ' group-aware check. A False result stops the save before anything is written or
            ' flagged.
            If Not oSaveAppointment.CheckForConflicts(RecordNumberTXT.Text, StartTimeDTP.Value, EndTimeDTP.Value) Then
                Return -1
            End If

        Else
            If Not oSaveAppointment.CheckForConflictsPriorGroup(RecordNumberTXT.Text, StartTimeDTP.Value, EndTimeDTP.Value) Then
                Return -1
            End If

        End If

        'Set flag in main window to not clear selected items while saving
        'Fixes problem resetting selected items when the save fires the calender refresh 
        mainWindow.iAmSaving = True

        ' The form's values must be copied into oSaveAppointment before GetUpdateType, because the
        ' update type is worked out from that state. The ChangeOnlySelected, UpdateOnlySelected
        ' and NoLongerRecur branches write without calling SetSaveProperties again, so they depend
        ' on this call.
        Call SetSaveProperties()
        ' The returned code picks exactly one branch below. A code not listed writes nothing, and
        ' the method still clears the flag and returns the current record number.
        updateAnswer = oSaveAppointment.GetUpdateType(MibeRex.SaveAppointment.ShowMessage.Save, False)
        Select Case updateAnswer
            Case MibeRex.SaveAppointment.UpdateType.AddRecur
                'Item being Added to existing single appointment with a recurance
                'so need to change to a recurrance
                SetSaveProperties()
                oSaveAppointment.SaveSingleRow()
                bOnSave = True

            ' FindSetPrepGroupItem picks the group member for the selected preparer. Its number is
            ' copied into the record box before SetSaveProperties, so the single row is saved
            ' under that member's number after the old group rows are deleted.
            Case MibeRex.SaveAppointment.UpdateType.ChangePrepFromGroup
                'Changing single appointment to a different prep when it was part of a group and the prep was changed 
                oSaveAppointment.FindSetPrepGroupItem(PrepsLB.SelectedItem, oSaveAppointment.checkGroupGUID)
                RecordNumberTXT.Text = oSaveAppointment.newApptNumber.ToString

                oSaveAppointment.DeleteAppointment(oSaveAppointment.checkGroupGUID)
                SetSaveProperties()
                oSaveAppointment.SaveSingleRow()
                bOnSave = True
            ' The base row is written first. The existing group rows then receive the recurrence
            ' GUID, and the recurrence rows are rebuilt. The start, end and preparer are reset
            ' from the Saved copies before the group rows are rebuilt, so the group step always
            ' starts from the form's values whatever the recurrence step left in those fields.
            Case MibeRex.SaveAppointment.UpdateType.CreateNewRecurrence
                'Changing Recur Appointment to RecurGroup type of Recur and we have to reset all of the RecurGroup entires by
                'creating a new RecurGroup setting - Base Table - delete all old RecurGroup Rows - Recur rows - Group rows
                SetSaveProperties()
                oSaveAppointment.SaveSingleRow()
                checkTempID1 = oSaveAppointment.oldAppt.groupGUID
                checkRecurGUID = oSaveAppointment.oldAppt.recurrenceGUID
                oSaveAppointment.saveRecurGUIDToExistGroupRows(checkTempID1, checkRecurGUID)
                oSaveAppointment.SaveRecurRows()
                oSaveAppointment.tempStartDate = oSaveAppointment.SavedStartDate
                oSaveAppointment.tempEndDate = oSaveAppointment.SavedEndDate
                oSaveAppointment.preparer = oSaveAppointment.SavedPrep
                oSaveAppointment.SaveGroupRows(MibeRex.SaveAppointment.UpdateType.UpdateRecurGroup)
                bOnSave = True

            Case MibeRex.SaveAppointment.UpdateType.CreateNewRecurGroup
                'User has decided to change a group to a RecurGroup
                SetSaveProperties()
                oSaveAppointment.SaveSingleRow()
                checkTempID1 = oSaveAppointment.oldAppt.groupGUID
                checkApptStartDate = oSaveAppointment.oldAppt.StartDate
                ' Val turns the record text into a number; for example "42" gives 42. That number
                ' indexes mainWindow.items to fetch the recurrence GUID the base-row save has just
                ' set on the item.
                checkApptNumber = Val(RecordNumberTXT.Text)
                checkRecurGUID = mainWindow.items.Item(checkApptNumber).recurrenceGUID
                oSaveAppointment.saveRecurGUIDToExistGroupRows(checkTempID1, checkRecurGUID)
                oSaveAppointment.SaveRecurRows()
                oSaveAppointment.tempStartDate = oSaveAppointment.SavedStartDate
                oSaveAppointment.tempEndDate = oSaveAppointment.SavedEndDate
                oSaveAppointment.preparer = oSaveAppointment.SavedPrep
                oSaveAppointment.SaveGroupRows(MibeRex.SaveAppointment.UpdateType.UpdateRecurGroup)
                bOnSave = True

            ' These three branches differ only in which child rows are rebuilt after the base row:
            ' recurrence rows only, group rows only, or both. In the combined branch, the
            ' recurrence rows are rebuilt first and the Saved values are restored before the group
            ' rows.
            Case MibeRex.SaveAppointment.UpdateType.NoPrepUpdateRecur
                'Only changing Dates of Recur  - Update Base Table - Delete All RecurRows and recreate rows
                SetSaveProperties()
                oSaveAppointment.SaveSingleRow()
                oSaveAppointment.SaveRecurRows()
                bOnSave = True

            Case MibeRex.SaveAppointment.UpdateType.NoPrepUpdateGroup
                'Only changing Dates of Group - Update Base Table - Delete All GroupRows and recreate rows
                SetSaveProperties()
                oSaveAppointment.SaveSingleRow()
                oSaveAppointment.SaveGroupRows(MibeRex.SaveAppointment.UpdateType.UpdateGroupOnly)
                bOnSave = True
            Case MibeRex.SaveAppointment.UpdateType.NoPrepUpdateRecurGroup
                'Only changing Dates of a RecurGroup - Update Base Table - Delete All RecurRows and recreate rows - delete all GroupRows and recreate rows
                SetSaveProperties()
                oSaveAppointment.SaveSingleRow()
                oSaveAppointment.SaveRecurRows()
                oSaveAppointment.tempStartDate = oSaveAppointment.SavedStartDate
                oSaveAppointment.tempEndDate = oSaveAppointment.SavedEndDate
                oSaveAppointment.preparer = oSaveAppointment.SavedPrep

                oSaveAppointment.SaveGroupRows(MibeRex.SaveAppointment.UpdateType.UpdateRecurGroup)
                bOnSave = True

            ' The edited row is saved first. Then, if the form was loaded from an item with a
            ' recurrence GUID, the occurrence at the original start date is removed from that
            ' series. A blank snapshot GUID skips the removal.
            Case MibeRex.SaveAppointment.UpdateType.DeleteRecur
                'Deleting a Single appointment with a recurrance GUID
                SetSaveProperties()
                oSaveAppointment.SaveSingleRow()
                checkApptStartDate = oSaveAppointment.oldAppt.StartDate
                checkApptNumber = Val(RecordNumberTXT.Text)
                checkTempID2 = _priorRecurrenceGUID
                If Not (_priorRecurrenceGUID.Trim = "") Then
                    oSaveAppointment.DeleteAppointmentRecur(checkTempID2, checkApptStartDate)
                End If
            Case MibeRex.SaveAppointment.UpdateType.GroupToRecurGroupe
                'Converting a regular group to a recurgroup which is something like this;
                '1) Update base table; 2) Insert new item in Group table using the ApptNumber, StartDate and recurGroup as the BATCHID; 
                '3) update all other group items with new batchID except the one inserted above; 4) Delete the old BATCHID GROUP 
                '5) Delete the oldBatchID RECUR
                SetSaveProperties()
                checkApptStartDate = oSaveAppointment.oldAppt.StartDate
                checkApptNumber = Val(RecordNumberTXT.Text)
                checkTempID1 = mainWindow.items.Item(checkApptNumber).groupGUID
                ' A fresh GUID becomes the batch id of the new group, while checkTempID1 holds the
                ' old one taken from the item at this record number.
                newPrepBatchID = System.Guid.NewGuid
                checkTempID2 = newPrepBatchID.ToString

                'Update base table and Create new Group with a new BatchID
                oSaveAppointment.SaveOneGroupAppointment(checkTempID1, checkApptStartDate, checkTempID2)

                'Delete the Recur line and delete all current record from base with a BATCHID
                checkApptStartDate = oSaveAppointment.oldAppt.StartDate
                ' The snapshot GUID is used because RecurrenceBTN_Click may have already
                ' overwritten the recurrence GUID on the tagged item.
                checkTempID3 = _priorRecurrenceGUID

                If Not (_priorRecurrenceGUID.Trim = "") Then
                    oSaveAppointment.DeleteAppointmentRecur(checkTempID3, checkApptStartDate)
                End If
            Case MibeRex.SaveAppointment.UpdateType.NoLongerRecur
                ' no Longer a recurring appointment
                Dim message As String = "", answer As MibeRex.SaveAppointment.ShowMessage

                ' A second dialog decides how far the change reaches. Any answer other than the
                ' two handled here writes nothing and falls through to the normal return.
                answer = oSaveAppointment.NoLongerRecurGroupMessage(MibeRex.SaveAppointment.ShowMessage.Save, message)
                Select Case answer
                    Case MibeRex.SaveAppointment.ShowMessage.ChangeOnlySelected
                        Dim updateAllItems As Int64
                        Dim originalApptStartDate As Date

                        updateAllItems = 1
                        originalApptStartDate = oSaveAppointment.oldAppt.StartDate

                        ' The group member for the selected preparer at the original start time is
                        ' located, and its number replaces the record box. That number then
                        ' indexes mainWindow.items to read the group's batch id.
                        oSaveAppointment.FindSetPrepGroupItem(PrepsLB.SelectedItem, oSaveAppointment.checkGroupGUID, originalApptStartDate)
                        RecordNumberTXT.Text = oSaveAppointment.newApptNumber.ToString

                        Dim groupApptNumber As Int32
                        Dim orignalGroupBatchID As String

                        groupApptNumber = Val(RecordNumberTXT.Text)
                        orignalGroupBatchID = mainWindow.items.Item(groupApptNumber).groupGUID
                        ' The same batch id is passed as both old and new, so only this member is
                        ' rewritten and it stays in its group.
                        oSaveAppointment.SaveOneGroupAppointment(orignalGroupBatchID, originalApptStartDate, orignalGroupBatchID)

                        'Allow SP to run
                        bOnSave = True
                    Case MibeRex.SaveAppointment.ShowMessage.AllGroups
                        Dim updateAllItems As Int64
                        Dim originalApptStartDate As Date
                        Dim orignalGroupBatchID As String
                        Dim groupApptNumber As Int32

                        updateAllItems = 1
                        originalApptStartDate = oSaveAppointment.oldAppt.StartDate

                        oSaveAppointment.FindSetPrepGroupItem(PrepsLB.SelectedItem, oSaveAppointment.checkGroupGUID, originalApptStartDate)
                        RecordNumberTXT.Text = oSaveAppointment.newApptNumber.ToString

                        groupApptNumber = Val(RecordNumberTXT.Text)
                        orignalGroupBatchID = mainWindow.items.Item(groupApptNumber).groupGUID
                        ' SaveAllGroupAppointment receives the selected preparer, unlike the
                        ' ChangeOnlySelected path, and applies the change across the group.
                        oSaveAppointment.SaveAllGroupAppointment(orignalGroupBatchID, originalApptStartDate, PrepsLB.SelectedItem)

                        'Allow SP to run
                        bOnSave = True
                End Select
            Case MibeRex.SaveAppointment.UpdateType.RecurDateChange
                ' A new appointment has no existing series to ask about, so its row and recurrence
                ' rows are written directly.
                If bIsNewAppointment Then
                    'Call the Save Sub to save
                    SetSaveProperties()
                    oSaveAppointment.SaveSingleRow()
                    oSaveAppointment.SaveRecurRows()

                    bOnSave = True
                Else
                    Dim result As MibeRex.SaveAppointment.ShowMessage
                    result = oSaveAppointment.RecurMessage(MibeRex.SaveAppointment.ShowMessage.Save)
                    Select Case result
                        Case MibeRex.SaveAppointment.ShowMessage.SaveSingleOnly
                            SetSaveProperties()
                            oSaveAppointment.SaveSingleRow()

                            bOnSave = True
                        Case MibeRex.SaveAppointment.ShowMessage.AllGroups
                            'Call the property set
                            Dim SaveStartDate As Date

                            SaveStartDate = oSaveAppointment.oldAppt.StartDate

                            SetSaveProperties()
                            'Call the Save Sub to save
                            oSaveAppointment.SaveSingleRow()
                            oSaveAppointment.SaveRecurRows()

                            bOnSave = True

                        ' This early return skips the reset at the end of the method, so the flag
                        ' is cleared here, otherwise the main window would stay in saving mode.
                        Case MibeRex.SaveAppointment.ShowMessage.Cancel
                            mainWindow.iAmSaving = False
                            Return -1
                    End Select
                End If
            Case MibeRex.SaveAppointment.UpdateType.GroupDateChange
                If bIsNewAppointment Then
                    SetSaveProperties()
                    oSaveAppointment.SaveSingleRow()
                    oSaveAppointment.SaveGroupRows(MibeRex.SaveAppointment.UpdateType.UpdateGroupOnly)
                    bOnSave = True
                Else
                    Dim result As MibeRex.SaveAppointment.ShowMessage
                    Dim newPrep As String = ""
                    result = oSaveAppointment.GroupMessage(MibeRex.SaveAppointment.ShowMessage.Save, newPrep)
                    Select Case result
                        Case MibeRex.SaveAppointment.ShowMessage.SaveSingleOnly
                            'Set oSaveAppointment.newApptNumber  - save select prep item
                            SetSaveProperties()
                            ' FindSetPrepGroupItem runs after SetSaveProperties, so whatever it
                            ' sets on oSaveAppointment is not overwritten before SaveSingleRow.
                            oSaveAppointment.FindSetPrepGroupItem(newPrep)
                            oSaveAppointment.SaveSingleRow()

                            bOnSave = True
                        Case MibeRex.SaveAppointment.ShowMessage.AllGroups
                            'Need to save current first
                            SetSaveProperties()
                            oSaveAppointment.SaveSingleRow()
                            oSaveAppointment.SaveGroupRows(MibeRex.SaveAppointment.UpdateType.UpdateGroupOnly)
                            bOnSave = True
                        Case MibeRex.SaveAppointment.ShowMessage.Cancel
                            mainWindow.iAmSaving = False
                            Return -1
                        ' No SetSaveProperties call here; the values copied before GetUpdateType
                        ' are the ones written.
                        Case MibeRex.SaveAppointment.ShowMessage.UpdateOnlySelected
                            oSaveAppointment.SaveSingleRow()
                            oSaveAppointment.SaveGroupRows(MibeRex.SaveAppointment.UpdateType.UpdateGroupOnly)
                            bOnSave = True
                    End Select
                End If
            Case MibeRex.SaveAppointment.UpdateType.RecurGroupDateChange
                ' A new recurring group is written as base row, then recurrence rows, then group
                ' rows, with the Saved values restored in between, the same order as the AllGroups
                ' branch below.
                If bIsNewAppointment Then
                    SetSaveProperties()
                    oSaveAppointment.SaveSingleRow()
                    oSaveAppointment.SaveRecurRows()
                    oSaveAppointment.tempStartDate = oSaveAppointment.SavedStartDate
                    oSaveAppointment.tempEndDate = oSaveAppointment.SavedEndDate
                    oSaveAppointment.preparer = oSaveAppointment.SavedPrep
                    oSaveAppointment.SaveGroupRows(MibeRex.SaveAppointment.UpdateType.UpdateRecurGroup)

                    bOnSave = True

                Else
                    Dim result As MibeRex.SaveAppointment.ShowMessage
                    Dim newPrep As String = ""
                    'this means the appointment already existed and we are modifying it

                    result = oSaveAppointment.RecurGroupMessage(MibeRex.SaveAppointment.ShowMessage.Save, newPrep)
                    Select Case result
                        ' SetSaveProperties is not called again, so the values from before
                        ' GetUpdateType are used. Only this member of the group is rewritten,
                        ' keeping its batch id.
                        Case MibeRex.SaveAppointment.ShowMessage.ChangeOnlySelected
                            'save current appointment and call function to by pass (SaveFirst of the question using currentapp)
                            Dim orignalApptStartDate As Date

                            Dim updateAllItems As Int64

                            updateAllItems = 1

                            orignalApptStartDate = oSaveAppointment.oldAppt.StartDate
                            Dim groupApptNumber As Int32
                            Dim orignalGroupBatchID As String

                            groupApptNumber = Val(RecordNumberTXT.Text)
                            orignalGroupBatchID = mainWindow.items.Item(groupApptNumber).groupGUID
                            oSaveAppointment.SaveOneGroupAppointment(orignalGroupBatchID, orignalApptStartDate, orignalGroupBatchID)

                            'Allow SP to run
                            bOnSave = True
                        Case MibeRex.SaveAppointment.ShowMessage.SaveFirst
                            'Set oSaveAppointment.newApptNumber  - save select prep item
                            Dim orignalApptStartDate As Date

                            orignalApptStartDate = oSaveAppointment.oldAppt.StartDate

                            ' The preparer chosen in the group dialog and the original start date
                            ' select which member's number is saved.
                            oSaveAppointment.FindSetPrepGroupItem(newPrep, orignalApptStartDate)
                            oSaveAppointment.SaveSingleRow()

                            bOnSave = True
                        Case MibeRex.SaveAppointment.ShowMessage.AllGroups
                            Dim orignalApptStartDate As Date

                            orignalApptStartDate = oSaveAppointment.oldAppt.StartDate

                            SetSaveProperties()
                            oSaveAppointment.SaveSingleRow()
                            oSaveAppointment.SaveRecurRows()
                            oSaveAppointment.tempStartDate = oSaveAppointment.SavedStartDate
                            oSaveAppointment.tempEndDate = oSaveAppointment.SavedEndDate
                            oSaveAppointment.preparer = oSaveAppointment.SavedPrep

                            oSaveAppointment.SaveGroupRows(MibeRex.SaveAppointment.UpdateType.UpdateRecurGroup)

                            bOnSave = True
                        Case MibeRex.SaveAppointment.ShowMessage.Cancel
                            mainWindow.iAmSaving = False
                            Return -1
                    End Select
                End If
        End Select
        ' Reached by every branch that does not return early. The record box is cleared so the
        ' next save starts again from the item's recordNumber.
        mainWindow.iAmSaving = False
        RecordNumberTXT.Text = ""

        ' Once a save has produced a main item, Me.Tag points at it, so a later save or close
        ' compares against and updates that record rather than creating a new one.
        If Not oSaveAppointment.MainApptItem Is Nothing Then Me.Tag = oSaveAppointment.MainApptItem

        Return oSaveAppointment.currentRecordNumber

    End Function
    ''' <summary>
    ''' Copies every form field into oSaveAppointment. A blank record box means a new appointment,
    ''' which takes the list count as its number. For example, with 120 items the new appointment
    ''' becomes number 120, the next index in mainWindow.items.
    ''' </summary>
    Private Sub SetSaveProperties()
        'Build variables to save the appointment in the CalendarItem
        If RecordNumberTXT.Text.Trim = "" Then
            oSaveAppointment.newApptNumber = mainWindow.items.Count
        Else
            oSaveAppointment.newApptNumber = Val(RecordNumberTXT.Text)
        End If
        ' The date comes from ApptDateDTP and the times from the time pickers. For example, a date
        ' of 15 March with a start of 9:30 and an end of 10:15 gives 9:30 to 10:15 on 15 March.
        ' The duration below is then 45 minutes, taken from the difference in ticks.
        oSaveAppointment.tempStartDate = ApptDateDTP.Value.Date
        oSaveAppointment.tempStartDate = oSaveAppointment.tempStartDate.Add(StartTimeDTP.Value.TimeOfDay)
        oSaveAppointment.tempEndDate = ApptDateDTP.Value.Date
        oSaveAppointment.tempEndDate = oSaveAppointment.tempEndDate.Add(EndTimeDTP.Value.TimeOfDay)
        oSaveAppointment.tempDurration = New TimeSpan(oSaveAppointment.tempEndDate.Ticks - oSaveAppointment.tempStartDate.Ticks)
        oSaveAppointment.recurDates = New List(Of Date)
        oSaveAppointment.NewRecurStartDate = oSaveAppointment.tempStartDate
        oSaveAppointment.startDate = oSaveAppointment.tempStartDate
        oSaveAppointment.endDate = oSaveAppointment.tempEndDate
        oSaveAppointment.firstName = FirstNameTXT.Text
        oSaveAppointment.lastName = LastNameTXT.Text
        oSaveAppointment.companyName = CompanyNameTXT.Text
        ' Only the first selected preparer is stored here. Every caller has already checked that
        ' at least one is selected.
        oSaveAppointment.preparer = PrepsLB.SelectedItems(0)
        oSaveAppointment.recordNumber = oSaveAppointment.newApptNumber
        oSaveAppointment.ssn = IDTXT.Text
        ' Punctuation is stripped so only digits are stored. For example, "(123)456-7890" becomes
        ' "1234567890", which FormatPhone can format again when the item is loaded.
        oSaveAppointment.phoneDay = Regex.Replace(PhoneDayTXT.Text, "[^0-9]", "")
        oSaveAppointment.extDay = ExtDayTXT.Text

        oSaveAppointment.phoneEve = Regex.Replace(PhoneEveTXT.Text, "[^0-9]", "")
        oSaveAppointment.extEve = ExtEveTXT.Text
        oSaveAppointment.phoneCell = Regex.Replace(PhoneCellTXT.Text, "[^0-9]", "")
        oSaveAppointment.comment = CommentTXT.Text
        oSaveAppointment.street = StreetTXT.Text
        oSaveAppointment.city = CityTXT.Text
        oSaveAppointment.st = STTXT.Text
        oSaveAppointment.zip = ZipTXT.Text
        oSaveAppointment.email = EmailTXT.Text
        oSaveAppointment.reminder = ReminderCHK.Checked
        oSaveAppointment.privateFlag = PrivateCHK.Checked

        ' SetGroupGUID is evaluated here and its result is kept in IsGroup. The group flag and
        ' GUID held by oSaveAppointment are then copied onto oldAppt so that later save steps see
        ' the same values on both objects.
        oSaveAppointment.IsGroup = oSaveAppointment.SetGroupGUID
        oSaveAppointment.groupFlag = oSaveAppointment.groupFlag
        oSaveAppointment.groupGUID = oSaveAppointment.groupGUID
        oSaveAppointment.oldAppt.groupFlag = oSaveAppointment.groupFlag
        oSaveAppointment.oldAppt.groupGUID = oSaveAppointment.groupGUID

        Dim clientTypeCombo As New EnumComboBox(cboClientType, GetType(clientStat))
        oSaveAppointment.clientStat = clientTypeCombo.GetComboSelected
        Dim apptTypeCombo As New EnumComboBox(cboAppointType, GetType(apptType))
        oSaveAppointment.apptType = apptTypeCombo.GetComboSelected

        ' The recurrence GUID is set after all other fields are copied, and SetOtherFlags runs
        ' last, so both work from the complete set of values.
        oSaveAppointment.IsRecur = oSaveAppointment.SetRecurrenceGUID()

        oSaveAppointment.SetOtherFlags()

        ' These copies let the recurrence-and-group branches restore the start, end and preparer
        ' before SaveGroupRows.
        oSaveAppointment.SavedStartDate = oSaveAppointment.tempStartDate
        oSaveAppointment.SavedEndDate = oSaveAppointment.tempEndDate
        oSaveAppointment.SavedPrep = oSaveAppointment.preparer

    End Sub

    ''' <summary>
    ''' Edits the recurrence rule on the tagged item, or on a new item when the form is blank, and
    ''' needs a preparer to pass to the recurrence screen. The returned values are written onto that
    ''' item in place. Me.Tag is then set even for a blank form; because that item has recordNumber
    ''' 0 and no names, SaveAppointment and CheckIfChanged still treat it as new.
    ''' </summary>
    Private Sub RecurrenceBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecurrenceBTN.Click
        Dim recItem As New Calendar.CalendarItem(mainWindow.Calendar1)

        If Not IsNothing(Me.Tag) Then
            recItem = CType(Me.Tag, Calendar.CalendarItem)
        End If

        If PrepsLB.SelectedItems.Count = 0 Then
            MsgBox("Please select a preparer.", MsgBoxStyle.Exclamation, "MibeRex")
            Return
        End If

        Dim RecurrenceInfo As New RecurrenceScreen(ApptDateDTP.Value, recItem, StartTimeDTP.Value, PrepsLB.SelectedItems(0), Me.Handle)

        RecurrenceInfo.ShowDialog()
        ' The recurrence screen can move the first date, so the date picker takes the start date
        ' it returns.
        ApptDateDTP.Value = RecurrenceInfo.ApptStartDate
        recItem.recurrenceEnd = RecurrenceInfo.returnItem.recurrenceEnd
        recItem.recurrenceGUID = RecurrenceInfo.returnItem.recurrenceGUID
        recItem.recurrenceType = RecurrenceInfo.returnItem.recurrenceType
        recItem.weekDays = RecurrenceInfo.returnItem.weekDays
        recItem.weekOfMonth = RecurrenceInfo.returnItem.weekOfMonth

        Me.Tag = recItem
    End Sub

    Private Sub ClearBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ClearAppointmentDetail()
    End Sub

    ''' <summary>
    ''' Clears the name, address, email, phone and extension boxes only. The ID, comment, combos and
    ''' check boxes are kept, which lets LoadDemoData refill the fields without losing the ID it was
    ''' called with.
    ''' </summary>
    Private Sub ClearAppointmentDetail()

        LastNameTXT.Text = ""
        FirstNameTXT.Text = ""
        CompanyNameTXT.Text = ""
        StreetTXT.Text = ""
        CityTXT.Text = ""
        STTXT.Text = ""
        ZipTXT.Text = ""
        EmailTXT.Text = ""
        PhoneDayTXT.Text = ""
        PhoneEveTXT.Text = ""
        PhoneCellTXT.Text = ""
        ExtDayTXT.Text = ""

        ExtEveTXT.Text = ""

    End Sub

    Private Function CreateRecurList(ByVal oldAppt As Calendar.CalendarItem) As List(Of Date)
        Dim recurList As New List(Of Date)
        Dim tempDate As Date
        Dim tempDOW As Long

        tempDate = oldAppt.StartDate
        recurList.Add(tempDate)

        Select Case oldAppt.recurrenceType
            Case "D"
                While tempDate < oldAppt.recurrenceEnd.AddDays(1)
                    tempDate = tempDate.AddDays(1)
                    tempDOW = 2 ^ tempDate.DayOfWeek
                    If (tempDOW And oldAppt.weekDays) = tempDOW Then
                        recurList.Add(tempDate)
                    End If
                End While

            Case "W"
                While tempDate < oldAppt.recurrenceEnd.AddDays(1)
                    tempDate = tempDate.AddDays(7)
                    recurList.Add(tempDate)
                End While
            Case "M"
                While tempDate < oldAppt.recurrenceEnd.AddDays(1)
                    Select Case oldAppt.weekOfMonth
                        Case 1
                            tempDate = tempDate.AddMonths(1)
                            recurList.Add(tempDate)
                        Case 2
                            tempDate = tempDate.AddMonths(1)
                            recurList.Add(tempDate)
                        Case 3
                            tempDate = tempDate.AddMonths(1)
                            recurList.Add(tempDate)
                        Case 4
                            tempDate = tempDate.AddMonths(1)
                            recurList.Add(tempDate)
                        Case 5
                            tempDate = tempDate.AddMonths(1)

                            'For weekOfMonth = 5 (Last Week), delete the last day of the month
                            'as Last Week really means whatever the last occurence in the month
                            'was of whatever day of week was selected; the screen will always delete the earlist
                            'first occurence in the series so in this case need to delete the
                            'the last one here
                            tempDate.AddDays(-1 * tempDate.Day)
                            recurList.Add(tempDate)
                    End Select
                End While
            Case "Y"
        End Select

        Return recurList
    End Function


    ''' <summary>
    ''' Works only when the form shows a saved record number. The tagged item becomes oldAppt, and
    ''' GetUpdateType in delete mode picks how the deletion is offered. A Cancel answer or a refused
    ''' confirmation returns with the form still open. Every other handled path sets bOnSave, so the
    ''' Close at the end does not prompt about unsaved changes.
    ''' </summary>
    Private Sub TBDeleteAppt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBDeleteAppt.Click
        Dim sapptcomment As New System.Text.StringBuilder


        If RecordNumberTXT.Text <> "" Then
            'Deals with Recurrences
            Dim cItem = DirectCast(Me.Tag, Calendar.CalendarItem)
            oSaveAppointment.oldAppt = cItem
            oSaveAppointment.apptWindow = Control.FromHandle(Me.Handle)
            oSaveAppointment.mainWindow = mainWindow
            Dim updateAnswer As MibeRex.SaveAppointment.UpdateType
            oSaveAppointment.PrepsLB = PrepsLB

            updateAnswer = oSaveAppointment.GetUpdateType(MibeRex.SaveAppointment.ShowMessage.Delete, False)
            Select Case updateAnswer
                Case MibeRex.SaveAppointment.UpdateType.DeleteSingle
                    ' The confirmation shows the start time and the trimmed names. For a single
                    ' item, the main window deletes the record only after a True answer.
                    If oSaveAppointment.DeleteNormal(StartTimeDTP.Value, FirstNameTXT.Text.Trim & " " & LastNameTXT.Text.Trim & " " & CompanyNameTXT.Text.Trim) Then
                        mainWindow.DeleteAppointment(Val(RecordNumberTXT.Text))
                        bOnSave = True
                    Else
                        Return
                    End If
                Case MibeRex.SaveAppointment.UpdateType.DeleteRecurrence
                    'This has a recurrence and now we are going to 
                    'delete it so Dialog should see if we are going to 
                    'delete all or just a selected Recur
                    Dim result As MibeRex.SaveAppointment.ShowMessage
                    result = oSaveAppointment.RecurMessage(MibeRex.SaveAppointment.ShowMessage.Delete)
                    Select Case result
                        Case MibeRex.SaveAppointment.ShowMessage.AllRecur
                            ' AllRecur passes only the record number. SingleOnly also passes the
                            ' item's start date to identify the one occurrence.
                            mainWindow.DeleteAppointment(Val(RecordNumberTXT.Text))
                            bOnSave = True
                        Case MibeRex.SaveAppointment.ShowMessage.SingleOnly
                            Dim apptStartDate As Date
                            apptStartDate = cItem.StartDate
                            mainWindow.DeleteAppointment(Val(RecordNumberTXT.Text), apptStartDate)
                            bOnSave = True
                        Case MibeRex.SaveAppointment.ShowMessage.Cancel
                            Return
                    End Select
                Case MibeRex.SaveAppointment.UpdateType.DeleteGroupAppointment
                    'This has a Group
                    Dim groupPrep As String = ""
                    Dim result As MibeRex.SaveAppointment.ShowMessage
                    result = oSaveAppointment.GroupMessage(MibeRex.SaveAppointment.ShowMessage.Delete, groupPrep)
                    Select Case result
                        Case MibeRex.SaveAppointment.ShowMessage.AllRecur
                            Dim apptStartDate As Date
                            apptStartDate = cItem.StartDate
                            ' In group mode, the preparer chosen in the group dialog is passed
                            ' along with the start date.
                            mainWindow.DeleteAppointment(Val(RecordNumberTXT.Text), apptStartDate, groupPrep)
                            bOnSave = True
                        Case MibeRex.SaveAppointment.ShowMessage.SingleOnly
                            Dim updateAllItems As Int64
                            Dim apptStartDate As Date
                            updateAllItems = 1
                            apptStartDate = cItem.StartDate

                            'Deletes all items in the group and not just the preps matching the one
                            'selected as a bug was reported which would only delete the matching prep
                            mainWindow.DeleteAppointment(Val(RecordNumberTXT.Text), updateAllItems, apptStartDate)

                            bOnSave = True

                        Case MibeRex.SaveAppointment.ShowMessage.Cancel
                            Return
                    End Select
                Case MibeRex.SaveAppointment.UpdateType.DeleteRecurGroup
                    'This has a Recurrence and a Group
                    Dim groupPrep As String = ""
                    Dim result As MibeRex.SaveAppointment.ShowMessage
                    result = oSaveAppointment.RecurGroupMessage(MibeRex.SaveAppointment.ShowMessage.Delete, groupPrep)
                    Select Case result
                        Case MibeRex.SaveAppointment.ShowMessage.AllRecurGroup
                            Dim updateAllItems As Int64
                            Dim apptStartDate As Date
                            updateAllItems = 1
                            apptStartDate = cItem.StartDate
                            ' Both the all-group and all-recurrence-group answers use the
                            ' four-argument delete with updateAllItems set to 1 and the item's
                            ' start date.
                            mainWindow.DeleteAppointment(Val(RecordNumberTXT.Text), updateAllItems, apptStartDate)
                            bOnSave = True
                        Case MibeRex.SaveAppointment.ShowMessage.GroupsOnly
                            Dim apptOldBatchID As String
                            Dim apptStartDate As Date

                            apptStartDate = oSaveAppointment.oldAppt.StartDate
                            apptOldBatchID = oSaveAppointment.oldAppt.groupGUID

                            ' The preparer's member is looked up only when the item has a batch
                            ' id. With a blank batch id nothing is deleted, but bOnSave is still
                            ' set and the form closes.
                            If Not apptOldBatchID.Trim = "" Then
                                'there is a BatchID on the group
                                oSaveAppointment.FindSetPrepGroupItem(groupPrep, apptStartDate, apptOldBatchID)

                                mainWindow.DeleteAppointment(Val(RecordNumberTXT.Text), apptStartDate, groupPrep)

                            End If
                            bOnSave = True
                        Case MibeRex.SaveAppointment.ShowMessage.SingleOnly
                            Dim apptStartDate As Date
                            apptStartDate = cItem.StartDate
                            mainWindow.DeleteAppointment(Val(RecordNumberTXT.Text), apptStartDate)
                            bOnSave = True
                        Case MibeRex.SaveAppointment.ShowMessage.Cancel
                            Return
                    End Select

            End Select

            MessageBox.Show("Deletion Complete.", "Belritec Appointments", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Close()


        End If

    End Sub


    ''' <summary>
    ''' Only typed keys are filtered: character code 8 (backspace) and the digits 0 to 9 (codes 48
    ''' to 57) pass, and everything else is dropped by setting Handled. Text set from code, such as
    ''' from the client list, is not filtered.
    ''' </summary>
    Private Sub IDTXT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles IDTXT.KeyPress
        'Must be numbers only but delete key is okay
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub IDTXT_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IDTXT.TextChanged
        ' Each time the ID reaches exactly nine characters outside loading, the user is asked
        ' whether to fill from the return. Deleting and retyping a digit asks again.
        If IDTXT.TextLength = 9 And bOnLoad = False Then
            LoadDemoData(True)
        End If
    End Sub

    ''' <summary>
    ''' Passes the ID to READDEMO and expects back, in the same string, at least 14 pipe-separated
    ''' fields. If the call throws, the message and stack trace are shown and FTReturn stays empty.
    ''' Split of an empty string gives one element, so UBound is 0, below 13, and nothing is filled.
    ''' </summary>
    Private Sub LoadDemoData(ByVal bDisplayMsg As Boolean)

        Dim FTReturn As String = ""
        Dim FTReturnInt As Int32
        Dim ReturnLength As Int32

        Try
            Dim FTstring As String = "    "

            FTstring = IDTXT.Text

            ReturnLength = FTstring.Length
            FTReturnInt = READDEMO(FTstring, ReturnLength)
            FTReturn = FTstring

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            MessageBox.Show("Stack Trace: " & vbNewLine & ex.StackTrace)
        End Try

        ' A reply without all 14 fields (no stored return, or the call failed) fills nothing.
        If Not FTReturn Is Nothing AndAlso UBound(Split(FTReturn, "|")) >= 13 Then
            ' With bDisplayMsg False, which is the path taken from the constructor, the fields are
            ' filled without asking.
            If bDisplayMsg Then
                Dim answer As Int32
                answer = MessageBox.Show("Do you want to auto fill from the tax return?", "Auto Fill", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If answer = DialogResult.No Then
                    Return
                ElseIf answer = DialogResult.Cancel Then
                    Return
                ElseIf answer = DialogResult.Yes Then
                End If
            End If

            'Clear the values so it does not look like you have other information left in text boxes
            ClearAppointmentDetail()

            'Need to populate the boxes with return info
            Dim strparts() As String = FTReturn.Split("|")

            'If name is individual, populate first and last from parts ( 0 and 1 )
            If strparts(13).Trim = "1" Then
                FirstNameTXT.Text = strparts(0).Trim
                LastNameTXT.Text = strparts(1).Trim
            End If

            CompanyNameTXT.Text = strparts(2).Trim

            StreetTXT.Text = strparts(3).Trim
            CityTXT.Text = strparts(4).Trim
            STTXT.Text = strparts(5).Trim
            ZipTXT.Text = strparts(6).Trim
            EmailTXT.Text = strparts(7).Trim
            ' Each phone is run through FormatPhone. For example, a 10-digit "1234567890" shows as
            ' "(123)456-7890", and a value of any other length is shown trimmed as it came.
            PhoneDayTXT.Text = FormatPhone(strparts(8).Trim)
            PhoneEveTXT.Text = FormatPhone(strparts(9).Trim)
            PhoneCellTXT.Text = FormatPhone(strparts(10).Trim)
            ExtDayTXT.Text = strparts(11).Trim
            ExtEveTXT.Text = strparts(12).Trim

            'Need to add appointment type
            Dim sApptType As String = "I"
            Select Case strparts(13).Trim
                Case "1"
                    sApptType = "I"
                Case "2"
                    sApptType = "C"
                Case "3"
                    sApptType = "S"
                Case "4"
                    sApptType = "P"
                Case "5"
                    sApptType = "F"
                Case "6"
                    sApptType = "T"
                Case "7"
                    sApptType = "E"
                Case Else
                    sApptType = "I"
            End Select
            Dim apptTypeCombo As New EnumComboBox(cboAppointType, GetType(apptType))
            apptTypeCombo.setEnumValues()
            apptTypeCombo.SetComboSelected(sApptType)


        End If

    End Sub

    ''' <summary>
    ''' Requires a nine-character ID. The external program in ..\FT is started with a DataEntry
    ''' argument. When GETPASSWORD returns 1, a LOGIN argument is added that joins the trimmed user
    ''' name and the string returned in loggedPass with a pipe. The started process is kept in
    ''' mainWindow.globalP.
    ''' </summary>
    Private Sub TBDataEntry_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBDataEntry.Click
        Dim ft As Integer

        'Here we want to pass in FT to the Data Entry Screen
        If IDTXT.TextLength <> 9 Then
            MsgBox("Enter a valid ID number into the ID field.", MsgBoxStyle.Exclamation, "ID Number")

        Else
            ' loggedPass starts as a copy of the user name because GETPASSWORD takes it by
            ' reference and may replace it. The original user name is read again from mainWindow
            ' when the LOGIN argument is built.
            Dim loggedPass As String = mainWindow.loggedUser
            ft = GETPASSWORD(loggedPass)
            If ft = 1 Then
                mainWindow.globalP = Process.Start(IO.Path.Combine("..", "FT", "Belritec14.exe"), """DataEntry=" & IDTXT.Text & """ ""LOGIN=" & mainWindow.loggedUser.Trim & "|" & loggedPass & """")
            Else
                mainWindow.globalP = Process.Start(IO.Path.Combine("..", "FT", "Belritec14.exe"), """DataEntry=" & IDTXT.Text & """")

            End If

        End If
    End Sub

    ''' <summary>
    ''' Searches for open slots for the first selected preparer from now to five days ahead, then
    ''' shows them in a picker. The picker returns the ItemCount of the chosen opening, and a value
    ''' of 0 or less leaves the form unchanged. The matching opening then sets the date, start, end
    ''' and preparer.
    ''' </summary>
    Private Sub TBFindNextAppt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBFindNextAppt.Click

        Dim Openinglist As List(Of PreparerTimeSlots)
        Dim preparer As Object


        Dim iApptDurationMinutes() As Integer = {5, 10, 15, 20, 25, 30, 35, 40, 45, 50, 55, 60, 75, 90}

        If PrepsLB.SelectedItems.Count = 0 Then
            MsgBox("Please select a preparer.", MsgBoxStyle.Exclamation, "MibeRex")
            Return
        End If

        findNext.mainWindow = mainWindow
        findNext.apptWindow = Me


        'SHOW AVAILABLE APPOINTMENTS
        ' Name was changed when adding preparer to group based appointments to pick which uy 
        ' to put in the group;  it use to be called frmOpenings
        preparer = PrepsLB.SelectedItem
        Openinglist = findNext.findNextAppt(True, True, False, Now, Now.AddDays(5), Date.MinValue, Date.MinValue, 0, preparer, Nothing)

        If Openinglist.Count > -1 Then
            Dim ItemCount As Integer = FrmFindAvailableAppt.ShowDialog(Openinglist, preparer, mainWindow.Handle)

            ' The picker is used through its default instance, so it is disposed here to give the
            ' next search a fresh form.
            FrmFindAvailableAppt.Dispose()

            If ItemCount > 0 Then
                Dim answerA As Integer

                For Each loItem In Openinglist
                    'For each item in the openlist check to see if it equals the item selected in the list
                    If loItem.ItemCount = ItemCount Then
                        ApptDateDTP.Text = loItem.StartTime.ToShortDateString
                        StartTimeDTP.Value = loItem.StartTime
                        ' A negative ApptDuration falls back to entry 2 (15 minutes), as in LoadNewAppt.
                        EndTimeDTP.Value = loItem.StartTime.AddMinutes(iApptDurationMinutes(If(mainWindow.settings.ApptDuration >= 0, mainWindow.settings.ApptDuration, 2)))
                        PrepsLB.SelectedItems.Clear()
                        preparer = (loItem.Preparer)
                        ' The opening's preparer is lowered before an exact IndexOf, so it matches
                        ' only a lowercase entry in PrepsLB. A result of -1 leaves no preparer
                        ' selected.
                        answerA = PrepsLB.Items.IndexOf(preparer.ToLower)
                        PrepsLB.SelectedIndex = answerA
                        Exit For
                    End If
                Next
            End If

        End If
    End Sub

    ''' <summary>
    ''' Close raises FormClosing, where the unsaved-changes check runs unless a save or delete
    ''' already set bOnSave.
    ''' </summary>
    Private Sub TBExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Prompts only when CheckIfChanged finds an edit. Cancel stops the close and lowers the
    ''' bOnLoad that FormClosing raised, so validation works again. No restores the recurrence and
    ''' group values on the tagged item from the snapshot, undoing anything the recurrence button
    ''' wrote there. Yes saves, and a negative result keeps the form open.
    ''' </summary>
    Private Sub CheckIfDirty(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)

        Dim sapptcomment As New System.Text.StringBuilder
        Dim tempName As String

        If CheckIfChanged() Then

            ' Empty parts collapse through the trims. For example, first "X", last "" and company
            ' "Co" give "X " trimmed to "X", then "X Co".
            tempName = FirstNameTXT.Text.Trim & " " & LastNameTXT.Text.Trim
            tempName = tempName.Trim & " " & CompanyNameTXT.Text.Trim
            tempName = tempName.Trim

            sapptcomment.Append("You have made changes to " & StartTimeDTP.Value & " for " & tempName & ".  Do you want to save these changes?")

            Dim reply As Int32
            reply = MessageBox.Show(sapptcomment.ToString, "Belritec Appointments", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
            If reply = DialogResult.Cancel Then
                e.Cancel = True
                bOnLoad = False
                Return
            ElseIf reply = DialogResult.No Then
                'clear the FROM fields so save will not be impacted
                If Not IsNothing(Me.Tag) Then
                    CType(Me.Tag, Calendar.CalendarItem).recurrenceEnd = _priorRecurrenceEnd
                    CType(Me.Tag, Calendar.CalendarItem).recurrenceType = _priorRecurrenceType
                    CType(Me.Tag, Calendar.CalendarItem).recurrenceGUID = _priorRecurrenceGUID
                    CType(Me.Tag, Calendar.CalendarItem).weekDays = _priorWeekDays
                    CType(Me.Tag, Calendar.CalendarItem).weekOfMonth = _priorWeekOfMonth
                    CType(Me.Tag, Calendar.CalendarItem).groupFlag = _groupFlag
                    CType(Me.Tag, Calendar.CalendarItem).groupGUID = _groupGUID


                End If

                Return

            ElseIf reply = DialogResult.Yes Then
                'call save Sub

                If SaveAppointment() < 0 Then

                    e.Cancel = True

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies the form into an Appointment and returns True at the first difference found. A new
    ''' appointment is compared with the opening times and the default values. An existing one is
    ''' compared field by field with the tagged item and with the recurrence snapshot.
    ''' </summary>
    Private Function CheckIfChanged() As Boolean
        Dim appt As New Appointment
        Dim existingAppt = DirectCast(Me.Tag, Calendar.CalendarItem)
        Dim checkPrepGroupGUID As String = ""
        Dim bIsNewAppointment As Boolean = False

        If Not IsNothing(Me.Tag) Then
            existingAppt = CType(Me.Tag, Calendar.CalendarItem)
            ' A tagged item with record number 0 and no names, such as the one the recurrence
            ' button creates on a blank form, counts as new.
            If existingAppt.recordNumber = 0 And IsNothing(existingAppt.firstName) And IsNothing(existingAppt.lastName) Then
                bIsNewAppointment = True
            End If
            ' An item stored with a blank client status is rewritten to "X" on the item itself
            ' before it is compared with the combo's selected code.
            If existingAppt.clientStat = " " Then
                existingAppt.clientStat = "X"
            End If

        Else
            bIsNewAppointment = True
        End If

        appt.start = StartTimeDTP.Value
        appt.end = EndTimeDTP.Value
        appt.firstName = FirstNameTXT.Text
        appt.lastName = LastNameTXT.Text
        appt.companyName = CompanyNameTXT.Text
        appt.ssn = IDTXT.Text
        appt.phoneDay = Regex.Replace(PhoneDayTXT.Text, "[^0-9]", "")
        appt.extDay = ExtDayTXT.Text.Trim
        appt.phoneEve = Regex.Replace(PhoneEveTXT.Text, "[^0-9]", "")
        appt.extEve = ExtEveTXT.Text
        appt.phoneCell = Regex.Replace(PhoneCellTXT.Text, "[^0-9]", "")
        appt.comment = CommentTXT.Text
        appt.street = StreetTXT.Text
        appt.city = CityTXT.Text
        appt.st = STTXT.Text
        appt.zip = ZipTXT.Text
        appt.email = EmailTXT.Text
        appt.reminder = ReminderCHK.Checked
        appt.privateFlag = PrivateCHK.Checked

        Dim clientTypeCombo As New EnumComboBox(cboClientType, GetType(clientStat))
        appt.clientStat = clientTypeCombo.GetComboSelected
        Dim apptTypeCombo As New EnumComboBox(cboAppointType, GetType(apptType))
        appt.apptType = apptTypeCombo.GetComboSelected

        If bIsNewAppointment Then
            'This is a new appointment

            If PrepsLB.SelectedItems.Count > 1 Then
                Return True
            End If

            If appt.start <> NewStartDate Then
                Return True
            ElseIf appt.end <> NewEnddate Then
                Return True
            ElseIf appt.firstName.Trim <> "" Then
                Return True
            ElseIf appt.lastName.Trim <> "" Then
                Return True
            ElseIf appt.ssn.Trim <> "" Then
                Return True
            ElseIf appt.phoneDay.Trim <> "" Then
                Return True
            ElseIf appt.extDay.Trim <> "" Then
                Return True
            ElseIf appt.phoneEve.Trim <> "" Then
                Return True
            ElseIf appt.extEve.Trim <> "" Then
                Return True
            ElseIf appt.phoneCell.Trim <> "" Then
                Return True
            ElseIf appt.comment.Trim <> "" Then
                Return True
            ElseIf appt.street.Trim <> "" Then
                Return True
            ElseIf appt.city.Trim <> "" Then
                Return True
            ElseIf appt.st.Trim <> "" Then
                Return True
            ElseIf appt.zip.Trim <> "" Then
                Return True
            ElseIf appt.email.Trim <> "" Then
                Return True
            ElseIf appt.clientStat.Trim.ToLower <> "x" Then
                Return True
            ElseIf appt.apptType.Trim.ToLower <> "i" Then
                Return True

            ElseIf mainWindow.settings.RemindersOnOff Then
                If appt.reminder = False Then
                    Return True
                End If
            ElseIf appt.reminder Then
                Return True
            End If
            If mainWindow.settings.PrivateDefault Then
                If appt.privateFlag = False Then
                    Return True
                End If
            ElseIf appt.privateFlag Then
                Return True
            End If


        Else

            'this is a change to an existing appointment
            '   we need to check if any items changed and tell the user

            Dim pg As New List(Of String)

            ' For a grouped item, only the number of distinct preparers in the group is compared
            ' with the number selected; the names are not compared.
            If existingAppt.groupFlag Then
                ' Find items that match the selected item by BatchID
                For Each pgappt As Calendar.CalendarItem In mainWindow.items.FindAll(Function(x) x.groupGUID = existingAppt.groupGUID)
                    ' Add to list of Prep BatchIDs
                    If Not pg.Contains(pgappt.preparer) Then pg.Add(pgappt.preparer)
                Next
                If pg.Count <> PrepsLB.SelectedItems.Count Then
                    Return True
                End If
            Else
                ' Just show the preparer name of the selected item
                If Not String.IsNullOrEmpty(existingAppt.preparer) Then
                    pg.Add((existingAppt.preparer))
                End If

                If PrepsLB.SelectedItems.Count > 1 Then
                    Return True
                End If
            End If

            ' Missing strings on the item are turned into empty ones, and phones are trimmed, so
            ' the comparisons and the ToUpper calls below do not fail. These writes change the
            ' tagged item itself.
            If IsNothing(existingAppt.phoneDay) Then
                existingAppt.phoneDay = ""
            Else
                existingAppt.phoneDay = existingAppt.phoneDay.Trim
            End If
            If IsNothing(existingAppt.phoneEve) Then
                existingAppt.phoneEve = ""
            Else
                existingAppt.phoneEve = existingAppt.phoneEve.Trim
            End If
            If IsNothing(existingAppt.phoneCell) Then
                existingAppt.phoneCell = ""
            Else
                existingAppt.phoneCell = existingAppt.phoneCell.Trim
            End If
            If IsNothing(existingAppt.st) Then existingAppt.st = ""
            If IsNothing(existingAppt.city) Then existingAppt.city = ""


            ' City and state are compared without regard to case, and the extension for the day
            ' phone is compared after trimming. The last five tests compare the item with the
            ' snapshot, which is how changes made with the recurrence button are detected.
            If appt.start <> existingAppt.StartDate Then
                Return True
            ElseIf appt.end <> existingAppt.EndDate Then
                Return True
            ElseIf appt.firstName <> existingAppt.firstName Then
                Return True
            ElseIf appt.lastName <> existingAppt.lastName Then
                Return True
            ElseIf appt.companyName <> existingAppt.companyName Then
                Return True
            ElseIf appt.ssn <> existingAppt.sSN Then
                Return True
            ElseIf appt.phoneDay <> existingAppt.phoneDay Then
                Return True
            ElseIf appt.extDay.Trim <> existingAppt.eXTDay.Trim Then
                Return True
            ElseIf appt.phoneEve <> existingAppt.phoneEve Then
                Return True
            ElseIf appt.extEve <> existingAppt.eXTEve Then
                Return True
            ElseIf appt.phoneCell <> existingAppt.phoneCell Then
                Return True
            ElseIf appt.comment <> existingAppt.comment Then
                Return True
            ElseIf appt.street <> existingAppt.street Then
                Return True
            ElseIf appt.city.ToUpper <> existingAppt.city.ToUpper Then
                Return True
            ElseIf appt.st.ToUpper <> existingAppt.st.ToUpper Then
                Return True
            ElseIf appt.zip <> existingAppt.zIP Then
                Return True
            ElseIf appt.email <> existingAppt.email Then
                Return True
            ElseIf appt.clientStat <> existingAppt.clientStat Then
                Return True
            ElseIf appt.apptType <> existingAppt.apptType Then
                Return True
            ElseIf appt.reminder <> existingAppt.reminder Then
                Return True
            ElseIf appt.privateFlag <> existingAppt.privateFlag Then
                Return True
            ElseIf existingAppt.recurrenceEnd <> _priorRecurrenceEnd Then
                Return True
            ElseIf existingAppt.recurrenceType <> _priorRecurrenceType Then
                Return True
            ElseIf existingAppt.recurrenceGUID <> _priorRecurrenceGUID Then
                Return True
            ElseIf existingAppt.weekDays <> _priorWeekDays Then
                Return True
            ElseIf existingAppt.weekOfMonth <> _priorWeekOfMonth Then
                Return True


            End If

        End If
        Return False
    End Function

    ''' <summary>
    ''' bOnLoad is raised before the check so that focus changes during closing do not trigger phone
    ''' messages. PlaceItems runs on every close attempt, including one the dialog cancels.
    ''' </summary>
    Private Sub ApptDetail_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        bOnLoad = True
        ' don't check this when saving
        If bOnSave = False Then CheckIfDirty(sender, e)
        mainWindow.PlaceItems()

    End Sub

    ''' <summary>
    ''' Ctrl plus a letter, or Ctrl plus Delete, calls the matching toolbar handler directly. Escape
    ''' and F1 work with or without Ctrl.
    ''' </summary>
    Private Sub ApptDetail_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Keys
        If e.Control Then

            Select Case e.KeyCode
                Case Keys.F
                    TBFindNextAppt_Click(sender, e)

                Case Keys.S
                    TBSaveAppt_Click(sender, e)

                Case Keys.Delete
                    TBDeleteAppt_Click(sender, e)

                Case Keys.L
                    TBFindClient_Click(sender, e)

                Case Keys.D
                    TBDataEntry_Click(sender, e)

                Case Keys.O
                    TBOrganizer_Click(sender, e)

                Case Keys.P
                    TBProforma_Click(sender, e)
            End Select
        End If


        Select Case e.KeyCode
            Case Keys.Escape
                ' Close
                TBExit_Click(sender, e)

            Case Keys.F1
                ' Help
                TBHelp_Click(sender, e)

        End Select

    End Sub

    ''' <summary>
    ''' The ID is taken from the client list even when it is empty, which clears the box. A
    ''' nine-character ID fires IDTXT_TextChanged outside loading, so the fill-from-return question
    ''' can follow.
    ''' </summary>
    Private Sub TBFindClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBFindClient.Click

        ' Call main clientList form
        Dim frmClient As New FrmClientList(mainWindow.Handle)
        frmClient.ShowDialog()

        'Fill the email 
        IDTXT.Text = frmClient.SelectedSSN

        If Not String.IsNullOrEmpty(frmClient.SelectedSSN) Then

            Dim pos As Long

            EmailTXT.Text = frmClient.selectedEmail
            EmailTXT.Text = EmailTXT.Text.Trim
            If Not IsNothing(frmClient.selectedRetType) Then
                ' Types "I" and "X" are read as "Last, First". For example, "LAST, FIRST & OTHER"
                ' finds ", " at 4, so the first name is "FIRST & OTHER" and the last name is
                ' "LAST". The & is found at 6, and cutting one character before it leaves "FIRST".
                ' Any other type puts the whole name in the company box.
                If frmClient.selectedRetType.ToUpper = "I" Or frmClient.selectedRetType.ToUpper = "X" Then
                    If frmClient.SelectedName.Contains(", ") Then
                        ''Takes out space at end of name by using SelectedName.Length
                        pos = frmClient.SelectedName.IndexOf(", ")
                        FirstNameTXT.Text = frmClient.SelectedName.Substring(pos + 2, frmClient.SelectedName.Length - (pos + 2))
                        FirstNameTXT.Text = FirstNameTXT.Text.Trim
                        'SelectedName is in Last, First format.
                        LastNameTXT.Text = frmClient.SelectedName.Substring(0, pos)
                        LastNameTXT.Text = LastNameTXT.Text.Trim

                        'take of &. X etc. from name if more than one person in name
                        If FirstNameTXT.Text.Contains("&") Then
                            FirstNameTXT.Text = FirstNameTXT.Text.Substring(0, FirstNameTXT.Text.IndexOf("&") - 1)
                        End If
                    End If
                Else
                    CompanyNameTXT.Text = frmClient.SelectedName
                End If
            End If

            'Need to set cboClientType and cboType from frmClient.selectedRetType
            cboClientType.SelectedIndex = 1

            Dim apptTypeCombo As New EnumComboBox(cboAppointType, GetType(apptType))
            apptTypeCombo.setEnumValues()
            apptTypeCombo.SetComboSelected(frmClient.selectedRetType)

        End If


    End Sub

    ''' <summary>
    ''' Same flow as data entry, but the program receives an Organizer argument.
    ''' </summary>
    Private Sub TBOrganizer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBOrganizer.Click
        Dim ft As Integer

        If IDTXT.TextLength <> 9 Then
            MsgBox("Enter a valid ID number into the ID field.", MsgBoxStyle.Exclamation, "ID Number")

        Else
            Dim loggedPass As String = mainWindow.loggedUser
            ft = GETPASSWORD(loggedPass)
            If ft = 1 Then
                mainWindow.globalP = Process.Start(IO.Path.Combine("..", "FT", "Belritec14.exe"), """Organizer=" & IDTXT.Text & """ ""LOGIN=" & mainWindow.loggedUser.Trim & "|" & loggedPass & """")
            Else
                mainWindow.globalP = Process.Start(IO.Path.Combine("..", "FT", "Belritec14.exe"), """Organizer=" & IDTXT.Text & """")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same flow as data entry, but the program receives a Proforma argument.
    ''' </summary>
    Private Sub TBProforma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBProforma.Click
        Dim ft As Integer

        If IDTXT.TextLength <> 9 Then
            MsgBox("Enter a valid ID number into the ID field.", MsgBoxStyle.Exclamation, "ID Number")

        Else
            Dim loggedPass As String = mainWindow.loggedUser
            ft = GETPASSWORD(loggedPass)
            If ft = 1 Then
                mainWindow.globalP = Process.Start(IO.Path.Combine("..", "FT", "Belritec14.exe"), """Proforma=" & IDTXT.Text & """ ""LOGIN=" & mainWindow.loggedUser.Trim & "|" & loggedPass & """")
            Else
                mainWindow.globalP = Process.Start(IO.Path.Combine("..", "FT", "Belritec14.exe"), """Proforma=" & IDTXT.Text & """")

            End If

        End If

    End Sub

    Private Sub TBHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBHelp.Click
        Help.ShowHelp(Me, "..\Help\BelritecHlp.CHM", HelpNavigator.TopicId, "11419")
    End Sub

    ''' <summary>
    ''' At exactly five characters, with zip lookup on, ZIPSEARCH replaces the string by reference.
    ''' If the reply contains a pipe, field 0 becomes the city and field 1 the state, and otherwise
    ''' those boxes are untouched. This runs during loading too, and because the fill sets the zip
    ''' after the city and state, a lookup reply replaces the loaded values.
    ''' </summary>
    Private Sub ZipTXT_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZipTXT.TextChanged
        Dim zipPass As String
        If ZipTXT.Text.Length = 5 And mainWindow.settings.ZipCodeAuto Then

            zipPass = ZipTXT.Text

            ZIPSEARCH(zipPass)
            If InStr(zipPass, "|") > 0 Then
                CityTXT.Text = zipPass.Split("|"c)(0).Trim
                STTXT.Text = zipPass.Split("|"c)(1).Trim
            End If

        End If
    End Sub

    ''' <summary>
    ''' Sends the form's fields to GETEMAILLETTER as eleven pipe-separated values in a fixed order,
    ''' with the appointment time in 24-hour "MM/dd/yyyy HH:mm:ss" form. The letter comes back in
    ''' the same variable. With SMTP on, the RTF goes to the mail dialog as it is. Otherwise a
    ''' RichTextBox that is never shown converts it to plain text for the MAPI popup, and a
    ''' recipient is added only when an email is entered.
    ''' </summary>
    Private Sub EmailNowBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmailNowBTN.Click

        ' Add appointment date and start time combined
        Dim ft As Integer, passStr As String, time As Date
        time = ApptDateDTP.Value.Date
        time = time.Add(StartTimeDTP.Value.TimeOfDay)

        passStr = FirstNameTXT.Text & "|" & LastNameTXT.Text & "|" & IDTXT.Text & "|" & StreetTXT.Text & "|" & CityTXT.Text & "|" & STTXT.Text & "|" & ZipTXT.Text & "|" & PhoneDayTXT.Text & "|" & time.ToString("MM/dd/yyyy HH:mm:ss") & "|" & Form1.settings.EmailFromName & "|" & CompanyNameTXT.Text

        ft = GETEMAILLETTER(passStr)
        'get the text of the email from FT in the returned passStr; the email is in rtf format
        ' and needs to be converted to plain text

        If mainWindow.settings.EmailUseSMTP Then
            Dim mailCtrl As New EmailControl(EmailTXT.Text, passStr)
            mailCtrl.ShowDialog()
        Else
            Dim oMsg As SendFileTo.MAPI
            'Convert to rtf to plain text for mapi
            Dim rtb As New RichTextBox
            rtb.Rtf = passStr
            passStr = rtb.Text

            oMsg = New SendFileTo.MAPI(Me.Handle)

            If EmailTXT.Text.Trim <> "" Then oMsg.AddRecipientTo(EmailTXT.Text)
            oMsg.SendMailPopup(mainWindow.settings.EmailSubject, passStr)
        End If

    End Sub

    ''' <summary>
    ''' Called by every fill path, so the snapshot always matches the item the form opened with.
    ''' Nothing, which is the blank-form case, stores empty values and the minimum date, which equal
    ''' a fresh item's defaults when compared.
    ''' </summary>
    Private Sub saveRecurFields(ByVal calendarItem As Calendar.CalendarItem)
        If IsNothing(calendarItem) Then
            _priorRecurrenceEnd = "01/01/0001 00:00:00"
            _priorRecurrenceType = ""
            _priorRecurrenceGUID = ""
            _priorWeekDays = 0
            _priorWeekOfMonth = 0
            _groupFlag = False
            _groupGUID = ""
        Else
            _priorRecurrenceEnd = calendarItem.recurrenceEnd
            _priorRecurrenceType = calendarItem.recurrenceType
            _priorRecurrenceGUID = calendarItem.recurrenceGUID
            _priorWeekDays = calendarItem.weekDays
            _priorWeekOfMonth = calendarItem.weekOfMonth
            _groupFlag = calendarItem.groupFlag
            _groupGUID = calendarItem.groupGUID
        End If
    End Sub

    ''' <summary>
    ''' The phone boxes accept only backspace and digits when typed. The brackets and dash come from
    ''' ValidatePhone and FormatPhone, and both strip them again before checking.
    ''' </summary>
    Private Sub PhoneCellTXT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PhoneCellTXT.KeyPress
        'Must be numbers only but delete key is okay
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub PhoneCellTXT_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles PhoneCellTXT.LostFocus
        ValidatePhone(sender)
    End Sub

    Private Sub PhoneDayTXT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PhoneDayTXT.KeyPress
        'Must be numbers only but delete key is okay
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub PhoneDayTXT_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles PhoneDayTXT.LostFocus
        ValidatePhone(sender)
    End Sub

    Private Sub PhoneEveTXT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PhoneEveTXT.KeyPress
        'Must be numbers only but delete key is okay
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub PhoneEveTXT_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles PhoneEveTXT.LostFocus
        ValidatePhone(sender)
    End Sub

    ''' <summary>
    ''' Runs when a phone box loses focus, except while bOnLoad is set. Punctuation is stripped and
    ''' the digits re-formatted: "1234567890" becomes "(123)456-7890" and "4567890" becomes
    ''' "456-7890". An empty box is accepted. Any other count shows a message but keeps the text, so
    ''' ValidatePhoneOnSave blocks the save later.
    ''' </summary>
    Private Sub ValidatePhone(ByVal sender As Object)
        Dim areaCode As String
        Dim prefix As String
        Dim number As String
        Dim sPhoneNumber As String

        If bOnLoad Then Return

        sPhoneNumber = Regex.Replace(CType(sender, TextBox).Text, "[^0-9]", "")
        If sPhoneNumber.Length = 0 Then
            Return
        ElseIf sPhoneNumber.Length = 10 Then
            areaCode = sPhoneNumber.Substring(0, 3)
            prefix = sPhoneNumber.Substring(3, 3)
            number = sPhoneNumber.Substring(6, 4)
            CType(sender, TextBox).Text = "(" & areaCode & ")" & prefix & "-" & number
        ElseIf sPhoneNumber.Length = 7 Then
            prefix = sPhoneNumber.Substring(0, 3)
            number = sPhoneNumber.Substring(3, 4)
            CType(sender, TextBox).Text = prefix & "-" & number

        Else
            MsgBox("Invalid Phone! Please enter 7 or 10 digits", MsgBoxStyle.Exclamation, "MibeRex")
        End If
    End Sub


    ''' <summary>
    ''' Accepts 0, 7 or 10 digits after stripping other characters. For example, "(123)456-789" has
    ''' 9 digits and is rejected.
    ''' </summary>
    Private Function ValidatePhoneOnSave(ByVal sPhoneNumber As String) As Boolean
        Dim ReturnValue As Boolean

        ReturnValue = False

        sPhoneNumber = Regex.Replace(sPhoneNumber, "[^0-9]", "")
        'Checks to see if phone has correct number of digits
        Select Case sPhoneNumber.Length
            Case 10
                ReturnValue = True
            Case 7
                ReturnValue = True
            Case 0
                ReturnValue = True
            Case Else
                ReturnValue = False
        End Select

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Expects a non-null string of digits, which callers ensure by replacing Nothing with an empty
    ''' string. Lengths of 10 and 7 are formatted as in ValidatePhone, and anything else is returned
    ''' trimmed.
    ''' </summary>
    Private Function FormatPhone(ByVal sPhone As String)
        Dim areaCode As String
        Dim prefix As String
        Dim number As String
        Dim FormattedPhone As String

        FormattedPhone = ""

        If sPhone.Length = 10 Then
            areaCode = sPhone.Substring(0, 3)
            prefix = sPhone.Substring(3, 3)
            number = sPhone.Substring(6, 4)
            FormattedPhone = "(" & areaCode & ")" & prefix & "-" & number
        ElseIf sPhone.Length = 7 Then
            prefix = sPhone.Substring(0, 3)
            number = sPhone.Substring(3, 4)
            FormattedPhone = prefix & "-" & number
        Else
            FormattedPhone = sPhone.Trim
        End If
        Return FormattedPhone
    End Function

    ''' <summary>
    ''' Extensions follow the same typed-digits rule as the phone boxes.
    ''' </summary>
    Private Sub ExtDayTXT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ExtDayTXT.KeyPress
        'Must be numbers only but delete key is okay
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub ExtEveTXT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ExtEveTXT.KeyPress
        'Must be numbers only but delete key is okay
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Indexes 1 to 5 label the name box as a company. Index 0 and any other index, including -1
    ''' when nothing is selected, use the other label.
    ''' </summary>
    Private Sub cboAppointType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAppointType.SelectedIndexChanged
        Select Case cboAppointType.SelectedIndex
            Case 1
                CompanyNameLBL.Text = "Company"
            Case 2
                CompanyNameLBL.Text = "Company"
            Case 3
                CompanyNameLBL.Text = "Company"
            Case 4
                CompanyNameLBL.Text = "Company"
            Case 5
                CompanyNameLBL.Text = "Company"
            Case Else
                CompanyNameLBL.Text = "Desc"
        End Select
    End Sub

    ''' <summary>
    ''' When focus goes from the street box to the city with zip lookup on and both city and state
    ''' blank, focus jumps to the zip box, so entering a zip fills the city and state through the
    ''' lookup.
    ''' </summary>
    Private Sub StreetTXT_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles StreetTXT.LostFocus
        If CityTXT.Focused And mainWindow.settings.ZipCodeAuto Then
            If CityTXT.Text.Trim = "" And STTXT.Text.Trim = "" Then
                ZipTXT.Focus()
            End If
            Return
        End If
    End Sub

End Class
