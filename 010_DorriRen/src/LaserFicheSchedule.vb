' Maps a fixed-width schedule line to and from PrepSchedule through FileHelpers: an
' eight-character date followed by four in/out pairs of four-digit times. Nested converters insert
' or strip the slash and colon separators. Reading turns "12052024" into "12/05/2024" and "0930"
' into "09:30", and leaves non-numeric date text such as a weekday name as it is. Writing reverses
' this and shortens weekday names. The other classes hold preparer availability, time slots and
' appointments, and TimeSlots finds a grid row by exact time, by week range or by time of day.
Imports FileHelpers
Imports System.Text

''' <summary>
''' Blank lines in the input are skipped rather than parsed as records.
''' </summary>
<IgnoreEmptyLines()>
<FixedLengthRecord>
Public Class PrepSchedule

    ''' <summary>
    ''' Trailing spaces are trimmed before DateConverter sees the text, so a weekday name padded to
    ''' eight characters arrives without its padding.
    ''' </summary>
    <FieldTrim(TrimMode.Right)>
    <FieldFixedLength(8)>
    <FieldConverter(GetType(DateConverter))>
    Public theDate As String

    ''' <summary>
    ''' Each in/out field holds four HHmm digits; eight of them follow the date, giving a record
    ''' width of 8 + 8 × 4 = 40 characters.
    ''' </summary>
    <FieldFixedLength(4)>
    <FieldConverter(GetType(TimeConverter))>
    <FieldNullValue(GetType(String), "")>
    Public in1 As String

    <FieldFixedLength(4)>
    <FieldConverter(GetType(TimeConverter))>
    <FieldNullValue(GetType(String), "")>
    Public out1 As String

    <FieldFixedLength(4)>
    <FieldConverter(GetType(TimeConverter))>
    <FieldNullValue(GetType(String), "")>
    Public in2 As String

    <FieldFixedLength(4)>
    <FieldConverter(GetType(TimeConverter))>
    <FieldNullValue(GetType(String), "")>
    Public out2 As String

    <FieldFixedLength(4)>
    <FieldConverter(GetType(TimeConverter))>
    <FieldNullValue(GetType(String), "")>
    Public in3 As String

    <FieldFixedLength(4)>
    <FieldConverter(GetType(TimeConverter))>
    <FieldNullValue(GetType(String), "")>
    Public out3 As String

    <FieldFixedLength(4)>
    <FieldConverter(GetType(TimeConverter))>
    <FieldNullValue(GetType(String), "")>
    Public in4 As String

    <FieldFixedLength(4)>
    <FieldConverter(GetType(TimeConverter))>
    <FieldNullValue(GetType(String), "")>
    Public out4 As String

    ''' <summary>
    ''' Takes the first four characters as HHmm, so "0930" becomes "09:30"; input shorter than four
    ''' characters yields the placeholder "nv".
    ''' </summary>
    Private Shared Function addColonToTime(sInString As String) As String
        Dim sTemp As New StringBuilder
        If sInString.Length >= 4 Then
            sTemp.Append(sInString.Substring(0, 2))
            sTemp.Append(":")
            sTemp.Append(sInString.Substring(2, 2))
        Else
            sTemp.Append("nv")
        End If
        Return sTemp.ToString
    End Function

    ''' <summary>
    ''' Drops the character at index 2, so "09:30" becomes "0930"; input shorter than four
    ''' characters yields an empty string.
    ''' </summary>
    Private Shared Function removeColonFromTime(sInString As String) As String
        Dim sTemp As New StringBuilder
        If sInString.Length >= 4 Then
            sTemp.Append(sInString.Substring(0, 2))
            sTemp.Append(sInString.Substring(3, 2))
        Else
            sTemp.Append("")
        End If
        Return sTemp.ToString
    End Function

    ''' <summary>
    ''' Reads MMDDYYYY positionally, so "12052024" becomes "12/05/2024"; input shorter than eight
    ''' characters yields "nv".
    ''' </summary>
    Private Shared Function addSlashToDate(sInString As String) As String
        Dim sTemp As New StringBuilder
        If sInString.Length >= 8 Then
            sTemp.Append(sInString.Substring(0, 2))
            sTemp.Append("/")
            sTemp.Append(sInString.Substring(2, 2))
            sTemp.Append("/")
            sTemp.Append(sInString.Substring(4, 4))
        Else
            sTemp.Append("nv")
        End If
        Return sTemp.ToString
    End Function

    Friend Class TimeConverter
        Inherits ConverterBase

        Public Overrides Function StringToField(from As String) As Object
            Return PrepSchedule.addColonToTime(from)
        End Function

        ''' <summary>
        ''' Prefixes a fixed date so IsDate and CDate accept a bare time: "9:30" is written as
        ''' "0930". Nothing, or the "nv" placeholder from reading, fails the check and is written as
        ''' blank.
        ''' </summary>
        Public Overrides Function FieldToString(from As Object) As String
            Dim sTime As String
            If from Is Nothing OrElse Not IsDate("01/01/2000 " & CStr(from)) Then
                sTime = ""
            Else
                sTime = from.ToString
                sTime = "01/01/2000 " & CStr(from)
                sTime = CDate(sTime).ToString("HHmm")
            End If

            Return sTime

        End Function

    End Class

    Friend Class DateConverter
        Inherits ConverterBase

        ''' <summary>
        ''' Val reads only leading digits. "12052024" is positive and gets slashes, while "Monday"
        ''' gives 0 and passes through unchanged.
        ''' </summary>
        Public Overrides Function StringToField(from As String) As Object
            If Val(from) > 0 Then
                Return PrepSchedule.addSlashToDate(from)
            Else
                Return from
            End If

        End Function

        ''' <summary>
        ''' Val("12/05/2024") is 12, so a slashed date takes the CDate path and goes back to
        ''' "12052024". Text with no leading number goes to the weekday abbreviations.
        ''' </summary>
        Public Overrides Function FieldToString(from As Object) As String
            Dim sTime As String
            If from Is Nothing Then
                sTime = ""
            Else
                If Val(from) > 0 Then
                    Dim aDate As Date = CDate(from)
                    Return aDate.ToString("MMddyyyy")
                Else
                    ' The checks run in sequence on the current value. Once a name is replaced by
                    ' its short form, no later check matches it, and text containing no weekday
                    ' name is returned unchanged.
                    If CStr(from).ToLower.Contains("monday") Then
                        from = "Mon"
                    End If
                    If CStr(from).ToLower.Contains("tuesday") Then
                        from = "Tue"
                    End If
                    If CStr(from).ToLower.Contains("wednesday") Then
                        from = "Wed"
                    End If
                    If CStr(from).ToLower.Contains("thursday") Then
                        from = "Thur"
                    End If
                    If CStr(from).ToLower.Contains("friday") Then
                        from = "Fri"
                    End If
                    If CStr(from).ToLower.Contains("saturday") Then
                        from = "Sat"
                    End If
                    If CStr(from).ToLower.Contains("sunday") Then
                        from = "Sun"
                    End If
                    Return CStr(from)
                End If
            End If

            Return sTime

        End Function

    End Class

