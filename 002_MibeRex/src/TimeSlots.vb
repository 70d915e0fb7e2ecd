''' <summary>
''' Maps a time to the row of the slot containing it, returning -1 when no slot matches. Each slot
''' covers its own time up to the next slot's time, and the last slot matches only its exact time.
''' The lookups compare either the full date and time, the time of day only, or a week's date range.
''' </summary>
Public Class TimeSlots
    Public SlotTime As Date
    Public Row As Integer

    Public Function FindRow(ByVal theTime As Date, ByRef timeSlotsList As List(Of TimeSlots)) As Integer
        Dim iSlotId As Integer = -1
        For Each timeSlot As TimeSlots In timeSlotsList
            ' Row plus one indexes the next slot, so each Row must equal its list position, with
            ' slots sorted by time.
            Dim iNext As Integer = timeSlot.Row + 1
            ' For slots 9:00, 9:30 and 10:00 at rows 0 to 2: 9:45 gives 1, 10:00 gives 2, and
            ' 10:15 gives -1.
            If iNext = timeSlotsList.Count Then
                If theTime = timeSlot.SlotTime Then
                    iSlotId = timeSlot.Row
                End If
                Exit For
            End If
            Dim nextSlot As TimeSlots = timeSlotsList.Item(iNext)
            If theTime >= timeSlot.SlotTime And theTime < nextSlot.SlotTime Then
                iSlotId = timeSlot.Row
                Exit For
            End If
        Next
        Return iSlotId
    End Function

    Public Function FindRowMonth(ByVal theTime As Date, dWeekStart As Date, dWeekEnd As Date, ByRef timeSlotsList As List(Of TimeSlots)) As Integer
        Dim iSlotId As Integer = -1
        For Each timeSlot As TimeSlots In timeSlotsList
            ' The short date string drops the time of day, so the inclusive week bounds compare
            ' dates only, and the first slot inside the week wins.
            Dim Tm As Date = CDate(timeSlot.SlotTime.ToShortDateString)
            If Tm >= dWeekStart And Tm <= dWeekEnd Then
                iSlotId = timeSlot.Row
                Exit For
            End If
        Next
        Return iSlotId
    End Function
    Public Function FindRowTimeOnly(ByVal theTime As Date, ByRef timeSlotsList As List(Of TimeSlots)) As Integer
        Dim iSlotId As Integer = -1
        For Each timeSlot As TimeSlots In timeSlotsList
            Dim iNext As Integer = timeSlot.Row + 1
            If iNext = timeSlotsList.Count Then
                Exit For
            End If
            Dim nextSlot As TimeSlots = timeSlotsList.Item(iNext)
            ' The short time string drops the date, so slots compare by clock time alone.
            If CDate(theTime.ToShortTimeString) >= CDate(timeSlot.SlotTime.ToShortTimeString) And CDate(theTime.ToShortTimeString) < CDate(nextSlot.SlotTime.ToShortTimeString) Then
                iSlotId = timeSlot.Row
                Exit For
            End If
        Next
        ' The last slot's exact time match replaces any result from the loop.
        If CDate(timeSlotsList.Item(timeSlotsList.Count - 1).SlotTime.ToShortTimeString) = CDate(theTime.ToShortTimeString) Then
            iSlotId = timeSlotsList.Item(timeSlotsList.Count - 1).Row
        End If
        Return iSlotId
    End Function
End Class
