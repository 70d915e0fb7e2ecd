''' <summary>
''' A DataGridView column of dates edited with a DateTimePicker (the preparer schedule's dated rows).
''' </summary>
Public Class CalendarColumn
    Inherits DataGridViewColumn

    ''' <summary>
    ''' The base column copies this CalendarCell template for each new row, so every cell in the
    ''' column edits its value through the date picker.
    ''' </summary>
    Public Sub New()
        MyBase.New(New CalendarCell())
    End Sub

    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            ' Only a CalendarCell or Nothing may become the template; any other cell type throws
            ' here, so the column's cells always have the picker's EditType.
            If value IsNot Nothing AndAlso Not TypeOf value Is CalendarCell Then
                Throw New InvalidCastException("Must be a CalendarCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property
End Class

Public Class CalendarCell
    Inherits DataGridViewTextBoxCell

    Public Sub New()
        ' The "d" format shows the short date pattern, the same form the editing control hands
        ' back through ToShortDateString, so the cell text and the picker agree.
        Style.Format = "d"
    End Sub

    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        ' The base call has already hosted the control of type EditType, so the grid's
        ' EditingControl can be cast to CalendarEditingControl.
        Dim ctl = CType(DataGridView.EditingControl, CalendarEditingControl)
        ' A Nothing, DBNull or non-date value opens the picker on DefaultNewRowValue, today. For
        ' example, a blank new row starts on today's date instead of failing in CDate.
        If Value Is Nothing OrElse IsDBNull(Value) OrElse Not IsDate(Value) Then
            ctl.Value = CDate(DefaultNewRowValue)
        Else
            ctl.Value = CDate(Value)
        End If
    End Sub

    Public Overrides ReadOnly Property EditType() As Type
        Get
            ' The grid creates one control of this type and reuses it for editing any cell in the
            ' column.
            Return GetType(CalendarEditingControl)
        End Get
    End Property

    Public Overrides ReadOnly Property ValueType() As Type
        Get
            ' The grid turns the edited short-date text back into a Date, so the cell holds dates
            ' and not strings.
            Return GetType(Date)
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get
            Return Date.Today
        End Get
    End Property
End Class

Class CalendarEditingControl
    Inherits DateTimePicker
    Implements IDataGridViewEditingControl

    ''' <summary>
    ''' The grid assigns this through EditingControlDataGridView. OnValueChanged uses it to mark the
    ''' current cell dirty.
    ''' </summary>
    Private grid As DataGridView
    ''' <summary>
    ''' This is raised by OnValueChanged. The grid reads it and resets it through
    ''' EditingControlValueChanged to decide whether an edit is pending.
    ''' </summary>
    Private changed As Boolean
    Private rowIdx As Integer

    Public Sub New()
        Format = DateTimePickerFormat.Short
    End Sub

    Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            ' The cell's value leaves the picker as short-date text, the form the cell's "d"
            ' format also shows.
            Return Value.ToShortDateString()
        End Get
        Set(ByVal value As Object)
            ' Only strings are taken; any other object leaves the picker's date as it is.
            If TypeOf value Is String Then Me.Value = Date.Parse(CStr(value))
        End Set
    End Property

    Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Value.ToShortDateString()
    End Function

    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        ' The cell style's colours go to the drop-down month calendar (CalendarForeColor,
        ' CalendarMonthBackground), while the font goes to the control itself.
        Font = dataGridViewCellStyle.Font
        CalendarForeColor = dataGridViewCellStyle.ForeColor
        CalendarMonthBackground = dataGridViewCellStyle.BackColor
    End Sub

    Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return rowIdx
        End Get
        Set(ByVal value As Integer)
            rowIdx = value
        End Set
    End Property

    Public Function EditingControlWantsInputKey(ByVal key As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        ' Masking with KeyCode drops Shift, Ctrl and Alt, so Shift+Left still counts as Left. The
        ' arrow, Home, End and paging keys stay with the picker to move through and change the
        ' date parts. Any other key reaches the picker only when the grid does not want it.
        Select Case key And Keys.KeyCode
            Case Keys.Left, Keys.Up, Keys.Down, Keys.Right, Keys.Home, Keys.End, Keys.PageDown, Keys.PageUp
                Return True
            Case Else
                Return Not dataGridViewWantsInputKey
        End Select
    End Function

    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            ' The picker's size does not depend on its value, so the grid need not move the
            ' control while the user edits.
            Return False
        End Get
    End Property

    Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return grid
        End Get
        Set(ByVal value As DataGridView)
            grid = value
        End Set
    End Property

    Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return changed
        End Get
        Set(ByVal value As Boolean)
            changed = value
        End Set
    End Property

    Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property

    Protected Overrides Sub OnValueChanged(ByVal eventargs As EventArgs)
        ' The flag and NotifyCurrentCellDirty tell the grid that the cell holds an uncommitted
        ' edit, so the grid reads the formatted value when it commits. Before the grid is
        ' assigned, only the flag is set.
        changed = True
        If grid IsNot Nothing Then grid.NotifyCurrentCellDirty(True)
        MyBase.OnValueChanged(eventargs)
    End Sub
End Class
