' Lets the user view, edit and save a preparer's working schedule as two grids: a fixed seven-row
' weekly standard grid, and a detail grid of dated rows, each with up to four in/out time pairs.
' The constructor finds the main window and derives the preparer name and schedule file path. Load
' builds the time lists, the grids and the combo boxes, then calls ReadSchedule to fill the grids.
' On save, SetSaveSchedule turns every grid row into a PrepSchedule item, checking each with
' ValidateEntry, and fills scheduleSettingsList. WritePrepSchedule then writes that one list to
' the current preparer's file, or to several preparers' files.
Imports System.Text
Imports FileHelpers

Public Class FrmScheduleSetup

#Region "   Class Level Variables/Properties"

    ''' <summary>
    ''' Owning main form, resolved from the handle given to the constructor. It supplies the
    ''' logged-in user, the schedule directory, the preparer combo box, ItemsFile and exeDir.
    ''' </summary>
    Private mainWindow As Form1
    ''' <summary>
    ''' Full path of the schedule file for PrepName, built as schedDir &amp; PrepName &amp; ".dsh".
    ''' ReadSchedule reads it, a single-preparer save writes it, and it is rebuilt when another
    ''' preparer is chosen.
    ''' </summary>
    Private PrepScheduleFile As String

    ''' <summary>
    ''' 24-hour "HH:mm" strings from 00:00 to 23:45 in 15-minute steps, followed by "none". That
    ''' makes 96 + 1 = 97 entries.
    ''' </summary>
    Private mTimeIntervals As New List(Of String)
    ''' <summary>
    ''' The same ticks in the short-time "t" format of the current culture, plus "none". Every time
    ''' combo box and grid combo column uses this list, so a grid cell value has to equal one of
    ''' these strings exactly. Index 28 is 28 × 15 = 420 minutes, which is 7:00.
    ''' </summary>
    Private mTimeIntervalsDisplay As New List(Of String)

    ''' <summary>
    ''' Preparer whose schedule is on screen. It starts as the logged-in user and changes in
    ''' cbPrep_SelectedIndexChanged.
    ''' </summary>
    Private PrepName As String
    ''' <summary>
    ''' Set only while Load selects the initial preparer, so the selection-changed handler returns
    ''' without prompting to save.
    ''' </summary>
    Private bOnLoad As Boolean

    ''' <summary>
    ''' Items built by SetSaveSchedule and written by WritePrepSchedule. It is set to Nothing when
    ''' validation fails, so it is only valid right after a successful SetSaveSchedule.
    ''' </summary>
    Private scheduleSettingsList As List(Of PrepSchedule)

    ''' <summary>
    ''' One detail date with its four in/out pairs, shaped like a detail grid row.
    ''' </summary>
    Private Class DetailData
        Public TheDate As Date
        Public In1 As String
        Public Out1 As String
        Public In2 As String
        Public Out2 As String
        Public In3 As String
        Public Out3 As String
        Public In4 As String
        Public Out4 As String
    End Class

    ''' <summary>
    ''' Scope of a save, chosen from the radio buttons in SaveSchedule: the current preparer only,
    ''' only the preparers with no schedule file yet, or every preparer.
    ''' </summary>
    Public Enum SaveType
        SaveOneprep
        SaveAllPrepsWOScheds
        SaveAllPreps
    End Enum

    ''' <summary>
    ''' Ordinal values match the standard grid's row indexes: Monday is row 0 and Sunday is row 6.
    ''' </summary>
    Public Enum DayRow
        Monday
        Tuesday
        Wednesday
        Thursday
        Friday
        Saturday
        Sunday
    End Enum

    ''' <summary>
    ''' Column indexes shared by both grids: 0 holds the day name or date, and the pairs In1/Out1
    ''' through In4/Out4 sit in columns 1 to 8.
    ''' </summary>
    Public Enum InOutCol
        TheDate
        In1
        Out1
        In2
        Out2
        In3
        Out3
        In4
        Out4
    End Enum


#End Region

#Region "    Public Procedures"


    ''' <summary>
    ''' Must run before Load, because Load and every later handler depend on mainWindow, PrepName
    ''' and PrepScheduleFile set here.
    ''' </summary>
    Public Sub New(ByVal pHnd As IntPtr)


        MyBase.New()

        InitializeComponent()


        ' Control.FromHandle returns the control that owns a handle in this process. The
        ' assignment to a Form1 field requires that handle to belong to a Form1.
        mainWindow = Control.FromHandle(pHnd)

        PrepName = mainWindow.loggedUser
        ' The directory is concatenated with no separator added, so schedDir must already end with
        ' one. For example, "D:\Sched\" with "abc" gives "D:\Sched\abc.dsh".
        PrepScheduleFile = mainWindow.schedDir & PrepName & ".dsh"

    End Sub

#End Region