End Class

Public Class PrepDayAvailable
    Public Day As Integer
    ''' <summary>
    ''' In and out times are parsed and written as "HH:mm", while DetailDate below also carries the
    ''' date.
    ''' </summary>
    <FieldFixedLength(8)>
    <FieldConverter(ConverterKind.[Date], "HH:mm")>
    Public InTime As DateTime
    <FieldFixedLength(8)>
    <FieldConverter(ConverterKind.[Date], "HH:mm")>
    Public OutTime As DateTime
    <FieldFixedLength(20)>
    <FieldConverter(ConverterKind.[Date], "MM/dd/yyyy HH:mm")>
    Public DetailDate As DateTime
    Public InNum As Integer

End Class

Public Class PreparerTimeSlots
    Public ItemCount As Integer
    Public Day As Integer
    Public Duration As Integer
    <FieldFixedLength(8)>
    <FieldConverter(ConverterKind.[Date], "HH:mm")>
    Public StartTime As DateTime
    <FieldFixedLength(8)>
    <FieldConverter(ConverterKind.[Date], "HH:mm")>
    Public Endtime As DateTime
    ''' <summary>
    ''' Unlike PrepDayAvailable, this DetailDate uses a date-only format.
    ''' </summary>
    <FieldFixedLength(20)>
    <FieldConverter(ConverterKind.[Date], "MM/dd/yyyy")>
    Public DetailDate As DateTime

    Public Occupied As Boolean
    Public Preparer As String

End Class

Public Class PreparerExistingAppts
    Public AStartDateTime As DateTime
    Public AEndDateTime As DateTime
    Public iItemIndex As Short

End Class

' The scheduler (002) compiles this file for the records above and has its own, fuller TimeSlots
' and PrepTablePosition (it defines MIBEREX).
#If Not MIBEREX Then
Public Class TimeSlots
    Public SlotTime As DateTime
    Public Row As Short

    ''' <summary>
    ''' Returns the Row of the first slot whose SlotTime equals theTime exactly, date included, or
    ''' -1 when none matches.
    ''' </summary>
    Public Function FindRow(theTime As DateTime, ByRef timeSlotsList As List(Of TimeSlots)) As Integer
        Dim rowNumber As Integer = -1

        For Each aTimeSlot As TimeSlots In timeSlotsList
            If aTimeSlot.SlotTime = theTime Then
                rowNumber = aTimeSlot.Row
                Exit For
            End If
        Next

        Return rowNumber

    End Function

    ''' <summary>
    ''' Matching is by date range only: it returns the Row of the first slot whose date falls within
    ''' dWeekStart to dWeekEnd inclusive, or -1.
    ''' </summary>
    Public Function FindRowMonth(theTime As DateTime, dWeekStart As DateTime, dWeekEnd As DateTime, ByRef timeSlotsList As List(Of TimeSlots)) As Integer
        Dim rowNumber As Integer = -1
        Dim aDate As DateTime
        For Each aTimeSlot As TimeSlots In timeSlotsList

            ' The short-date string round trip drops the time of day, so a 14:00 slot on the end
            ' date still counts as within the range.
            aDate = CDate(aTimeSlot.SlotTime.ToShortDateString)

            If aDate >= dWeekStart And aDate <= dWeekEnd Then
                rowNumber = aTimeSlot.Row
                Exit For
            End If
        Next

        Return rowNumber

    End Function

    ''' <summary>
    ''' Compares the time of day as ToShortTimeString renders it, so a 09:30 slot matches 09:30 on
    ''' any date; the first match's Row is returned, or -1.
    ''' </summary>
    Public Function FindRowTimeOnly(theTime As DateTime, ByRef timeSlotsList As List(Of TimeSlots)) As Integer
        Dim rowNumber As Integer = -1

        For Each aTimeSlot As TimeSlots In timeSlotsList
            If aTimeSlot.SlotTime.ToShortTimeString = theTime.ToShortTimeString Then
                rowNumber = aTimeSlot.Row
                Exit For
            End If
        Next

        Return rowNumber

    End Function
End Class

Public Class PrepTablePosition
    Public DisplayText As String
    Public Row As Short
    Public Column As Short

End Class
#End If
