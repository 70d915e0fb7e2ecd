Imports System.Windows.Forms.Calendar
''' <summary>
''' The appointment dialog's save and delete engine: decides what kind of change a save or delete
''' is (single, group of preparers, recurrence, or both), asks the questions that need the user,
''' and writes the rows into the main window's item list and appts.sch (Form1.SaveRecord, one
''' fixed-width record per item, the item's index being its record number).
''' A group is the same appointment for several preparers (one row each, sharing groupGUID); a
''' recurrence is one row per date (sharing recurrenceGUID).
''' </summary>
Public Class SaveAppointment

    Public Enum UpdateType
        AddRecur
        ChangePrepFromGroup
        CreateNewRecurrence
        CreateNewRecurGroup
        NoPrepUpdateRecur
        NoPrepUpdateGroup
        NoPrepUpdateRecurGroup
        DeleteRecur
        GroupToRecurGroupe
        NoLongerRecur
        RecurDateChange
        GroupDateChange
        RecurGroupDateChange
        UpdateGroupOnly
        UpdateRecurGroup
        DeleteSingle
        DeleteRecurrence
        DeleteGroupAppointment
        DeleteRecurGroup
        None
    End Enum

    Public Enum ShowMessage
        Save
        Delete
        Cancel
        SaveSingleOnly
        SaveFirst
        AllGroups
        AllRecur
        AllRecurGroup
        GroupsOnly
        SingleOnly
        ChangeOnlySelected
        UpdateOnlySelected
    End Enum

    Public mainWindow As Form1
    Public apptWindow As ApptDetail
    Public oldAppt As CalendarItem
    Public PrepsLB As ListBox
    Public MainApptItem As CalendarItem
    Public currentRecordNumber As Int32 = -1
    Public newApptNumber As Int32
    Public checkGroupGUID As String = ""
    Public ChangAllRecur As Boolean
    Public IsGroup As Boolean
    Public IsRecur As Boolean
    Public recurDates As New List(Of Date)
    Public NewRecurStartDate As Date
    Public tempStartDate As Date
    Public tempEndDate As Date
    Public tempDurration As TimeSpan
    Public SavedStartDate As Date
    Public SavedEndDate As Date
    Public SavedPrep As String

    ' The appointment as the dialog holds it.
    Public startDate, endDate As Date
    Public firstName, lastName, companyName, preparer, ssn As String
    Public recordNumber As Int32
    Public phoneDay, extDay, phoneEve, extEve, phoneCell, comment As String
    Public street, city, st, zip, email As String
    Public reminder, privateFlag, groupFlag As Boolean
    Public groupGUID As String = ""
    Public clientStat, apptType As String

    ' The item as it was when the dialog opened (SetUpdatetype).
    Private wasStored As Boolean
    Private origGroupGUID As String = ""
    Private origRecurGUID As String = ""
    Private origStart As Date
    Private origPrep As String = ""

    ''' <summary>Notes the item the dialog opened (Nothing for a new appointment).</summary>
    Public Sub SetUpdatetype(ByVal tag As Object)
        Dim item = TryCast(tag, CalendarItem)
        wasStored = item IsNot Nothing
        If item Is Nothing Then Return
        origGroupGUID = If(item.groupFlag, Blank(item.groupGUID), "")
        origRecurGUID = Blank(item.recurrenceGUID)
        origStart = item.StartDate
        origPrep = Blank(item.preparer)
        checkGroupGUID = origGroupGUID
    End Sub

    Private Shared Function Blank(ByVal s As String) As String
        If s Is Nothing Then Return ""
        Return s.Replace(ChrW(0), " ").Trim
    End Function

    Private ReadOnly Property Items As List(Of CalendarItem)
        Get
            Return mainWindow.items
        End Get
    End Property

    Private Function Stored() As Boolean
        Return wasStored AndAlso oldAppt IsNot Nothing AndAlso Items.Contains(oldAppt)
    End Function

    Private Function SelectedPreps() As List(Of String)
        Return PrepsLB.SelectedItems.Cast(Of Object).Select(Function(p) CStr(p)).ToList()
    End Function

    ''' <summary>What a save (or delete) of the dialog's appointment has to do.</summary>
    Public Function GetUpdateType(ByVal action As ShowMessage, ByVal bQuiet As Boolean) As UpdateType
        Dim wasGroup = origGroupGUID <> "" AndAlso Stored()
        Dim wasRecur = origRecurGUID <> "" AndAlso Stored()
        If action = ShowMessage.Delete Then
            If wasRecur And wasGroup Then Return UpdateType.DeleteRecurGroup
            If wasRecur Then Return UpdateType.DeleteRecurrence
            If wasGroup Then Return UpdateType.DeleteGroupAppointment
            Return UpdateType.DeleteSingle
        End If
        If Not Stored() Then
            If IsRecur And IsGroup Then Return UpdateType.RecurGroupDateChange
            If IsRecur Then Return UpdateType.RecurDateChange
            If IsGroup Then Return UpdateType.GroupDateChange
            Return UpdateType.AddRecur
        End If
        If IsRecur And IsGroup Then
            If wasRecur And wasGroup Then Return If(ChangAllRecur, UpdateType.NoPrepUpdateRecurGroup, UpdateType.RecurGroupDateChange)
            If wasGroup Then Return UpdateType.CreateNewRecurGroup
            If wasRecur Then Return UpdateType.CreateNewRecurrence
            Return UpdateType.NoPrepUpdateRecurGroup
        ElseIf IsRecur Then
            If wasGroup Then Return UpdateType.ChangePrepFromGroup
            If wasRecur And Not ChangAllRecur Then Return UpdateType.RecurDateChange
            Return UpdateType.NoPrepUpdateRecur
        ElseIf IsGroup Then
            If wasRecur Then Return UpdateType.GroupToRecurGroupe
            If wasGroup Then Return UpdateType.GroupDateChange
            Return UpdateType.NoPrepUpdateGroup
        Else
            If wasRecur And wasGroup Then Return UpdateType.NoLongerRecur
            If wasRecur Then Return UpdateType.DeleteRecur
            If wasGroup Then Return UpdateType.ChangePrepFromGroup
            Return UpdateType.AddRecur
        End If
    End Function

    ''' <summary>
    ''' True when the dialog's appointment may be saved: for each chosen preparer, an overlapping
    ''' appointment on that day is shown and the user asked whether to save anyway.
    ''' </summary>
    Public Function CheckForConflicts(ByVal recNo As String, ByVal startTime As Date, ByVal endTime As Date) As Boolean
        Return AskConflicts(recNo, startTime, endTime, "")
    End Function

    ''' <summary>As CheckForConflicts, leaving out the rows of the appointment's own group.</summary>
    Public Function CheckForConflictsPriorGroup(ByVal recNo As String, ByVal startTime As Date, ByVal endTime As Date) As Boolean
        Return AskConflicts(recNo, startTime, endTime, origGroupGUID)
    End Function

    Private Function AskConflicts(ByVal recNo As String, ByVal startTime As Date, ByVal endTime As Date, ByVal ownGroup As String) As Boolean
        Dim day = apptWindow.ApptDateDTP.Value.Date
        Dim s = day.Add(startTime.TimeOfDay), e = day.Add(endTime.TimeOfDay)
        Dim self = If(recNo.Trim = "", -1, CInt(Val(recNo)))
        Dim preps = SelectedPreps().Select(Function(p) p.ToLower).ToList()
        Dim found As New Text.StringBuilder
        For i = 0 To Items.Count - 1
            Dim it = Items(i)
            If i = self OrElse it Is oldAppt OrElse it.deleted Then Continue For
            If ownGroup <> "" AndAlso Blank(it.groupGUID) = ownGroup AndAlso it.StartDate = origStart Then Continue For
            If Not preps.Contains(Blank(it.preparer).ToLower) Then Continue For
            If it.StartDate < e AndAlso it.EndDate > s Then
                found.AppendLine(it.preparer & ": " & it.StartDate.ToShortTimeString & " - " & it.EndDate.ToShortTimeString & "  " & it.Text)
            End If
        Next
        If found.Length = 0 Then Return True
        Return MsgBoxResult.Yes = MsgBox("This appointment overlaps:" & vbCrLf & found.ToString & vbCrLf & "Save it anyway?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Appointment Conflict")
    End Function

    ''' <summary>More than one preparer chosen makes a group (keeping the item's group ID).</summary>
    Public Function SetGroupGUID() As Boolean
        If SelectedPreps().Count > 1 Then
            groupFlag = True
            If Blank(groupGUID) = "" Then groupGUID = If(origGroupGUID <> "", origGroupGUID, Guid.NewGuid.ToString)
            Return True
        End If
        groupFlag = False
        groupGUID = ""
        Return False
    End Function

    ''' <summary>The item carries a recurrence pattern (set by the recurrence dialog).</summary>
    Public Function SetRecurrenceGUID() As Boolean
        Return oldAppt IsNot Nothing AndAlso Blank(oldAppt.recurrenceGUID) <> "" AndAlso Blank(oldAppt.recurrenceType) <> ""
    End Function

    ''' <summary>Keeps the flags the dialog does not show (batch, imported, exported) from the item.</summary>
    Public Sub SetOtherFlags()
        If Blank(clientStat) = "" Then clientStat = "X"
        If Blank(apptType) = "" Then apptType = "I"
    End Sub

    ' A row with the dialog's values for one preparer and one start/end.
    Private Sub Fill(ByVal it As CalendarItem, ByVal prep As String, ByVal s As Date, ByVal e As Date)
        it.StartDate = s
        it.EndDate = e
        it.preparer = prep
        it.firstName = firstName : it.lastName = lastName : it.companyName = companyName
        it.sSN = ssn
        it.phoneDay = phoneDay : it.eXTDay = extDay : it.phoneEve = phoneEve : it.eXTEve = extEve : it.phoneCell = phoneCell
        it.comment = comment : it.street = street : it.city = city : it.st = st : it.zIP = zip : it.email = email
        it.reminder = reminder : it.privateFlag = privateFlag
        it.groupFlag = groupFlag : it.groupGUID = If(groupFlag, groupGUID, "")
        it.clientStat = clientStat : it.apptType = apptType
        it.deleted = False
        If IsRecur Then
            it.recurrenceGUID = oldAppt.recurrenceGUID : it.recurrenceType = oldAppt.recurrenceType
            it.recurrenceEnd = oldAppt.recurrenceEnd : it.weekDays = oldAppt.weekDays : it.weekOfMonth = oldAppt.weekOfMonth
        ElseIf it IsNot oldAppt Then
            it.recurrenceGUID = "" : it.recurrenceType = "" : it.weekDays = 0 : it.weekOfMonth = 0
        End If
    End Sub

    ' Writes row number recNo (a number past the end appends a row).
    Private Function Store(ByVal recNo As Integer, ByVal prep As String, ByVal s As Date, ByVal e As Date) As CalendarItem
        Dim it As CalendarItem
        If recNo >= 0 AndAlso recNo < Items.Count Then
            it = Items(recNo)
        ElseIf oldAppt IsNot Nothing AndAlso Not Items.Contains(oldAppt) AndAlso MainApptItem Is Nothing Then
            it = oldAppt
            recNo = Items.Count
            Items.Add(it)
        Else
            it = New CalendarItem(mainWindow.Calendar1)
            recNo = Items.Count
            Items.Add(it)
        End If
        it.recordNumber = recNo
        Fill(it, prep, s, e)
        mainWindow.SaveRecord(recNo)
        Return it
    End Function

    Private Sub Remove(ByVal it As CalendarItem)
        it.deleted = True
        it.groupFlag = False
        it.groupGUID = ""
        mainWindow.SaveRecord(Items.IndexOf(it))
    End Sub

    ''' <summary>Saves the dialog's row (number newApptNumber) for its first preparer.</summary>
    Public Sub SaveSingleRow()
        MainApptItem = Store(newApptNumber, preparer, tempStartDate, tempEndDate)
        currentRecordNumber = MainApptItem.recordNumber
        newApptNumber = currentRecordNumber
    End Sub

    ''' <summary>
    ''' Re-creates the recurrence's later rows from the saved row's pattern: rows of the pattern
    ''' after the saved date are replaced by one row per date it gives.
    ''' </summary>
    Public Sub SaveRecurRows()
        If MainApptItem Is Nothing OrElse Blank(MainApptItem.recurrenceGUID) = "" Then Return
        Dim guid = MainApptItem.recurrenceGUID
        For Each it In Items.FindAll(Function(x) x IsNot MainApptItem AndAlso Not x.deleted AndAlso x.recurrenceGUID = guid AndAlso x.StartDate.Date > MainApptItem.StartDate.Date AndAlso Blank(x.preparer).ToLower = Blank(preparer).ToLower)
            Remove(it)
        Next
        recurDates = CreateRecurList(MainApptItem, MainApptItem.StartDate, True)
        For Each d In recurDates
            If d.Date = MainApptItem.StartDate.Date Then Continue For
            tempStartDate = d.Date.Add(MainApptItem.StartDate.TimeOfDay)
            tempEndDate = tempStartDate.Add(tempDurration)
            Store(-1, preparer, tempStartDate, tempEndDate)
        Next
    End Sub

    ''' <summary>
    ''' The other chosen preparers' rows of the group: at the saved time (UpdateGroupOnly) or on
    ''' every date of the recurrence too (UpdateRecurGroup). Rows of preparers no longer chosen are
    ''' deleted.
    ''' </summary>
    Public Sub SaveGroupRows(ByVal kind As UpdateType)
        If Not groupFlag Then Return
        Dim dates As New List(Of Date) From {tempStartDate}
        If kind = UpdateType.UpdateRecurGroup AndAlso recurDates IsNot Nothing Then
            For Each d In recurDates
                Dim s = d.Date.Add(tempStartDate.TimeOfDay)
                If Not dates.Contains(s) Then dates.Add(s)
            Next
        End If
        Dim preps = SelectedPreps()
        Dim oldTime = If(Stored(), origStart, tempStartDate)
        For Each s In dates
            Dim shift = s - tempStartDate
            Dim oldAt = oldTime + shift
            Dim members = Items.FindAll(Function(x) Not x.deleted AndAlso x.groupGUID = groupGUID AndAlso (x.StartDate = oldAt OrElse x.StartDate = s))
            For Each prep In preps
                If prep.ToLower = Blank(preparer).ToLower AndAlso s = tempStartDate Then Continue For
                Dim p = prep
                Dim row = members.Find(Function(x) Blank(x.preparer).ToLower = p.ToLower)
                Store(If(row Is Nothing, -1, Items.IndexOf(row)), prep, s, s.Add(tempDurration))
            Next
            For Each row In members
                Dim rp = Blank(row.preparer).ToLower
                If row IsNot MainApptItem AndAlso Not preps.Any(Function(p) p.ToLower = rp) Then Remove(row)
            Next
        Next
    End Sub

    ''' <summary>Gives the rows of a group the recurrence (ID and pattern) of the saved row.</summary>
    Public Sub saveRecurGUIDToExistGroupRows(ByVal groupID As String, ByVal recurID As String)
        If Blank(groupID) = "" Then Return
        For Each it In Items.FindAll(Function(x) Not x.deleted AndAlso x.groupGUID = groupID AndAlso x IsNot MainApptItem)
            it.recurrenceGUID = If(MainApptItem IsNot Nothing, MainApptItem.recurrenceGUID, recurID)
            If MainApptItem IsNot Nothing Then
                it.recurrenceType = MainApptItem.recurrenceType : it.recurrenceEnd = MainApptItem.recurrenceEnd
                it.weekDays = MainApptItem.weekDays : it.weekOfMonth = MainApptItem.weekOfMonth
            End If
            mainWindow.SaveRecord(Items.IndexOf(it))
        Next
    End Sub

    ''' <summary>
    ''' The dialog's values on every row of the group at one time (this occurrence only), under
    ''' the group ID newGroupID and out of the recurrence.
    ''' </summary>
    Public Sub SaveOneGroupAppointment(ByVal groupID As String, ByVal atStart As Date, ByVal newGroupID As String)
        Dim wasRecur = IsRecur
        IsRecur = False
        groupGUID = newGroupID
        groupFlag = True
        For Each it In Items.FindAll(Function(x) Not x.deleted AndAlso x.groupGUID = groupID AndAlso x.StartDate = atStart)
            Dim recNo = Items.IndexOf(it)
            Dim saved = Store(recNo, it.preparer, tempStartDate, tempEndDate)
            saved.recurrenceGUID = "" : saved.recurrenceType = ""
            mainWindow.SaveRecord(recNo)
            If MainApptItem Is Nothing OrElse recNo = newApptNumber Then MainApptItem = saved
        Next
        If MainApptItem IsNot Nothing Then currentRecordNumber = MainApptItem.recordNumber
        IsRecur = wasRecur
    End Sub

    ''' <summary>The dialog's values and times on every row of the group, each keeping its own date.</summary>
    Public Sub SaveAllGroupAppointment(ByVal groupID As String, ByVal atStart As Date, ByVal prep As String)
        For Each it In Items.FindAll(Function(x) Not x.deleted AndAlso x.groupGUID = groupID)
            Dim s = it.StartDate.Date.Add(tempStartDate.TimeOfDay)
            Dim saved = Store(Items.IndexOf(it), it.preparer, s, s.Add(tempDurration))
            If it.StartDate = tempStartDate AndAlso Blank(it.preparer).ToLower = Blank(prep).ToLower Then MainApptItem = saved
        Next
        If MainApptItem IsNot Nothing Then currentRecordNumber = MainApptItem.recordNumber
    End Sub

    ''' <summary>Makes newApptNumber the group's row of that preparer (at that time, in that group).</summary>
    Public Sub FindSetPrepGroupItem(ByVal prep As String)
        FindSetPrepGroupItem(prep, origStart, checkGroupGUID)
    End Sub

    Public Sub FindSetPrepGroupItem(ByVal prep As String, ByVal groupID As String)
        FindSetPrepGroupItem(prep, origStart, groupID)
    End Sub

    Public Sub FindSetPrepGroupItem(ByVal prep As String, ByVal atStart As Date)
        FindSetPrepGroupItem(prep, atStart, checkGroupGUID)
    End Sub

    Public Sub FindSetPrepGroupItem(ByVal prep As String, ByVal atStart As Date, ByVal groupID As String)
        Dim p = Blank(prep).ToLower
        Dim i = Items.FindIndex(Function(x) Not x.deleted AndAlso x.groupGUID = groupID AndAlso x.StartDate = atStart AndAlso Blank(x.preparer).ToLower = p)
        If i >= 0 Then
            newApptNumber = i
            preparer = Items(i).preparer
        End If
    End Sub

    ''' <summary>Deletes the group's other rows at the appointment's time (it leaves the group).</summary>
    Public Sub DeleteAppointment(ByVal groupID As String)
        If Blank(groupID) = "" Then Return
        For Each it In Items.FindAll(Function(x) Not x.deleted AndAlso x.groupGUID = groupID AndAlso x.StartDate = origStart)
            If Items.IndexOf(it) <> newApptNumber Then Remove(it)
        Next
    End Sub

    ''' <summary>Deletes the recurrence's rows after the given date (the saved row stays).</summary>
    Public Sub DeleteAppointmentRecur(ByVal recurID As String, ByVal fromDate As Date)
        If Blank(recurID) = "" Then Return
        For Each it In Items.FindAll(Function(x) Not x.deleted AndAlso x.recurrenceGUID = recurID AndAlso x.StartDate.Date > fromDate.Date)
            If it IsNot MainApptItem Then Remove(it)
        Next
        If MainApptItem IsNot Nothing Then
            MainApptItem.recurrenceGUID = "" : MainApptItem.recurrenceType = ""
            mainWindow.SaveRecord(MainApptItem.recordNumber)
        End If
    End Sub

    ''' <summary>Asks to delete one plain appointment.</summary>
    Public Function DeleteNormal(ByVal startTime As Date, ByVal who As String) As Boolean
        Return MsgBoxResult.Yes = MsgBox("Delete the appointment with " & who.Trim & " at " & startTime.ToShortTimeString & "?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Delete Appointment")
    End Function

    Private Function Choose(ByVal message As String, ByVal choices() As String, ByVal answers() As ShowMessage) As ShowMessage
        Using box As New MsgBoxCustom(message, "MibeRex", MessageBoxIcon.Question)
            box.SetRadio1(choices(0), True)
            box.SetRadio2(choices(1), False)
            If choices.Length > 2 Then box.SetRadio3(choices(2), False)
            box.SetButtons(New String() {"OK", "Cancel"}, New DialogResult() {DialogResult.OK, DialogResult.Cancel})
            If box.ShowDialog() <> DialogResult.OK Then Return ShowMessage.Cancel
            Return answers(CInt(box.DialogRadioResult))
        End Using
    End Function

    ''' <summary>A recurring appointment: this occurrence or the whole recurrence.</summary>
    Public Function RecurMessage(ByVal action As ShowMessage) As ShowMessage
        If action = ShowMessage.Delete Then
            Return Choose("This appointment is part of a recurrence.", {"Delete only this occurrence", "Delete this and all later occurrences"}, {ShowMessage.AllRecur, ShowMessage.SingleOnly})
        End If
        Return Choose("This appointment is part of a recurrence.", {"Change only this occurrence", "Change this and all later occurrences"}, {ShowMessage.SaveSingleOnly, ShowMessage.AllGroups})
    End Function

    ''' <summary>A group appointment: this preparer's row or everyone's (prep: the row's preparer).</summary>
    Public Function GroupMessage(ByVal action As ShowMessage, ByRef prep As String) As ShowMessage
        prep = If(oldAppt IsNot Nothing, oldAppt.preparer, preparer)
        If action = ShowMessage.Delete Then
            Return Choose("This appointment is shared by several preparers.", {"Delete only " & prep & "'s appointment", "Delete it for all preparers"}, {ShowMessage.AllRecur, ShowMessage.SingleOnly})
        End If
        Return Choose("This appointment is shared by several preparers.", {"Change only " & prep & "'s appointment", "Change it for all preparers"}, {ShowMessage.SaveSingleOnly, ShowMessage.AllGroups})
    End Function

    ''' <summary>A recurring group appointment.</summary>
    Public Function RecurGroupMessage(ByVal action As ShowMessage, ByRef prep As String) As ShowMessage
        prep = If(oldAppt IsNot Nothing, oldAppt.preparer, preparer)
        If action = ShowMessage.Delete Then
            Return Choose("This recurring appointment is shared by several preparers.", {"Delete this occurrence for all preparers", "Delete only " & prep & "'s occurrence", "Delete this and all later occurrences"}, {ShowMessage.AllRecurGroup, ShowMessage.GroupsOnly, ShowMessage.SingleOnly})
        End If
        Return Choose("This recurring appointment is shared by several preparers.", {"Change this occurrence for all preparers", "Change only " & prep & "'s occurrence", "Change all occurrences for all preparers"}, {ShowMessage.ChangeOnlySelected, ShowMessage.SaveFirst, ShowMessage.AllGroups})
    End Function

    ''' <summary>A group appointment that is no longer recurring: this occurrence or all.</summary>
    Public Function NoLongerRecurGroupMessage(ByVal action As ShowMessage, ByRef message As String) As ShowMessage
        message = "The recurrence was removed from this group appointment."
        Return Choose(message, {"Change only this occurrence", "Change all occurrences"}, {ShowMessage.ChangeOnlySelected, ShowMessage.AllGroups})
    End Function

    ''' <summary>
    ''' The dates of an item's recurrence from firstDate to its recurrenceEnd: daily on the
    ''' weekDays bits (Sunday 1 ... Saturday 64), weekly, monthly on the same day or on the nth
    ''' (5: last) weekday of the month, yearly. withFirst keeps firstDate itself at the head.
    ''' </summary>
    Public Function CreateRecurList(ByVal item As CalendarItem, ByVal firstDate As Date, ByVal withFirst As Boolean) As List(Of Date)
        Dim list As New List(Of Date)
        If withFirst Then list.Add(firstDate)
        Dim last = item.recurrenceEnd.Date
        Dim d = firstDate
        Select Case Blank(item.recurrenceType)
            Case "D"
                d = d.AddDays(1)
                While d.Date <= last
                    If (item.weekDays And (1 << CInt(d.DayOfWeek))) <> 0 Then list.Add(d)
                    d = d.AddDays(1)
                End While
            Case "W"
                d = d.AddDays(7)
                While d.Date <= last
                    list.Add(d)
                    d = d.AddDays(7)
                End While
            Case "M"
                Dim n = 1
                Do
                    Dim m = firstDate.AddMonths(n)
                    If item.weekOfMonth >= 1 AndAlso item.weekOfMonth <= 5 Then
                        Dim first = New Date(m.Year, m.Month, 1).Add(firstDate.TimeOfDay)
                        Dim day = first.AddDays((CInt(firstDate.DayOfWeek) - CInt(first.DayOfWeek) + 7) Mod 7)
                        day = day.AddDays(7 * (item.weekOfMonth - 1))
                        If item.weekOfMonth = 5 Then
                            While day.Month <> m.Month : day = day.AddDays(-7) : End While
                            While day.AddDays(7).Month = m.Month : day = day.AddDays(7) : End While
                        End If
                        m = day
                    End If
                    If m.Date > last Then Exit Do
                    list.Add(m)
                    n += 1
                Loop
            Case "Y"
                d = d.AddYears(1)
                While d.Date <= last
                    list.Add(d)
                    d = d.AddYears(1)
                End While
        End Select
        Return list
    End Function
End Class