#Region "   Private Procedures"


    ''' <summary>
    ''' Keyboard shortcuts: Ctrl+A adds a detail row, Ctrl+D deletes the selected detail rows,
    ''' Ctrl+S saves, Ctrl+C cancels and Ctrl+H opens help. Escape and F1 work with or without Ctrl.
    ''' A form sees keys meant for its child controls only when its KeyPreview property is set.
    ''' </summary>
    Private Sub FrmScheduleSetup_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.Control = True Then
            Select Case e.KeyCode
                Case Keys.A    ' Add a new detail item

                    ' Switches to the second tab page, which holds the detail grid, so the added
                    ' row is visible.
                    TabControl1.SelectedTab = TabControl1.TabPages(1)
                    TabControl1.TabPages(1).Focus()
                    ' TabIndex is the control's place in the form's tab order; it does not choose
                    ' a tab page.
                    TabControl1.TabIndex = 2

                    AddBTN_Click(sender, e)

                ' Deletion works on the detail grid's selected rows, so the detail page is brought
                ' forward first.
                Case Keys.D
                    TabControl1.SelectedTab = TabControl1.TabPages(1)
                    TabControl1.TabPages(1).Focus()
                    DeleteBTN_Click(sender, e)

                Case Keys.S
                    OkBTN_Click(sender, e)

                Case Keys.C
                    CancelBTN_Click(sender, e)

                Case Keys.H
                    btnHelp_Click(sender, e)
            End Select
        End If

        If e.Alt = True Then
        End If


        ' Checked separately from the Ctrl block, so Escape and F1 fire whatever modifier keys are
        ' held.
        Select Case e.KeyCode
            Case Keys.Escape
                CancelBTN_Click(sender, e)
            Case Keys.F1
                btnHelp_Click(sender, e)
        End Select

    End Sub


    ''' <summary>
    ''' Order matters here. The time lists are built first, because the grid columns and combo boxes
    ''' bind to them. The preparer list is filled next, then the initial preparer is selected
    ''' without a prompt. The grids are filled from the file last.
    ''' </summary>
    Private Sub FrmScheduleSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim mLoop As Integer
        ' Only the time of day counts. A fixed date keeps the ticks on one day, from 00:00 to
        ' 23:45.
        Dim dStartTime As New DateTime(1900, 1, 1, 0, 0, 0)
        Dim dEndTime As New DateTime(1900, 1, 1, 23, 45, 0)


        Dim dTimeTick As DateTime

        dTimeTick = dStartTime
        ' The test is "greater than", so 23:45 is included. The tick after it is 00:00 on the next
        ' day, which ends the loop after 96 entries.
        Do Until dTimeTick > dEndTime
            mTimeIntervals.Add(dTimeTick.ToString("HH:mm"))
            mTimeIntervalsDisplay.Add(dTimeTick.ToString("t"))
            dTimeTick = dTimeTick.AddMinutes(15)
        Loop
        ' "none" goes last, at index 96. It lets the user pick an empty slot; SetSaveSchedule
        ' later turns it into Nothing.
        mTimeIntervals.Add("none")
        mTimeIntervalsDisplay.Add("none")

        ' Both grids are rebuilt here. InitDataGridStandard also creates the seven day rows that
        ' ReadSchedule writes into.
        InitDataGridStandard()
        InitDataGridDetail()

        ' Each combo box gets its own array copy of the display list, with eight for the detail
        ' page and eight for the standard page.
        cbIn1.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbOut1.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbIn2.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbOut2.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbIn3.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbOut3.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbIn4.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbOut4.Items.AddRange(mTimeIntervalsDisplay.ToArray)

        cbIn1Stand.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbOut1Stand.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbIn2Stand.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbOut2Stand.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbIn3Stand.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbOut3Stand.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbIn4Stand.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbOut4Stand.Items.AddRange(mTimeIntervalsDisplay.ToArray)

        ' Preparer names come from the main window's preparer combo box.
        Dim PrepList As ComboBox.ObjectCollection = mainWindow.SelectedPrepCMB.Items

        ' Cast(Of String) throws an InvalidCastException if any item in the main window's list is
        ' not a String.
        cbPrep.Items.AddRange(Enumerable.ToArray(Of String)(Enumerable.Cast(Of String)(CType(PrepList, System.Collections.IEnumerable))))

        bOnLoad = True
        ' The lowercased name is searched for, so the match is found only when the list entry is
        ' lowercase. If nothing matches, IndexOf returns -1 and no preparer is selected.
        cbPrep.SelectedIndex = cbPrep.Items.IndexOf(PrepName.ToLower)
        bOnLoad = False

        ' Runs after the grids exist, because it writes into standard rows 0 to 6 and appends
        ' detail rows.
        ReadSchedule()
        lblPrepSelected.Text = "Schedule for Preparer: " & mainWindow.loggedUser.ToUpper

    End Sub

    ''' <summary>
    ''' Rebuilds the weekly grid from scratch: a read-only day-name column and eight time combo
    ''' columns. It then adds exactly seven rows in the order Monday to Sunday. ReadSchedule,
    ''' btnStandard_Click and SetSaveSchedule all rely on that row order.
    ''' </summary>
    Public Sub InitDataGridStandard()

        Dim ColID As New DataGridViewTextBoxColumn
        Dim jLoop As Integer
        Dim ColIN1 As New DataGridViewComboBoxColumn
        Dim ColOut1 As New DataGridViewComboBoxColumn
        Dim ColIN2 As New DataGridViewComboBoxColumn
        Dim ColOut2 As New DataGridViewComboBoxColumn
        Dim ColIN3 As New DataGridViewComboBoxColumn
        Dim ColOut3 As New DataGridViewComboBoxColumn
        Dim ColIN4 As New DataGridViewComboBoxColumn
        Dim ColOut4 As New DataGridViewComboBoxColumn
        Dim ColWidth As Integer = 78
        Dim iRow As Int32

        ' Clearing rows and columns first lets this run again when another preparer is loaded,
        ' without doubling the columns.
        dgPrepStandard.Rows.Clear()
        dgPrepStandard.Columns.Clear()

        ColID.SortMode = DataGridViewColumnSortMode.NotSortable
        ColIN1.SortMode = DataGridViewColumnSortMode.NotSortable
        ColOut1.SortMode = DataGridViewColumnSortMode.NotSortable
        ColIN2.SortMode = DataGridViewColumnSortMode.NotSortable
        ColOut2.SortMode = DataGridViewColumnSortMode.NotSortable
        ColIN3.SortMode = DataGridViewColumnSortMode.NotSortable
        ColOut3.SortMode = DataGridViewColumnSortMode.NotSortable
        ColIN4.SortMode = DataGridViewColumnSortMode.NotSortable
        ColOut4.SortMode = DataGridViewColumnSortMode.NotSortable

        ' A combo cell only accepts values found in its DataSource. This is why the times read
        ' from the file are formatted with "t" like this list; a value outside the list makes the
        ' grid raise its DataError event.
        ColIN1.DataSource = mTimeIntervalsDisplay
        ColOut1.DataSource = mTimeIntervalsDisplay
        ColIN2.DataSource = mTimeIntervalsDisplay
        ColOut2.DataSource = mTimeIntervalsDisplay
        ColIN3.DataSource = mTimeIntervalsDisplay
        ColOut3.DataSource = mTimeIntervalsDisplay
        ColIN4.DataSource = mTimeIntervalsDisplay
        ColOut4.DataSource = mTimeIntervalsDisplay

        dgPrepStandard.Columns.Add(ColID)
        dgPrepStandard.Columns.Add(ColIN1)
        dgPrepStandard.Columns.Add(ColOut1)
        dgPrepStandard.Columns.Add(ColIN2)
        dgPrepStandard.Columns.Add(ColOut2)
        dgPrepStandard.Columns.Add(ColIN3)
        dgPrepStandard.Columns.Add(ColOut3)
        dgPrepStandard.Columns.Add(ColIN4)
        dgPrepStandard.Columns.Add(ColOut4)

        dgPrepStandard.DefaultCellStyle.SelectionBackColor = Color.Yellow
        dgPrepStandard.DefaultCellStyle.SelectionForeColor = Color.Blue

        dgPrepStandard.RowHeadersDefaultCellStyle.SelectionBackColor = Nothing

        dgPrepStandard.Columns(0).Name = "Day of Week"
        dgPrepStandard.Columns(1).Name = "In Time(1)"
        dgPrepStandard.Columns(2).Name = "Out Time(1)"
        dgPrepStandard.Columns(3).Name = "In Time(2)"
        dgPrepStandard.Columns(4).Name = "Out Time(2)"
        dgPrepStandard.Columns(5).Name = "In Time(3)"
        dgPrepStandard.Columns(6).Name = "Out Time(3)"
        dgPrepStandard.Columns(7).Name = "In Time(4)"
        dgPrepStandard.Columns(8).Name = "Out Time(4)"


        ' The day column is 21 pixels wider than the time columns: 99 against 78.
        dgPrepStandard.Columns(0).Width = ColWidth + 21
        dgPrepStandard.Columns(1).Width = ColWidth
        dgPrepStandard.Columns(2).Width = ColWidth
        dgPrepStandard.Columns(3).Width = ColWidth
        dgPrepStandard.Columns(4).Width = ColWidth
        dgPrepStandard.Columns(5).Width = ColWidth
        dgPrepStandard.Columns(6).Width = ColWidth
        dgPrepStandard.Columns(7).Width = ColWidth
        dgPrepStandard.Columns(8).Width = ColWidth

        dgPrepStandard.Columns(0).ReadOnly = True

        dgPrepStandard.RowHeadersWidth = 20

        ' Inserting at index RowCount appends after the current rows, and RowCount - 1 then
        ' addresses the new row. The same pattern repeats for each day.
        dgPrepStandard.Rows.Insert(dgPrepStandard.RowCount())
        iRow = dgPrepStandard.RowCount() - 1

        dgPrepStandard.Rows(iRow).Cells(0).Value = "Monday"
        dgPrepStandard.Update()

        dgPrepStandard.Rows.Insert(dgPrepStandard.RowCount())
        iRow = dgPrepStandard.RowCount() - 1

        dgPrepStandard.Rows(iRow).Cells(0).Value = "Tuesday"
        dgPrepStandard.Update()

        dgPrepStandard.Rows.Insert(dgPrepStandard.RowCount())
        iRow = dgPrepStandard.RowCount() - 1

        dgPrepStandard.Rows(iRow).Cells(0).Value = "Wednesday"
        dgPrepStandard.Update()

        dgPrepStandard.Rows.Insert(dgPrepStandard.RowCount())
        iRow = dgPrepStandard.RowCount() - 1

        dgPrepStandard.Rows(iRow).Cells(0).Value = "Thursday"
        dgPrepStandard.Update()

        dgPrepStandard.Rows.Insert(dgPrepStandard.RowCount())
        iRow = dgPrepStandard.RowCount() - 1

        dgPrepStandard.Rows(iRow).Cells(0).Value = "Friday"
        dgPrepStandard.Update()

        dgPrepStandard.Rows.Insert(dgPrepStandard.RowCount())
        iRow = dgPrepStandard.RowCount() - 1

        dgPrepStandard.Rows(iRow).Cells(0).Value = "Saturday"
        dgPrepStandard.Update()

        dgPrepStandard.Rows.Insert(dgPrepStandard.RowCount())
        iRow = dgPrepStandard.RowCount() - 1

        dgPrepStandard.Rows(iRow).Cells(0).Value = "Sunday"
        dgPrepStandard.Update()

    End Sub

    ''' <summary>
    ''' Same layout as the standard grid, except that column 0 is a CalendarColumn holding the date,
    ''' and no rows are added. Rows come from ReadSchedule, AddBTN_Click or GoSetDetail.
    ''' </summary>
    Public Sub InitDataGridDetail()

        Dim ColID As New CalendarColumn
        Dim jLoop As Integer
        Dim ColIN1 As New DataGridViewComboBoxColumn
        Dim ColOut1 As New DataGridViewComboBoxColumn
        Dim ColIN2 As New DataGridViewComboBoxColumn
        Dim ColOut2 As New DataGridViewComboBoxColumn
        Dim ColIN3 As New DataGridViewComboBoxColumn
        Dim ColOut3 As New DataGridViewComboBoxColumn
        Dim ColIN4 As New DataGridViewComboBoxColumn
        Dim ColOut4 As New DataGridViewComboBoxColumn
        Dim ColWidth As Integer = 78

        dgPrepDetail.Rows.Clear()
        dgPrepDetail.Columns.Clear()

        ' Only the date column is sortable. ReadSchedule and btnDetail_Click sort the grid
        ' ascending on it.
        ColID.SortMode = DataGridViewColumnSortMode.Automatic
        ColIN1.SortMode = DataGridViewColumnSortMode.NotSortable
        ColOut1.SortMode = DataGridViewColumnSortMode.NotSortable
        ColIN2.SortMode = DataGridViewColumnSortMode.NotSortable
        ColOut2.SortMode = DataGridViewColumnSortMode.NotSortable
        ColIN3.SortMode = DataGridViewColumnSortMode.NotSortable
        ColOut3.SortMode = DataGridViewColumnSortMode.NotSortable
        ColIN4.SortMode = DataGridViewColumnSortMode.NotSortable
        ColOut4.SortMode = DataGridViewColumnSortMode.NotSortable

        ColIN1.DataSource = mTimeIntervalsDisplay
        ColOut1.DataSource = mTimeIntervalsDisplay
        ColIN2.DataSource = mTimeIntervalsDisplay
        ColOut2.DataSource = mTimeIntervalsDisplay
        ColIN3.DataSource = mTimeIntervalsDisplay
        ColOut3.DataSource = mTimeIntervalsDisplay
        ColIN4.DataSource = mTimeIntervalsDisplay
        ColOut4.DataSource = mTimeIntervalsDisplay
        dgPrepDetail.Columns.Add(ColID)
        dgPrepDetail.Columns.Add(ColIN1)
        dgPrepDetail.Columns.Add(ColOut1)
        dgPrepDetail.Columns.Add(ColIN2)
        dgPrepDetail.Columns.Add(ColOut2)
        dgPrepDetail.Columns.Add(ColIN3)
        dgPrepDetail.Columns.Add(ColOut3)
        dgPrepDetail.Columns.Add(ColIN4)
        dgPrepDetail.Columns.Add(ColOut4)

        dgPrepDetail.DefaultCellStyle.SelectionBackColor = Color.Yellow
        dgPrepDetail.DefaultCellStyle.SelectionForeColor = Color.Blue

        dgPrepDetail.RowHeadersDefaultCellStyle.SelectionBackColor = Nothing

        dgPrepDetail.Columns(0).Name = "Date "
        dgPrepDetail.Columns(1).Name = "In Time(1)"
        dgPrepDetail.Columns(2).Name = "Out Time(1)"
        dgPrepDetail.Columns(3).Name = "In Time(2)"
        dgPrepDetail.Columns(4).Name = "Out Time(2)"
        dgPrepDetail.Columns(5).Name = "In Time(3)"
        dgPrepDetail.Columns(6).Name = "Out Time(3)"
        dgPrepDetail.Columns(7).Name = "In Time(4)"
        dgPrepDetail.Columns(8).Name = "Out Time(4)"


        dgPrepDetail.Columns(0).Width = ColWidth + 21
        dgPrepDetail.Columns(1).Width = ColWidth
        dgPrepDetail.Columns(2).Width = ColWidth
        dgPrepDetail.Columns(3).Width = ColWidth
        dgPrepDetail.Columns(4).Width = ColWidth
        dgPrepDetail.Columns(5).Width = ColWidth
        dgPrepDetail.Columns(6).Width = ColWidth
        dgPrepDetail.Columns(7).Width = ColWidth
        dgPrepDetail.Columns(8).Width = ColWidth

        dgPrepDetail.RowHeadersWidth = 20


    End Sub

    ''' <summary>
    ''' Appends one detail row dated now, with In1 set to "7:00 AM", and selects it.
    ''' </summary>
    Private Sub AddBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddBTN.Click

        ' add an empty row

        Dim jRow As Integer

        dgPrepDetail.Rows.Insert(dgPrepDetail.RowCount())
        jRow = dgPrepDetail.RowCount() - 1
        ' Date.Now carries the current time of day as well as the date.
        dgPrepDetail.Rows(jRow).Cells(0).Value = Date.Now()
        dgPrepDetail.Update()
        dgPrepDetail.Rows(jRow).Selected = True
        ' This has to equal an entry of mTimeIntervalsDisplay to show in the combo cell. It
        ' matches index 28 only where the culture's short-time pattern renders 7:00 as "7:00 AM".
        dgPrepDetail.Rows(jRow).Cells(1).Value = "7:00 AM"
        ' Puts the cursor on the new row's date cell so the date can be edited first.
        dgPrepDetail.CurrentCell = dgPrepDetail.Rows(jRow).Cells(0)


    End Sub

    ''' <summary>
    ''' Deletes the selected detail rows after a Yes/No prompt that lists each row's date and first
    ''' in time. With no selection it only shows a message.
    ''' </summary>
    Private Sub DeleteBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteBTN.Click
        Dim rowDetail As New DataGridViewRow
        Dim answer As DialogResult
        Dim rowCount As Integer
        Dim dateString As String
        Dim inString As String
        Dim lpp As Integer
        Dim sb As StringBuilder
        Dim rowA As DataGridViewRow

        ' Counts only rows whose state includes Selected, so cells selected singly do not count.
        rowCount = dgPrepDetail.Rows.GetRowCount(DataGridViewElementStates.Selected)

        If rowCount > 0 Then

            sb = New StringBuilder
            sb.Append("Delete These Detail Schedule Day: ")
            sb.Append(vbNewLine)
            For lpp = 0 To rowCount - 1


                ' CStr turns the date cell's value into its culture-formatted string, and an empty
                ' cell into an empty entry in the prompt.
                dateString = CStr(dgPrepDetail.Rows(dgPrepDetail.SelectedRows.Item(lpp).Index).Cells(InOutCol.TheDate).Value)
                sb.Append("Date: " & dateString)
                sb.Append(" - In Time(1): ")
                inString = CStr(dgPrepDetail.Rows(dgPrepDetail.SelectedRows.Item(lpp).Index).Cells(InOutCol.In1).Value)
                sb.Append(inString)
                sb.Append(".")
                sb.Append(vbNewLine)
            Next

            answer = MessageBox.Show(sb.ToString, "Delete Detail Dates", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)

            ' Only Yes falls through to the removal loop below; any other answer leaves the grid
            ' unchanged.
            Select Case answer
                Case DialogResult.No
                    Exit Sub
                Case DialogResult.Cancel
                    Exit Sub
                Case DialogResult.Yes
                    ' do the delete

            End Select


            ' The SelectedRows property builds a fresh collection when read, so removing rows
            ' inside the loop does not change the rows being visited.
            For Each rowA In dgPrepDetail.SelectedRows

                If dgPrepDetail.Rows.Count() > 0 Then
                    dgPrepDetail.Rows.Remove(rowA)
                End If

            Next

        Else
            MessageBox.Show("Please select a row (Date) to delete!", "Belritec Preparer Schedule", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Closes without saving; any edits not yet written to a file are dropped.
    ''' </summary>
    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click

        Close()

    End Sub

    ''' <summary>
    ''' Closes only when SaveSchedule returns True. A declined prompt or a failed validation leaves
    ''' the form open with the grid as it was.
    ''' </summary>
    Private Sub OkBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkBTN.Click

        If SaveSchedule() = True Then

            Close()
        End If


    End Sub

    ''' <summary>
    ''' Chooses the save scope from the radio buttons and asks for confirmation before saving for
    ''' several preparers. It then builds and validates the items and writes one or more files. It
    ''' returns False when no radio button is checked, when the prompt is declined, or when
    ''' validation fails, and returns True otherwise.
    ''' </summary>
    Private Function SaveSchedule() As Boolean

        Dim bAnswer As Boolean

        Dim Response As MsgBoxResult
        ' Taken from PrepScheduleFile at call time, so a single-preparer save writes the preparer
        ' now on screen.
        Dim FileToSave As String = PrepScheduleFile
        Dim sError As String = ""
        Dim eSaveType As SaveType
        bAnswer = True
        Dim sPromptMessage As String = ""

        If rbSaveForThisPreparer.Checked = True Then

            eSaveType = SaveType.SaveOneprep

        ElseIf rbAllPreparersWOScheds.Checked = True Then

            sPromptMessage = ""

            sPromptMessage = "Schedules will be created for all Preparers without current schedules based on the current view (Standard and Detail views)." & System.Environment.NewLine & _
                                "Do you wish to continue?"

            ' Any answer other than Yes returns False before anything is built or written.
            Response = MsgBox(sPromptMessage, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "MibeRex")


            If Response = MsgBoxResult.Yes Then

                eSaveType = SaveType.SaveAllPrepsWOScheds

            Else
                Return False
            End If

        ElseIf rbSaveAllPreparers.Checked = True Then


            sPromptMessage = ""

            sPromptMessage = "Schedules will be created for all Preparers based on the current view (Standard and Detail views)." & System.Environment.NewLine & _
                                "The Existing Preparer schedules will be replaced with this schedule." & System.Environment.NewLine & _
                                  "Do you wish to continue?"


            Response = MsgBox(sPromptMessage, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "MibeRex")

            If Response = MsgBoxResult.Yes Then


                eSaveType = SaveType.SaveAllPreps

            Else
                Return False
            End If

        Else
            ' With no scope radio button checked, the method returns False without a message.
            Return False
        End If


        ' Must run before any WritePrepSchedule call, because it fills scheduleSettingsList. The
        ' same list is then written to every target file, so all preparers in a multi-preparer
        ' save get identical content.
        If Not SetSaveSchedule() Then

            Return False

        Else
            ' Good to go.

            Select Case eSaveType

                Case SaveType.SaveOneprep
                    WritePrepSchedule(FileToSave)
                Case SaveType.SaveAllPrepsWOScheds

                    ' Each entry's PrepFileExist flag is taken before any write. The dialog below
                    ' therefore shows which files were missing when the save started.
                    Dim prepAll As List(Of PrepFileList) = LoadPrepListFileCheck()

                    ' An empty preparer list writes nothing and shows no dialog, but the method
                    ' still returns True.
                    If prepAll.Count > 0 Then

                        ' display a screen of who was saved.
                        ' display new screen.
                        For Each prep In prepAll

                            ' iterate through and copy to AllPreparers that don't have schedules.
                            If prep.PrepFileExist = False Then
                                ' Only preparers with no schedule file are written; existing files
                                ' are left untouched.
                                WritePrepSchedule(prep.PrepFileName)
                            End If

                        Next

                        ' The checked list and the save type are handed to PrepListDisplayFromSave
                        ' after all writes are done.
                        Dim bAns As DialogResult = PrepListDisplayFromSave.ShowDialog(prepAll, eSaveType)

                    End If

                Case SaveType.SaveAllPreps


                    ' Every preparer's file is written, replacing what was there, including the
                    ' current preparer's file.
                    Dim prepAll As List(Of PrepFileList) = LoadPrepListFileCheck()

                    If prepAll.Count > 0 Then

                        ' display a screen of who was saved.
                        ' display new screen.
                        For Each prep In prepAll

                            ' iterate through and copy to all preparers.
                            WritePrepSchedule(prep.PrepFileName)

                        Next

                        Dim bAns As DialogResult = PrepListDisplayFromSave.ShowDialog(prepAll, eSaveType)

                    End If


            End Select


            Return True

        End If


    End Function

    ''' <summary>
    ''' Checks one grid row. iGrid 1 means the standard grid and 2 means the detail grid. A detail
    ''' row must have a date that IsDate accepts. For each of the four pairs, an empty or
    ''' whitespace-only value counts as absent, and a pair must be either fully present or fully
    ''' absent. The first mismatch sets sErrorMessage, selects the row and returns False. Times are
    ''' not parsed or compared, so an out time earlier than its in time passes.
    ''' </summary>
    Private Function ValidateEntry(ByRef sErrorMessage As String, ByRef row As DataGridViewRow, ByVal iGrid As Integer, ByRef schedSettingItem As PrepSchedule) As Boolean

        Dim bAnswer As Boolean = True
        Dim dateStr As String

        Dim stringIn As String
        Dim stringOut As String
        Dim minDate As Date = CDate("01/01/1900 ")

        Dim theTypeOfSchedule As String = " on the Regular Schedule."

        ' Clearing the selection first means that, after a failure, only the offending row is
        ' highlighted.
        If iGrid = 1 Then
            dgPrepStandard.ClearSelection()

        End If

        If iGrid = 2 Then
            dgPrepDetail.ClearSelection()

            theTypeOfSchedule = " on the Detail Schedule."

            ' CStr of the date cell gives its culture-formatted string, and IsDate parses it under
            ' the same culture. An empty cell yields nothing parseable and fails.
            dateStr = CStr(row.Cells(0).Value)

            If Not IsDate(dateStr) Then
                sErrorMessage = "Please enter valid date" & theTypeOfSchedule
                row.Selected = True
                row.Cells(0).Selected = True
                Return False

            End If

        End If

        stringIn = CStr(row.Cells(1).Value)
        stringOut = CStr(row.Cells(2).Value)

        If iGrid = 2 Then

            ' If stringIn and stringOut are blank - don't validate
            If stringIn Is Nothing And stringOut Is Nothing Then
                ' A detail row whose In1 and Out1 are both Nothing gets "00:00" in both. Because
                ' the item is passed ByRef, these values reach the item the caller adds, and the
                ' method returns True without checking pairs 2 to 4. This test runs before
                ' trimming, so a cell holding "" does not take this path.
                schedSettingItem.in1 = "00:00"
                schedSettingItem.out1 = "00:00"
                Return True
            End If

        End If

        ' Whitespace-only values are turned into Nothing, so a cell blanked by btnClear ("")
        ' counts as absent.
        If Not stringIn Is Nothing Then
            If stringIn.Trim = "" Then
                stringIn = Nothing
            End If
        End If

        If Not stringOut Is Nothing Then
            If stringOut.Trim = "" Then
                stringOut = Nothing
            End If
        End If

        ' Example: In1 "8:00 AM" with Out1 empty gives "Please enter valid out(1) time on the
        ' Regular Schedule." when the row is from the standard grid.
        If stringIn Is Nothing And stringOut Is Nothing Then
            ' Do nothing
        ElseIf stringIn Is Nothing And Not stringOut Is Nothing Then
            sErrorMessage = "Please enter valid in(1) time" & theTypeOfSchedule
            row.Selected = True
            Return False

        ElseIf Not stringIn Is Nothing And stringOut Is Nothing Then
            sErrorMessage = "Please enter valid out(1) time" & theTypeOfSchedule
            row.Selected = True
            Return False
        End If

        ' Pair 2 sits in columns 3 and 4 and follows the same both-or-neither rule.
        stringIn = CStr(row.Cells(3).Value)
        stringOut = CStr(row.Cells(4).Value)

        If Not stringIn Is Nothing Then
            If stringIn.Trim = "" Then
                stringIn = Nothing
            End If
        End If

        If Not stringOut Is Nothing Then
            If stringOut.Trim = "" Then
                stringOut = Nothing
            End If
        End If

        If stringIn Is Nothing And stringOut Is Nothing Then
            ' Do nothing
        ElseIf stringIn Is Nothing And Not stringOut Is Nothing Then
            sErrorMessage = "Please enter valid in(2) time" & theTypeOfSchedule
            row.Selected = True
            Return False

        ElseIf Not stringIn Is Nothing And stringOut Is Nothing Then
            sErrorMessage = "Please enter valid out(2) time" & theTypeOfSchedule
            row.Selected = True
            Return False
        End If

        ' Pair 3 sits in columns 5 and 6.
        stringIn = CStr(row.Cells(5).Value)
        stringOut = CStr(row.Cells(6).Value)

        If Not stringIn Is Nothing Then
            If stringIn.Trim = "" Then
                stringIn = Nothing
            End If
        End If

        If Not stringOut Is Nothing Then
            If stringOut.Trim = "" Then
                stringOut = Nothing
            End If
        End If

        If stringIn Is Nothing And stringOut Is Nothing Then
            ' Do nothing
        ElseIf stringIn Is Nothing And Not stringOut Is Nothing Then
            sErrorMessage = "Please enter valid in(3) time" & theTypeOfSchedule
            row.Selected = True
            Return False

        ElseIf Not stringIn Is Nothing And stringOut Is Nothing Then
            sErrorMessage = "Please enter valid out(3) time" & theTypeOfSchedule
            row.Selected = True
            Return False
        End If

        ' Pair 4 sits in columns 7 and 8.
        stringIn = CStr(row.Cells(7).Value)
        stringOut = CStr(row.Cells(8).Value)

        If Not stringIn Is Nothing Then
            If stringIn.Trim = "" Then
                stringIn = Nothing
            End If
        End If

        If Not stringOut Is Nothing Then
            If stringOut.Trim = "" Then
                stringOut = Nothing
            End If
        End If

        If stringIn Is Nothing And stringOut Is Nothing Then
            ' Do nothing
        ElseIf stringIn Is Nothing And Not stringOut Is Nothing Then
            sErrorMessage = "Please enter valid in(4) time" & theTypeOfSchedule
            row.Selected = True
            Return False

        ElseIf Not stringIn Is Nothing And stringOut Is Nothing Then
            sErrorMessage = "Please enter valid out(4) time" & theTypeOfSchedule
            row.Selected = True
            Return False
        End If

        ' This is reached only when every pair passed, so bAnswer is still True.
        Return bAnswer

    End Function

    ''' <summary>
    ''' Reads PrepScheduleFile through PrepScheduleWork, splits the result into regular (weekly) and
    ''' special (dated) PrepDayAvailable entries, and writes their times into the grids. It expects
    ''' the grids to be freshly initialised. If the read fails, the grids are left as initialised,
    ''' and the detail grid is sorted by date at the end either way.
    ''' </summary>
    Private Sub ReadSchedule()

        Dim readWork As New PrepScheduleWork
        Dim bSuccess As Boolean
        Dim iRow As Int32 = 0
        ' Holds the previous detail entry's date. Starting at 1900-01-01 means the first entry
        ' opens a new row unless its date is that same day.
        Dim theDate As Date = CDate("01/01/1900")
        Dim schedSettings(0) As PrepSchedule
        Dim scheduleFile As String = PrepScheduleFile
        Dim preRet As Boolean = False
        Dim ret As Boolean

        Dim totalScheds As Int32
        Dim regularSchedule As List(Of PrepDayAvailable) = Nothing
        Dim specialSchedule As List(Of PrepDayAvailable) = Nothing

        bSuccess = readWork.ReadPrepScheduleSettings(schedSettings, scheduleFile, preRet, ret)

        If bSuccess Then

            totalScheds = schedSettings.Count

            ' Count is never negative, so both lists are fetched whenever the read succeeds.
            If totalScheds > -1 Then
                regularSchedule = readWork.GetRegularSchedule(schedSettings)
                specialSchedule = readWork.GetSpecialSchedule(schedSettings)

            End If

            For Each dailySchedule As PrepDayAvailable In regularSchedule
                Dim dayCtr As Integer

                ' Day follows DayOfWeek numbering, with Sunday as 0. Mapping 0 to 7 puts Sunday in
                ' row 6. Example: Day 3 (Wednesday) goes to row 3 - 1 = 2, and Day 0 goes to row 7
                ' - 1 = 6.
                If dailySchedule.Day = 0 Then
                    dayCtr = 7
                Else
                    dayCtr = dailySchedule.Day
                End If

                ' InNum n fills cells 2n-1 and 2n. For example, InNum 3 writes columns 5 and 6.
                ' Any other InNum is ignored.
                Select Case dailySchedule.InNum
                    Case 1 ' In time 1
                        ' The "t" format matches mTimeIntervalsDisplay, so the value is one of the
                        ' combo column's choices when the time lies on a 15-minute tick.
                        dgPrepStandard.Rows(dayCtr - 1).Cells(1).Value = dailySchedule.InTime.ToString("t")
                        dgPrepStandard.Rows(dayCtr - 1).Cells(2).Value = dailySchedule.OutTime.ToString("t")
                    Case 2 ' In time 2

                        dgPrepStandard.Rows(dayCtr - 1).Cells(3).Value = dailySchedule.InTime.ToString("t")
                        dgPrepStandard.Rows(dayCtr - 1).Cells(4).Value = dailySchedule.OutTime.ToString("t")
                    Case 3

                        dgPrepStandard.Rows(dayCtr - 1).Cells(5).Value = dailySchedule.InTime.ToString("t")
                        dgPrepStandard.Rows(dayCtr - 1).Cells(6).Value = dailySchedule.OutTime.ToString("t")
                    Case 4

                        dgPrepStandard.Rows(dayCtr - 1).Cells(7).Value = dailySchedule.InTime.ToString("t")
                        dgPrepStandard.Rows(dayCtr - 1).Cells(8).Value = dailySchedule.OutTime.ToString("t")
                End Select

            Next

            ' Consecutive entries with the same date share one row; a new row starts when the date
            ' changes. If a date appears again after a different date, it gets a second row.
            For Each scheduleDateDetail As PrepDayAvailable In specialSchedule

                If theDate <> scheduleDateDetail.DetailDate Then
                    dgPrepDetail.Rows.Insert(dgPrepDetail.RowCount())
                    iRow = dgPrepDetail.RowCount() - 1

                    dgPrepDetail.Rows(iRow).Cells(0).Value = scheduleDateDetail.DetailDate
                    dgPrepDetail.Update()
                End If

                Select Case scheduleDateDetail.InNum
                    Case 1 ' In time 1
                        dgPrepDetail.Rows(iRow).Cells(1).Value = scheduleDateDetail.InTime.ToString("t")
                        dgPrepDetail.Rows(iRow).Cells(2).Value = scheduleDateDetail.OutTime.ToString("t")
                    Case 2 ' In time 2

                        dgPrepDetail.Rows(iRow).Cells(3).Value = scheduleDateDetail.InTime.ToString("t")
                        dgPrepDetail.Rows(iRow).Cells(4).Value = scheduleDateDetail.OutTime.ToString("t")
                    Case 3

                        dgPrepDetail.Rows(iRow).Cells(5).Value = scheduleDateDetail.InTime.ToString("t")
                        dgPrepDetail.Rows(iRow).Cells(6).Value = scheduleDateDetail.OutTime.ToString("t")
                    Case 4

                        dgPrepDetail.Rows(iRow).Cells(7).Value = scheduleDateDetail.InTime.ToString("t")
                        dgPrepDetail.Rows(iRow).Cells(8).Value = scheduleDateDetail.OutTime.ToString("t")
                End Select
                ' Saved after the pair is written, so the next entry compares against this one's
                ' date.
                theDate = scheduleDateDetail.DetailDate
            Next
        Else
            ' Not Set up yet.
        End If

        dgPrepDetail.Sort(dgPrepDetail.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

    End Sub

    ''' <summary>
    ''' After confirmation, copies the standard-page combo selections into the weekly grid rows of
    ''' every checked day. At least one day must be checked.
    ''' </summary>
    Private Sub btnStandard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandard.Click

        Dim sb As New StringBuilder

        sb.Append("Are you sure that you want to apply these selections to the standard schedule?")

        ' MessageBox.Show returns a DialogResult; it is held as an Integer and compared with the
        ' DialogResult values below.
        Dim iChoice As Integer = MessageBox.Show(sb.ToString, "Belritec Preparer Schedule Setup", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)

        Select Case iChoice
            Case DialogResult.No
                Exit Sub
            Case DialogResult.Cancel
                Exit Sub
            Case DialogResult.Yes

        End Select

        If Not chkMondayStand.Checked And Not chkTuesdayStand.Checked And Not chkWednesdayStand.Checked And _
           Not chkThursdayStand.Checked And Not chkFridayStand.Checked And Not chkSaturdayStand.Checked And _
           Not chkSundayStand.Checked Then

            MessageBox.Show("Please Check the days that you want to apply these times to.", "Belritec Preparer Schedule Setup", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Rows 0 to 6 follow the Monday-to-Sunday order created in InitDataGridStandard.
        If chkMondayStand.Checked Then
            Dim rowM As DataGridViewRow = dgPrepStandard.Rows(0)

            ' Passing False keeps the day-name column as it is.
            GoSetStand(rowM, False, Nothing)
        End If

        If chkTuesdayStand.Checked Then
            Dim row As DataGridViewRow = dgPrepStandard.Rows(1)

            GoSetStand(row, False, Nothing)
        End If

        If chkWednesdayStand.Checked Then
            Dim row As DataGridViewRow = dgPrepStandard.Rows(2)

            GoSetStand(row, False, Nothing)
        End If

        If chkThursdayStand.Checked Then
            Dim row As DataGridViewRow = dgPrepStandard.Rows(3)

            GoSetStand(row, False, Nothing)
        End If

        If chkFridayStand.Checked Then
            Dim row As DataGridViewRow = dgPrepStandard.Rows(4)

            GoSetStand(row, False, Nothing)
        End If

        If chkSaturdayStand.Checked Then
            Dim row As DataGridViewRow = dgPrepStandard.Rows(5)

            GoSetStand(row, False, Nothing)
        End If

        If chkSundayStand.Checked Then
            Dim row As DataGridViewRow = dgPrepStandard.Rows(6)

            GoSetStand(row, False, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Writes each standard combo box's selected item into the matching cell of the row. A combo
    ''' box with no selection leaves its cell unchanged, so this never blanks a cell. With bDetail
    ''' True and a date other than the Date default, it also sets column 0.
    ''' </summary>
    Private Sub GoSetStand(ByRef row As DataGridViewRow, ByVal bDetail As Boolean, ByVal TheDate As Date)

        If Not cbIn1Stand.SelectedItem Is Nothing Then
            row.Cells(1).Value = cbIn1Stand.SelectedItem.ToString
        End If

        If Not cbOut1Stand.SelectedItem Is Nothing Then
            row.Cells(2).Value = cbOut1Stand.SelectedItem.ToString
        End If


        If Not cbIn2Stand.SelectedItem Is Nothing Then
            row.Cells(3).Value = cbIn2Stand.SelectedItem.ToString
        End If

        If Not cbOut2Stand.SelectedItem Is Nothing Then
            row.Cells(4).Value = cbOut2Stand.SelectedItem.ToString
        End If

        If Not cbIn3Stand.SelectedItem Is Nothing Then
            row.Cells(5).Value = cbIn3Stand.SelectedItem.ToString
        End If

        If Not cbOut3Stand.SelectedItem Is Nothing Then
            row.Cells(6).Value = cbOut3Stand.SelectedItem.ToString
        End If

        If Not cbIn4Stand.SelectedItem Is Nothing Then
            row.Cells(7).Value = cbIn4Stand.SelectedItem.ToString
        End If

        If Not cbOut4Stand.SelectedItem Is Nothing Then
            row.Cells(8).Value = cbOut4Stand.SelectedItem.ToString
        End If

        If bDetail = True Then
            ' Comparing with Nothing compares with the Date default value (year 1 at midnight), so
            ' that value means no date was given.
            If TheDate <> Nothing Then
                row.Cells(0).Value = TheDate
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same as GoSetStand, but reads the detail-page combo boxes; GoSetDetail uses it to fill newly
    ''' added detail rows.
    ''' </summary>
    Private Sub GoSet(ByRef row As DataGridViewRow, ByVal bDetail As Boolean, ByVal TheDate As Date)

        If Not cbIn1.SelectedItem Is Nothing Then
            row.Cells(1).Value = cbIn1.SelectedItem.ToString
        End If

        If Not cbOut1.SelectedItem Is Nothing Then
            row.Cells(2).Value = cbOut1.SelectedItem.ToString
        End If


        If Not cbIn2.SelectedItem Is Nothing Then
            row.Cells(3).Value = cbIn2.SelectedItem.ToString
        End If

        If Not cbOut2.SelectedItem Is Nothing Then
            row.Cells(4).Value = cbOut2.SelectedItem.ToString
        End If

        If Not cbIn3.SelectedItem Is Nothing Then
            row.Cells(5).Value = cbIn3.SelectedItem.ToString
        End If

        If Not cbOut3.SelectedItem Is Nothing Then
            row.Cells(6).Value = cbOut3.SelectedItem.ToString
        End If

        If Not cbIn4.SelectedItem Is Nothing Then
            row.Cells(7).Value = cbIn4.SelectedItem.ToString
        End If

        If Not cbOut4.SelectedItem Is Nothing Then
            row.Cells(8).Value = cbOut4.SelectedItem.ToString
        End If

        If bDetail = True Then
            If TheDate <> Nothing Then
                row.Cells(0).Value = TheDate
            End If

        End If

    End Sub

    ''' <summary>
    ''' After confirmation and checks on the inputs, adds one detail row for every date between the
    ''' begin and end pickers that falls on a checked weekday, and fills it from the detail combo
    ''' boxes. Rows are always appended, never merged, so running it twice over the same range
    ''' creates duplicate dates. The grid is sorted by date afterwards.
    ''' </summary>
    Private Sub btnDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetail.Click

        Dim lst As New List(Of DetailData)
        Dim detObj As DetailData = Nothing
        Dim revDate As Date

        Dim sb As New StringBuilder

        sb.Append("Are you sure that you want to apply these selections to the detail schedule?")

        Dim iChoice As Integer = MessageBox.Show(sb.ToString, "Belritec Preparer Schedule Setup", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)

        Select Case iChoice
            Case DialogResult.No
                Exit Sub
            Case DialogResult.Cancel
                Exit Sub
            Case DialogResult.Yes

        End Select


        Dim beginDate As Date = BeginDateDTP.Value
        Dim endDate As Date = EndDateDTP.Value
        Dim nenDate As Date = Nothing
        Dim goDate As Boolean = True

        ' The comparison includes the pickers' time of day, and equal values pass, so the range
        ' may be a single day.
        If beginDate > endDate Then
            MessageBox.Show("The Begin Date must be earlier than the End date.", "Belritec Preparer Schedule Setup", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub

        ElseIf Not chkMonday.Checked And Not chkTuesday.Checked And Not chkWednesday.Checked And _
           Not chkThursday.Checked And Not chkfriday.Checked And Not chkSaturday.Checked And _
           Not chkSunday.Checked Then

            MessageBox.Show("Please Check the days that you want to apply these times to.", "Belritec Preparer Schedule Setup", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        If chkMonday.Checked Then
            ' The numbers are DayOfWeek values: Monday is 1 through Saturday 6, and Sunday is 0.
            GoSetDetail(1)
        End If
        If chkTuesday.Checked Then
            GoSetDetail(2)
        End If
        If chkWednesday.Checked Then
            GoSetDetail(3)
        End If
        If chkThursday.Checked Then
            GoSetDetail(4)
        End If
        If chkfriday.Checked Then
            GoSetDetail(5)
        End If
        If chkSaturday.Checked Then
            GoSetDetail(6)
        End If
        If chkSunday.Checked Then
            GoSetDetail(0)
        End If


        ' Now lets sort the grid.

        dgPrepDetail.Sort(dgPrepDetail.Columns(0), System.ComponentModel.ListSortDirection.Ascending)


    End Sub

    ''' <summary>
    ''' Walks the dates from the begin picker's value one day at a time and adds a row for each date
    ''' whose weekday equals Day. The stop flag is set on the day that reaches the end date, but
    ''' that day is still handled, so the end date is included. Example: begin on a Monday, end on
    ''' the next Monday, Day 1. Rows are added at lp 0 and lp 7, and the loop stops after lp 7.
    ''' </summary>
    Private Sub GoSetDetail(ByVal Day As Int32)
        Dim goDate As Boolean
        Dim beginDate As Date = BeginDateDTP.Value
        Dim endDate As Date = EndDateDTP.Value
        Dim nenDate As Date = Nothing
        Dim lp As Integer

        goDate = True

        lp = 0
        While goDate

            ' Adding days to the begin value keeps its time of day, so each new row's date carries
            ' that time.
            nenDate = beginDate.AddDays(lp)

            ' Only the date parts are compared, so the end picker's time does not add or drop the
            ' final day.
            If nenDate.Date >= endDate.Date Then
                goDate = False
            End If

            If nenDate.DayOfWeek = Day Then
                Dim iRowGo As Integer
                ' Set the day here.
                Dim rowM As DataGridViewRow
                dgPrepDetail.Rows.Insert(dgPrepDetail.RowCount())
                iRowGo = dgPrepDetail.RowCount() - 1
                rowM = dgPrepDetail.Rows(iRowGo)
                ' nenDate is never the Date default, so GoSet always writes it into column 0 along
                ' with the selected times.
                GoSet(rowM, True, nenDate)

            End If
            lp += 1

        End While

    End Sub

    ''' <summary>
    ''' Does nothing during Load. Otherwise it offers to save the current preparer first. No skips
    ''' the save, Cancel stops the switch, and Yes stops the switch if the save fails. It then
    ''' points PrepName and PrepScheduleFile at the chosen preparer and reloads the grids from that
    ''' preparer's file.
    ''' </summary>
    Private Sub cbPrep_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPrep.SelectedIndexChanged
        Dim bAns As Boolean
        Dim iChoice As Integer
        Dim sb As StringBuilder

        If bOnLoad Then
            Exit Sub
        End If

        ' Ask the user if they want to save the changes to the current preparer.

        sb = New StringBuilder

        sb.Append("Would you like to save the preparer schedules for: ")
        sb.Append(PrepName & "?")

        iChoice = MessageBox.Show(sb.ToString, "Belritec Preparer Schedule Setup", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)

        Select Case iChoice
            Case DialogResult.No

            Case DialogResult.Cancel
                Exit Sub

            Case DialogResult.Yes
                ' This uses the scope radio buttons as they are set, so it may write several
                ' preparers' files, not only the current one.
                bAns = SaveSchedule()
                If bAns Then
                Else
                    Exit Sub
                End If


        End Select


        ' The combo box's text becomes the preparer name, so the new file path is built from
        ' exactly what it shows.
        PrepName = cbPrep.Text
        PrepScheduleFile = mainWindow.schedDir & PrepName & ".dsh"
        Dim bFileExists As Boolean

        bFileExists = My.Computer.FileSystem.FileExists(PrepScheduleFile)

        ' When the chosen preparer has no file, the grids are not rebuilt. The previous contents
        ' stay on screen under the new name, and a later save writes them to the new preparer's
        ' file.
        If bFileExists Then

            InitDataGridStandard()
            InitDataGridDetail()
            ReadSchedule()

        End If

        lblPrepSelected.Text = "Schedule for Preparer: " & PrepName.ToUpper


        ' Reset the focus back to the standard schedule page
        TabControl1.SelectedTab = TabControl1.TabPages.Item(0)
        TabControl1.TabPages.Item(0).Focus()


    End Sub


    Private Sub Label23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label23.Click

    End Sub

    ''' <summary>
    ''' Builds the help file path from the main window's exeDir, cut just after its last backslash.
    ''' For example, "C:\App\bin" becomes "C:\App\" followed by "Help\BelritecHlp.CHM". If there is
    ''' no backslash, InStrRev returns 0 and the prefix is empty. The file is opened at a fixed
    ''' topic id.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        Dim sPath As String
        Dim sFileName As String
        Dim sFileSource As String
        Dim iInStrPos As Integer

        sPath = mainWindow.exeDir

        iInStrPos = InStrRev(sPath, "\")
        sFileName = sPath.Substring(0, iInStrPos)
        sFileSource = sFileName & "Help\BelritecHlp.CHM"

        Help.ShowHelp(Me, sFileSource, HelpNavigator.TopicId, "11405")

    End Sub

    ''' <summary>
    ''' Blanks every time cell of the weekly grid while keeping the day names, and removes every
    ''' detail row. Nothing is written until a save.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click

        Dim iRow As Integer = 0
        Dim iCol As Integer


        For iRow = 0 To (dgPrepStandard.RowCount() - 1)
            For iCol = 1 To (dgPrepStandard.ColumnCount() - 1)
                ' An empty string counts as absent in ValidateEntry. It is also not one of the
                ' combo column's choices, so the cell shows blank.
                dgPrepStandard.Rows.Item(iRow).Cells(iCol).Value = ""
            Next
        Next

        dgPrepDetail.Rows.Clear()

    End Sub

#Region "Standard In and Out times dropdown.  When a dropdown is clicked set it to the previous value.   "

    ''' <summary>
    ''' Opening In1 always resets it to index 28, which is 07:00, and replaces any earlier choice.
    ''' Each later box opens at the selection of the box before it. For example, with In1 at 28,
    ''' opening Out1 also moves it to 28. A previous box with no selection (-1) clears the one being
    ''' opened.
    ''' </summary>
    Private Sub cbIn1Stand_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIn1Stand.DropDown
        cbIn1Stand.SelectedIndex = 28
    End Sub
    Private Sub cbIn1Stand_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbIn1Stand.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Each handler copies the index of the combo box before it in the chain In1, Out1, In2, and so
    ''' on through Out4.
    ''' </summary>
    Private Sub cbOut1Stand_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOut1Stand.DropDown
        cbOut1Stand.SelectedIndex = cbIn1Stand.SelectedIndex
    End Sub
    Private Sub cbIn2Stand_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIn2Stand.DropDown
        cbIn2Stand.SelectedIndex = cbOut1Stand.SelectedIndex
    End Sub
    Private Sub cbOut2Stand_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOut2Stand.DropDown
        cbOut2Stand.SelectedIndex = cbIn2Stand.SelectedIndex
    End Sub
    Private Sub cbIn3Stand_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIn3Stand.DropDown
        cbIn3Stand.SelectedIndex = cbOut2Stand.SelectedIndex
    End Sub
    Private Sub cbOut3Stand_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOut3Stand.DropDown
        cbOut3Stand.SelectedIndex = cbIn3Stand.SelectedIndex
    End Sub
    Private Sub cbIn4Stand_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIn4Stand.DropDown
        cbIn4Stand.SelectedIndex = cbOut3Stand.SelectedIndex
    End Sub
    Private Sub cbOut4Stand_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOut4Stand.DropDown
        cbOut4Stand.SelectedIndex = cbIn4Stand.SelectedIndex
    End Sub

#End Region

#Region "Detail In and Out times dropdown.  When a dropdown is clicked it is set to the previous value."

    ''' <summary>
    ''' Same chain as the standard page: In1 jumps to index 28, and each later box takes the
    ''' previous box's index when opened.
    ''' </summary>
    Private Sub cbIn1_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIn1.DropDown
        cbIn1.SelectedIndex = 28
    End Sub
    Private Sub cbOut1_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOut1.DropDown
        cbOut1.SelectedIndex = cbIn1.SelectedIndex
    End Sub
    Private Sub cbIn2_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIn2.DropDown
        cbIn2.SelectedIndex = cbOut1.SelectedIndex
    End Sub
    Private Sub cbOut2_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOut2.DropDown
        cbOut2.SelectedIndex = cbIn2.SelectedIndex
    End Sub
    Private Sub cbIn3_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIn3.DropDown
        cbIn3.SelectedIndex = cbOut2.SelectedIndex
    End Sub
    Private Sub cbOut3_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOut3.DropDown
        cbOut3.SelectedIndex = cbIn3.SelectedIndex
    End Sub
    Private Sub cbIn4_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIn4.DropDown
        cbIn4.SelectedIndex = cbOut3.SelectedIndex
    End Sub
    Private Sub cbOut4_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOut4.DropDown
        cbOut4.SelectedIndex = cbIn4.SelectedIndex
    End Sub

#End Region

    ''' <summary>
    ''' Lists every preparer in the main window's combo box, with its schedule file path and whether
    ''' that file exists. The path uses the directory of mainWindow.ItemsFile plus the trimmed name
    ''' and ".dsh", not schedDir. Prep keeps the name untrimmed.
    ''' </summary>
    Private Function LoadPrepListFileCheck() As List(Of PrepFileList)
        Dim sFile As String = ""
        Dim prepFile As PrepFileList
        Dim prepFileCheck As New List(Of PrepFileList)

        For Each s In mainWindow.SelectedPrepCMB.Items

            sFile = mainWindow.ItemsFile.DirectoryName & "\" & s.ToString.Trim & ".dsh"

            prepFile = New PrepFileList

            ' Does the file exist.
            If My.Computer.FileSystem.FileExists(sFile) Then
                prepFile.Prep = s.ToString
                prepFile.PrepFileName = sFile
                prepFile.PrepFileExist = True
                prepFileCheck.Add(prepFile)
            Else
                prepFile.Prep = s.ToString
                prepFile.PrepFileName = sFile
                prepFile.PrepFileExist = False
                prepFileCheck.Add(prepFile)

            End If

        Next

        Return prepFileCheck
    End Function

    ''' <summary>
    ''' Rebuilds scheduleSettingsList with the seven standard rows first, then the detail rows in
    ''' grid order. Each cell is read as a string, and "none" is turned into Nothing both in the
    ''' item and back in the grid. Each row then goes through ValidateEntry. Example: In1 "none"
    ''' with Out1 "5:00 PM" becomes In1 Nothing, which fails with the in(1) message. The first
    ''' failure shows the message, clears the list and returns False.
    ''' </summary>
    Private Function SetSaveSchedule() As Boolean
        '
        '   Forms a list of preparer scheduling information to be written to the file for the current preparer.
        ' 

        Dim bAnswer As Boolean

        Dim FileToSave As String = PrepScheduleFile
        Dim sError As String = ""


        bAnswer = True

        scheduleSettingsList = New List(Of PrepSchedule)
        Dim scheduleSettings As PrepSchedule

        Dim row As DataGridViewRow
        Dim item1 As String
        Dim theDate As String
        Dim jLoop As Integer
        Dim iLoop As Integer

        For jLoop = 0 To (dgPrepStandard.RowCount() - 1)
            ' The grid rows contain the data that will be written into the prep schedule file.
            ' We need to clean up some of the entries.

            row = dgPrepStandard.Rows(jLoop)
            scheduleSettings = New PrepSchedule

            For iLoop = 0 To (dgPrepStandard.ColumnCount() - 1)
                ' CStr gives the cell's content as text, and "none" is matched case-insensitively
                ' through ToLower.
                item1 = CStr(dgPrepStandard.Rows(jLoop).Cells(iLoop).Value)
                If Not item1 Is Nothing Then
                    If item1.ToLower = "none" Then
                        item1 = Nothing
                        dgPrepStandard.Rows(jLoop).Cells(iLoop).Value = item1
                    End If
                End If

                Select Case iLoop
                    Case 0
                        ' For standard rows, theDate holds the day name from column 0, not a date.
                        scheduleSettings.theDate = item1
                    Case 1
                        scheduleSettings.in1 = item1
                    Case 2
                        scheduleSettings.out1 = item1
                    Case 3
                        scheduleSettings.in2 = item1
                    Case 4
                        scheduleSettings.out2 = item1
                    Case 5
                        scheduleSettings.in3 = item1
                    Case 6
                        scheduleSettings.out3 = item1
                    Case 7
                        scheduleSettings.in4 = item1
                    Case 8
                        scheduleSettings.out4 = item1
                End Select
            Next

            ' ValidateEntry may change the item (the "00:00" case), so it is added only after
            ' validation.
            If ValidateEntry(sError, row, 1, scheduleSettings) Then
                scheduleSettingsList.Add(scheduleSettings)
            Else
                MessageBox.Show(sError, "Belritec Schedule Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The list is cleared on failure, and SaveSchedule returns False before any write
                ' reads it.
                scheduleSettingsList = Nothing
                Return False
            End If

        Next


        For jLoop = 0 To (dgPrepDetail.RowCount() - 1)

            row = dgPrepDetail.Rows(jLoop)
            scheduleSettings = New PrepSchedule

            For iLoop = 0 To (dgPrepDetail.ColumnCount() - 1)
                ' Column 0 holds a Date, so CStr gives its culture-formatted date string. Columns
                ' 1 to 8 hold the time strings.
                theDate = CStr(dgPrepDetail.Rows(jLoop).Cells(iLoop).Value)
                If Not theDate Is Nothing Then
                    If theDate.ToLower = "none" Then
                        theDate = Nothing
                        dgPrepDetail.Rows(jLoop).Cells(iLoop).Value = theDate
                    End If
                End If


                Select Case iLoop
                    Case 0
                        scheduleSettings.theDate = theDate
                    Case 1
                        scheduleSettings.in1 = theDate
                    Case 2
                        scheduleSettings.out1 = theDate
                    Case 3
                        scheduleSettings.in2 = theDate
                    Case 4
                        scheduleSettings.out2 = theDate
                    Case 5
                        scheduleSettings.in3 = theDate
                    Case 6
                        scheduleSettings.out3 = theDate
                    Case 7
                        scheduleSettings.in4 = theDate
                    Case 8
                        scheduleSettings.out4 = theDate
                End Select
            Next


            ' iGrid 2 turns on the date check and the rule that both In1 and Out1 empty means
            ' "00:00".
            If ValidateEntry(sError, row, 2, scheduleSettings) Then
                scheduleSettingsList.Add(scheduleSettings)
            Else
                MessageBox.Show(sError, "Belritec Schedule Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
                scheduleSettingsList = Nothing
                Return False

            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Writes scheduleSettingsList as records using PrepSchedule's FileHelpers record layout,
    ''' creating or replacing the file at the given path. SetSaveSchedule must have succeeded first,
    ''' because otherwise the list is Nothing.
    ''' </summary>
    Private Sub WritePrepSchedule(ByVal sPrepFileName As String)

        Dim writeWork As New FileHelpers.FileHelperEngine(GetType(PrepSchedule))

        writeWork.WriteFile(sPrepFileName, scheduleSettingsList.ToArray)

    End Sub

    ''' <summary>
    ''' Checking the all-days box checks all seven standard day boxes, and unchecking it clears all
    ''' seven.
    ''' </summary>
    Private Sub CheckBoxAllDaysStandard_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAllDaysStandard.CheckedChanged

        If CheckBoxAllDaysStandard.Checked = True Then
            chkMondayStand.Checked = True
            chkTuesdayStand.Checked = True
            chkWednesdayStand.Checked = True
            chkThursdayStand.Checked = True
            chkFridayStand.Checked = True
            chkSaturdayStand.Checked = True
            chkSundayStand.Checked = True
        Else
            chkMondayStand.Checked = False
            chkTuesdayStand.Checked = False
            chkWednesdayStand.Checked = False
            chkThursdayStand.Checked = False
            chkFridayStand.Checked = False
            chkSaturdayStand.Checked = False
            chkSundayStand.Checked = False
        End If


    End Sub

    ''' <summary>
    ''' Same as the standard page, but for the seven detail-page day boxes used by btnDetail_Click.
    ''' </summary>
    Private Sub CheckBoxAllDaysDetail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAllDaysDetail.CheckedChanged
        If CheckBoxAllDaysDetail.Checked = True Then
            chkMonday.Checked = True
            chkTuesday.Checked = True
            chkWednesday.Checked = True
            chkThursday.Checked = True
            chkfriday.Checked = True
            chkSaturday.Checked = True
            chkSunday.Checked = True
        Else
            chkMonday.Checked = False
            chkTuesday.Checked = False
            chkWednesday.Checked = False
            chkThursday.Checked = False
            chkfriday.Checked = False
            chkSaturday.Checked = False
            chkSunday.Checked = False
        End If

    End Sub
#End Region

End Class
