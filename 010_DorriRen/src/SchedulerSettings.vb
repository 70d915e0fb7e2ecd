Imports FileHelpers

''' <summary>
''' FileHelpers maps fields to columns in declaration order, so reordering or inserting fields
''' changes the file layout.
''' </summary>
<DelimitedRecord("|")>
Public Class SchedulerSettings

    Public ApptDuration As Long
    Public SchedulerIncrements As Long
    Public RemindersOnOff As Boolean
    Public ReminderTime As String
    Public ZipCodeAuto As Boolean
    Public PrivateDefault As Boolean
    Public CalendarScroll As Long
    Public WhichCalendar As Long
    ''' <summary>
    ''' Colors are stored as signed ARGB integers; opaque red is -65536.
    ''' </summary>
    <FieldConverter(GetType(ColorConvert))> Public BackgroundColor As System.Drawing.Color
    <FieldConverter(GetType(ColorConvert))> Public SchedulerColor As System.Drawing.Color
    <FieldConverter(GetType(ColorConvert))> Public AppointmentColor As System.Drawing.Color
    <FieldConverter(GetType(ColorConvert))> Public GroupAppointmentColor As System.Drawing.Color
    Public EmailSubject As String
    Public ExportProducts As String
    Public GoogleCalendar As String
    Public GoogleCalendarURL As String
    ' Read by the scheduler (002): the external calendar for push/pull and the e-mail setup
    ' (optional, so a settings file written before them still reads).
    <FieldOptional> Public ExportCal As Long
    <FieldOptional> Public EmailServer As String
    <FieldOptional> Public EmailPort As Long
    <FieldOptional> Public EmailUserName As String
    <FieldOptional> Public EmailPassword As String
    <FieldOptional> Public EmailFromName As String
    <FieldOptional> Public EmailUseSMTP As Boolean

    Private Class ColorConvert
        Inherits ConverterBase
        Public Overrides Function StringToField(ByVal pfrom As String) As Object
            ' Converts the string in the column to your field

            Dim mycolor As Drawing.Color
            mycolor = Nothing
            ' Val reads the leading number, so non-numeric text gives 0 (transparent black), and
            ' values beyond Int32 make CInt throw.
            mycolor = Drawing.Color.FromArgb(CInt(Val(pfrom)))
            Return mycolor
        End Function

        Public Overrides Function FieldToString(ByVal pfrom As Object) As String
            ' Converts your field to string 
            Dim mycolor As Drawing.Color = CType(pfrom, Drawing.Color)
            Return mycolor.ToArgb.ToString
        End Function

    End Class

End Class
