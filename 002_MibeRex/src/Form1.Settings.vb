Imports System.Windows.Forms.Calendar
Partial Public Class Form1
    ''' <summary>
    ''' Shows the preparer's settings on the calendar: its colours, the length of a time row
    ''' (SchedulerIncrements: 15, 30 or 60 minutes) and the hour a day opens at (CalendarScroll:
    ''' 0 the current hour, n the hour n - 1).
    ''' </summary>
    Public Sub SetSettings()
        Calendar1.BackColor = settings.SchedulerColor
        If Calendar1.Parent IsNot Nothing Then Calendar1.Parent.BackColor = settings.BackgroundColor
        Dim minutes = FrmSettings.IncrementMinutes(If(settings.SchedulerIncrements < 0 OrElse settings.SchedulerIncrements > 2, 0, CInt(settings.SchedulerIncrements)))
        If CInt(Calendar1.TimeScale) <> minutes Then Calendar1.TimeScale = CType(minutes, CalendarTimeScale)
        Dim hour = If(settings.CalendarScroll <= 0 OrElse settings.CalendarScroll > 24, Now.Hour, CInt(settings.CalendarScroll) - 1)
        Calendar1.TimeUnitsOffset = -(hour * 60 \ minutes)
    End Sub

    ''' <summary>
    ''' Sets the horizontal scroll bar's Minimum as Windows does: Mono's ScrollBar raises
    ''' ValueChanged when a higher Minimum moves the value, and HScrollBar1_ValueChanged would
    ''' then set Maximum back below it.
    ''' </summary>
    Private Sub SetHScrollMinimum(ByVal value As Integer)
        RemoveHandler HScrollBar1.ValueChanged, AddressOf HScrollBar1_ValueChanged
        HScrollBar1.Minimum = value
        AddHandler HScrollBar1.ValueChanged, AddressOf HScrollBar1_ValueChanged
    End Sub
End Class
