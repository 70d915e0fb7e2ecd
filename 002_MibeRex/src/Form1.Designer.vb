<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Dim CalendarHighlightRange1 As System.Windows.Forms.Calendar.CalendarHighlightRange = New System.Windows.Forms.Calendar.CalendarHighlightRange()
        Me.FileSystemWatcher1 = New System.IO.FileSystemWatcher()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.PrepsLB = New System.Windows.Forms.CheckedListBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.lblPrepLB = New System.Windows.Forms.Label()
        Me.CheckBoxAll = New System.Windows.Forms.CheckBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lblPrepCMB = New System.Windows.Forms.Label()
        Me.SelectedPrepCMB = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GrpViewOptions = New System.Windows.Forms.GroupBox()
        Me.ToolStripViewOpt = New System.Windows.Forms.ToolStrip()
        Me.DailyViewTS = New System.Windows.Forms.ToolStripButton()
        Me.WeeklyViewTS = New System.Windows.Forms.ToolStripButton()
        Me.MonthlyViewTS = New System.Windows.Forms.ToolStripButton()
        Me.PreparerView = New System.Windows.Forms.ToolStripButton()
        Me.CollapseBTN = New System.Windows.Forms.Button()
        Me.DTPPanel = New System.Windows.Forms.Panel()
        Me.TopDTP = New System.Windows.Forms.DateTimePicker()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.NewApptBTN = New System.Windows.Forms.ToolStripButton()
        Me.SearchBTN = New System.Windows.Forms.ToolStripButton()
        Me.PrintBTN = New System.Windows.Forms.ToolStripButton()
        Me.ReportsBTN = New System.Windows.Forms.ToolStripButton()
        Me.ExportBTN = New System.Windows.Forms.ToolStripButton()
        Me.SetupBTN = New System.Windows.Forms.ToolStripButton()
        Me.BatchBTN = New System.Windows.Forms.ToolStripDropDownButton()
        Me.GenerateBatchAppointmentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoBatchGeneratedAppointmentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PushPullBTN = New System.Windows.Forms.ToolStripDropDownButton()
        Me.PullApptsBTN = New System.Windows.Forms.ToolStripMenuItem()
        Me.SendApptsBTN = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveImportedBTN = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpBTN = New System.Windows.Forms.ToolStripButton()
        Me.ExitBTN = New System.Windows.Forms.ToolStripButton()
        Me.FileWatcherPauseBW = New System.ComponentModel.BackgroundWorker()
        Me.ItemToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.MonthView1 = New System.Windows.Forms.Calendar.MonthView()
        Me.Calendar1 = New System.Windows.Forms.Calendar.Calendar()
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar()
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.ShutdownWorker = New System.ComponentModel.BackgroundWorker()
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.GrpViewOptions.SuspendLayout()
        Me.ToolStripViewOpt.SuspendLayout()
        Me.DTPPanel.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.Calendar1.SuspendLayout()
        Me.SuspendLayout()
        '
        'FileSystemWatcher1
        '
        Me.FileSystemWatcher1.EnableRaisingEvents = True
        Me.FileSystemWatcher1.NotifyFilter = CType(System.IO.NotifyFilters.LastWrite, System.IO.NotifyFilters)
        Me.FileSystemWatcher1.SynchronizingObject = Me
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.SplitContainer1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 54)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(926, 471)
        Me.Panel1.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel4)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GrpViewOptions)
        Me.SplitContainer1.Panel1.Controls.Add(Me.MonthView1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CollapseBTN)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Calendar1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.DTPPanel)
        Me.SplitContainer1.Size = New System.Drawing.Size(926, 471)
        Me.SplitContainer1.SplitterDistance = 242
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 8
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.PrepsLB)
        Me.Panel3.Controls.Add(Me.Panel5)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 187)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(220, 267)
        Me.Panel3.TabIndex = 0
        '
        'PrepsLB
        '
        Me.PrepsLB.CheckOnClick = True
        Me.PrepsLB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrepsLB.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrepsLB.FormattingEnabled = True
        Me.PrepsLB.Location = New System.Drawing.Point(0, 53)
        Me.PrepsLB.Name = "PrepsLB"
        Me.PrepsLB.Size = New System.Drawing.Size(220, 214)
        Me.PrepsLB.Sorted = True
        Me.PrepsLB.TabIndex = 8
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.lblPrepLB)
        Me.Panel5.Controls.Add(Me.CheckBoxAll)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(220, 53)
        Me.Panel5.TabIndex = 14
        '
        'lblPrepLB
        '
        Me.lblPrepLB.AutoSize = True
        Me.lblPrepLB.Location = New System.Drawing.Point(3, 9)
        Me.lblPrepLB.Name = "lblPrepLB"
        Me.lblPrepLB.Size = New System.Drawing.Size(133, 13)
        Me.lblPrepLB.TabIndex = 10
        Me.lblPrepLB.Text = "Selected for Preparer View"
        '
        'CheckBoxAll
        '
        Me.CheckBoxAll.AutoSize = True
        Me.CheckBoxAll.Location = New System.Drawing.Point(6, 27)
        Me.CheckBoxAll.Name = "CheckBoxAll"
        Me.CheckBoxAll.Size = New System.Drawing.Size(71, 17)
        Me.CheckBoxAll.TabIndex = 13
        Me.CheckBoxAll.Text = "Check All"
        Me.CheckBoxAll.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.lblPrepCMB)
        Me.Panel4.Controls.Add(Me.SelectedPrepCMB)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 187)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(220, 267)
        Me.Panel4.TabIndex = 14
        '
        'lblPrepCMB
        '
        Me.lblPrepCMB.AutoSize = True
        Me.lblPrepCMB.Location = New System.Drawing.Point(6, 5)
        Me.lblPrepCMB.Name = "lblPrepCMB"
        Me.lblPrepCMB.Size = New System.Drawing.Size(89, 13)
        Me.lblPrepCMB.TabIndex = 9
        Me.lblPrepCMB.Text = "Preparer To View"
        '
        'SelectedPrepCMB
        '
        Me.SelectedPrepCMB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SelectedPrepCMB.FormattingEnabled = True
        Me.SelectedPrepCMB.Items.AddRange(New Object() {"Avery", "Morgan", "Riley", "Casey", "Jordan", "Quinn", "Harper"})
        Me.SelectedPrepCMB.Location = New System.Drawing.Point(0, 21)
        Me.SelectedPrepCMB.Name = "SelectedPrepCMB"
        Me.SelectedPrepCMB.Size = New System.Drawing.Size(121, 21)
        Me.SelectedPrepCMB.TabIndex = 11
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 454)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(220, 17)
        Me.Panel2.TabIndex = 0
        '
        'GrpViewOptions
        '
        Me.GrpViewOptions.Controls.Add(Me.ToolStripViewOpt)
        Me.GrpViewOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.GrpViewOptions.Location = New System.Drawing.Point(0, 130)
        Me.GrpViewOptions.Margin = New System.Windows.Forms.Padding(1)
        Me.GrpViewOptions.Name = "GrpViewOptions"
        Me.GrpViewOptions.Size = New System.Drawing.Size(220, 57)
        Me.GrpViewOptions.TabIndex = 6
        Me.GrpViewOptions.TabStop = False
        Me.GrpViewOptions.Text = "View Options"
        '
        'ToolStripViewOpt
        '
        Me.ToolStripViewOpt.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripViewOpt.ImageScalingSize = New System.Drawing.Size(28, 28)
        Me.ToolStripViewOpt.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DailyViewTS, Me.WeeklyViewTS, Me.MonthlyViewTS, Me.PreparerView})
        Me.ToolStripViewOpt.Location = New System.Drawing.Point(3, 16)
        Me.ToolStripViewOpt.Name = "ToolStripViewOpt"
        Me.ToolStripViewOpt.Size = New System.Drawing.Size(214, 35)
        Me.ToolStripViewOpt.TabIndex = 10
        Me.ToolStripViewOpt.Text = "ToolStrip4"
        '
        'DailyViewTS
        '
        Me.DailyViewTS.CheckOnClick = True
        Me.DailyViewTS.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DailyViewTS.Image = My.Resources.Resources.Daily
        Me.DailyViewTS.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DailyViewTS.Name = "DailyViewTS"
        Me.DailyViewTS.Size = New System.Drawing.Size(32, 32)
        Me.DailyViewTS.Text = "Daily View"
        '
        'WeeklyViewTS
        '
        Me.WeeklyViewTS.CheckOnClick = True
        Me.WeeklyViewTS.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.WeeklyViewTS.Image = My.Resources.Resources.weekly
        Me.WeeklyViewTS.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.WeeklyViewTS.Name = "WeeklyViewTS"
        Me.WeeklyViewTS.Size = New System.Drawing.Size(32, 32)
        Me.WeeklyViewTS.Text = "Weekly View"
        '
        'MonthlyViewTS
        '
        Me.MonthlyViewTS.CheckOnClick = True
        Me.MonthlyViewTS.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.MonthlyViewTS.Image = My.Resources.Resources.Monthly
        Me.MonthlyViewTS.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MonthlyViewTS.Name = "MonthlyViewTS"
        Me.MonthlyViewTS.Size = New System.Drawing.Size(32, 32)
        Me.MonthlyViewTS.Text = "Monthly View"
        '
        'PreparerView
        '
        Me.PreparerView.CheckOnClick = True
        Me.PreparerView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PreparerView.Image = My.Resources.Resources.PrepView
        Me.PreparerView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PreparerView.Name = "PreparerView"
        Me.PreparerView.Size = New System.Drawing.Size(32, 32)
        Me.PreparerView.Text = "ToolStripButton1"
        Me.PreparerView.ToolTipText = "Preparer View"
        '
        'CollapseBTN
        '
        Me.CollapseBTN.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.CollapseBTN.Cursor = System.Windows.Forms.Cursors.Default
        Me.CollapseBTN.Dock = System.Windows.Forms.DockStyle.Right
        Me.CollapseBTN.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CollapseBTN.Location = New System.Drawing.Point(220, 0)
        Me.CollapseBTN.Name = "CollapseBTN"
        Me.CollapseBTN.Size = New System.Drawing.Size(22, 471)
        Me.CollapseBTN.TabIndex = 9
        Me.CollapseBTN.Text = "<"
        Me.CollapseBTN.UseVisualStyleBackColor = False
        '
        'DTPPanel
        '
        Me.DTPPanel.Controls.Add(Me.TopDTP)
        Me.DTPPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DTPPanel.Location = New System.Drawing.Point(0, 0)
        Me.DTPPanel.Name = "DTPPanel"
        Me.DTPPanel.Size = New System.Drawing.Size(683, 22)
        Me.DTPPanel.TabIndex = 10
        '
        'TopDTP
        '
        Me.TopDTP.Location = New System.Drawing.Point(3, 2)
        Me.TopDTP.Name = "TopDTP"
        Me.TopDTP.Size = New System.Drawing.Size(204, 20)
        Me.TopDTP.TabIndex = 9
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewApptBTN, Me.SearchBTN, Me.PrintBTN, Me.ReportsBTN, Me.ExportBTN, Me.SetupBTN, Me.BatchBTN, Me.PushPullBTN, Me.HelpBTN, Me.ExitBTN})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStrip1.Size = New System.Drawing.Size(926, 54)
        Me.ToolStrip1.TabIndex = 8
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'NewApptBTN
        '
        Me.NewApptBTN.Image = CType(resources.GetObject("NewApptBTN.Image"), System.Drawing.Image)
        Me.NewApptBTN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewApptBTN.Name = "NewApptBTN"
        Me.NewApptBTN.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.NewApptBTN.Size = New System.Drawing.Size(74, 51)
        Me.NewApptBTN.Text = "New Appt"
        Me.NewApptBTN.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.NewApptBTN.ToolTipText = "Create new appointment [Ctrl+N]"
        '
        'SearchBTN
        '
        Me.SearchBTN.Image = CType(resources.GetObject("SearchBTN.Image"), System.Drawing.Image)
        Me.SearchBTN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SearchBTN.Name = "SearchBTN"
        Me.SearchBTN.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.SearchBTN.Size = New System.Drawing.Size(56, 51)
        Me.SearchBTN.Text = "Search"
        Me.SearchBTN.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.SearchBTN.ToolTipText = "Locate a client's appointment [Ctrl+S]"
        '
        'PrintBTN
        '
        Me.PrintBTN.Image = CType(resources.GetObject("PrintBTN.Image"), System.Drawing.Image)
        Me.PrintBTN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PrintBTN.Name = "PrintBTN"
        Me.PrintBTN.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.PrintBTN.Size = New System.Drawing.Size(46, 51)
        Me.PrintBTN.Text = "Print"
        Me.PrintBTN.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.PrintBTN.ToolTipText = "Print the active schedule [Ctrl+P]"
        '
        'ReportsBTN
        '
        Me.ReportsBTN.Image = CType(resources.GetObject("ReportsBTN.Image"), System.Drawing.Image)
        Me.ReportsBTN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ReportsBTN.Name = "ReportsBTN"
        Me.ReportsBTN.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.ReportsBTN.Size = New System.Drawing.Size(61, 51)
        Me.ReportsBTN.Text = "Reports"
        Me.ReportsBTN.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ReportsBTN.ToolTipText = "Run reports [Ctrl+R]"
        '
        'ExportBTN
        '
        Me.ExportBTN.Image = CType(resources.GetObject("ExportBTN.Image"), System.Drawing.Image)
        Me.ExportBTN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExportBTN.Name = "ExportBTN"
        Me.ExportBTN.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.ExportBTN.Size = New System.Drawing.Size(54, 51)
        Me.ExportBTN.Text = "Export"
        Me.ExportBTN.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ExportBTN.ToolTipText = "Export the active schedule [Ctrl+E]"
        '
        'SetupBTN
        '
        Me.SetupBTN.Image = CType(resources.GetObject("SetupBTN.Image"), System.Drawing.Image)
        Me.SetupBTN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SetupBTN.Name = "SetupBTN"
        Me.SetupBTN.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.SetupBTN.Size = New System.Drawing.Size(51, 51)
        Me.SetupBTN.Text = "Setup"
        Me.SetupBTN.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.SetupBTN.ToolTipText = "View/Configure setup options [Ctrl+T]"
        '
        'BatchBTN
        '
        Me.BatchBTN.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GenerateBatchAppointmentsToolStripMenuItem, Me.UndoBatchGeneratedAppointmentsToolStripMenuItem})
        Me.BatchBTN.Enabled = False
        Me.BatchBTN.Image = CType(resources.GetObject("BatchBTN.Image"), System.Drawing.Image)
        Me.BatchBTN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BatchBTN.Name = "BatchBTN"
        Me.BatchBTN.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.BatchBTN.Size = New System.Drawing.Size(60, 51)
        Me.BatchBTN.Text = "Batch"
        Me.BatchBTN.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BatchBTN.ToolTipText = "Create last-year's appointments for this year [Ctrl+X]"
        Me.BatchBTN.Visible = False
        '
        'GenerateBatchAppointmentsToolStripMenuItem
        '
        Me.GenerateBatchAppointmentsToolStripMenuItem.Name = "GenerateBatchAppointmentsToolStripMenuItem"
        Me.GenerateBatchAppointmentsToolStripMenuItem.Size = New System.Drawing.Size(277, 22)
        Me.GenerateBatchAppointmentsToolStripMenuItem.Text = "Generate Batch Appointments."
        '
        'UndoBatchGeneratedAppointmentsToolStripMenuItem
        '
        Me.UndoBatchGeneratedAppointmentsToolStripMenuItem.Name = "UndoBatchGeneratedAppointmentsToolStripMenuItem"
        Me.UndoBatchGeneratedAppointmentsToolStripMenuItem.Size = New System.Drawing.Size(277, 22)
        Me.UndoBatchGeneratedAppointmentsToolStripMenuItem.Text = "Undo Batch-Generated Appointments."
        '
        'PushPullBTN
        '
        Me.PushPullBTN.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PullApptsBTN, Me.SendApptsBTN, Me.RemoveImportedBTN})
        Me.PushPullBTN.Image = CType(resources.GetObject("PushPullBTN.Image"), System.Drawing.Image)
        Me.PushPullBTN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PushPullBTN.Name = "PushPullBTN"
        Me.PushPullBTN.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.PushPullBTN.Size = New System.Drawing.Size(81, 51)
        Me.PushPullBTN.Text = "Push/Pull"
        Me.PushPullBTN.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.PushPullBTN.ToolTipText = "Send or Get Appointments from Google/Outlook "
        '
        'PullApptsBTN
        '
        Me.PullApptsBTN.Name = "PullApptsBTN"
        Me.PullApptsBTN.Size = New System.Drawing.Size(305, 22)
        Me.PullApptsBTN.Text = "Pull future appointments from Outlook"
        '
        'SendApptsBTN
        '
        Me.SendApptsBTN.Name = "SendApptsBTN"
        Me.SendApptsBTN.Size = New System.Drawing.Size(305, 22)
        Me.SendApptsBTN.Text = "Send future appointments to Outlook"
        '
        'RemoveImportedBTN
        '
        Me.RemoveImportedBTN.Name = "RemoveImportedBTN"
        Me.RemoveImportedBTN.Size = New System.Drawing.Size(305, 22)
        Me.RemoveImportedBTN.Text = "Remove everyone's imported appointments"
        '
        'HelpBTN
        '
        Me.HelpBTN.Image = CType(resources.GetObject("HelpBTN.Image"), System.Drawing.Image)
        Me.HelpBTN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HelpBTN.Name = "HelpBTN"
        Me.HelpBTN.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.HelpBTN.Size = New System.Drawing.Size(46, 51)
        Me.HelpBTN.Text = "Help"
        Me.HelpBTN.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.HelpBTN.ToolTipText = "Get Help using the Appointment Scheduler [F1]"
        '
        'ExitBTN
        '
        Me.ExitBTN.Image = CType(resources.GetObject("ExitBTN.Image"), System.Drawing.Image)
        Me.ExitBTN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExitBTN.Name = "ExitBTN"
        Me.ExitBTN.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.ExitBTN.Size = New System.Drawing.Size(46, 51)
        Me.ExitBTN.Text = "Exit"
        Me.ExitBTN.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ExitBTN.ToolTipText = "Close the appointment scheduler"
        '
        'ItemToolTip
        '
        Me.ItemToolTip.AutoPopDelay = 1000
        Me.ItemToolTip.InitialDelay = 500
        Me.ItemToolTip.ReshowDelay = 100
        '
        'MonthView1
        '
        Me.MonthView1.ArrowsColor = System.Drawing.SystemColors.Window
        Me.MonthView1.ArrowsSelectedColor = System.Drawing.Color.Gold
        Me.MonthView1.DayBackgroundColor = System.Drawing.Color.Empty
        Me.MonthView1.DayGrayedText = System.Drawing.SystemColors.GrayText
        Me.MonthView1.DaySelectedBackgroundColor = System.Drawing.SystemColors.Highlight
        Me.MonthView1.DaySelectedColor = System.Drawing.SystemColors.WindowText
        Me.MonthView1.DaySelectedTextColor = System.Drawing.SystemColors.HighlightText
        Me.MonthView1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MonthView1.ItemPadding = New System.Windows.Forms.Padding(2, 0, 0, 2)
        Me.MonthView1.LastViewDate = New Date(CType(0, Long))
        Me.MonthView1.Location = New System.Drawing.Point(0, 0)
        Me.MonthView1.Margin = New System.Windows.Forms.Padding(0)
        Me.MonthView1.MaxSelectionCount = 31
        Me.MonthView1.MonthTitleColor = System.Drawing.SystemColors.ActiveCaption
        Me.MonthView1.MonthTitleColorInactive = System.Drawing.SystemColors.InactiveCaption
        Me.MonthView1.MonthTitleTextColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.MonthView1.MonthTitleTextColorInactive = System.Drawing.SystemColors.InactiveCaptionText
        Me.MonthView1.Name = "MonthView1"
        Me.MonthView1.SelectionMode = System.Windows.Forms.Calendar.MonthView.MonthViewSelection.Days
        Me.MonthView1.Size = New System.Drawing.Size(220, 130)
        Me.MonthView1.TabIndex = 0
        Me.MonthView1.Text = "MonthView1"
        Me.MonthView1.TodayBorderColor = System.Drawing.Color.Maroon
        '
        'Calendar1
        '
        Me.Calendar1.AllowNew = False
        Me.Calendar1.calendarView = 1
        Me.Calendar1.Controls.Add(Me.HScrollBar1)
        Me.Calendar1.Controls.Add(Me.VScrollBar1)
        Me.Calendar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Calendar1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        CalendarHighlightRange1.DayOfWeek = System.DayOfWeek.Monday
        CalendarHighlightRange1.EndTime = System.TimeSpan.Parse("00:00:00")
        CalendarHighlightRange1.StartTime = System.TimeSpan.Parse("00:00:00")
        Me.Calendar1.HighlightRanges = New System.Windows.Forms.Calendar.CalendarHighlightRange() {CalendarHighlightRange1}
        Me.Calendar1.lastLoc = New System.Drawing.Point(0, 0)
        Me.Calendar1.Location = New System.Drawing.Point(0, 22)
        Me.Calendar1.Name = "Calendar1"
        Me.Calendar1.prepList = Nothing
        Me.Calendar1.prepListFull = Nothing
        Me.Calendar1.prepsInView = 1
        Me.Calendar1.scrollEnd = 0
        Me.Calendar1.scrollStart = 0
        Me.Calendar1.SelectedElementHeader = Nothing
        Me.Calendar1.Size = New System.Drawing.Size(683, 449)
        Me.Calendar1.TabIndex = 0
        Me.Calendar1.Text = "Calendar1"
        Me.Calendar1.TimeScale = System.Windows.Forms.Calendar.CalendarTimeScale.QuarterHour
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HScrollBar1.Location = New System.Drawing.Point(0, 432)
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(666, 17)
        Me.HScrollBar1.TabIndex = 1
        Me.HScrollBar1.Visible = False
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VScrollBar1.Location = New System.Drawing.Point(666, 0)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(17, 449)
        Me.VScrollBar1.TabIndex = 0
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.ClientSize = New System.Drawing.Size(926, 525)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(558, 314)
        Me.Name = "Form1"
        Me.Text = "MibeRex"
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.GrpViewOptions.ResumeLayout(False)
        Me.GrpViewOptions.PerformLayout()
        Me.ToolStripViewOpt.ResumeLayout(False)
        Me.ToolStripViewOpt.PerformLayout()
        Me.DTPPanel.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Calendar1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Calendar1 As System.Windows.Forms.Calendar.Calendar
    Friend WithEvents MonthView1 As System.Windows.Forms.Calendar.MonthView
    Friend WithEvents FileSystemWatcher1 As System.IO.FileSystemWatcher
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GrpViewOptions As System.Windows.Forms.GroupBox
    Friend WithEvents ToolStripViewOpt As System.Windows.Forms.ToolStrip
    Friend WithEvents DailyViewTS As System.Windows.Forms.ToolStripButton
    Friend WithEvents WeeklyViewTS As System.Windows.Forms.ToolStripButton
    Friend WithEvents MonthlyViewTS As System.Windows.Forms.ToolStripButton
    Friend WithEvents PreparerView As System.Windows.Forms.ToolStripButton
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents PrepsLB As System.Windows.Forms.CheckedListBox
    Friend WithEvents CollapseBTN As System.Windows.Forms.Button
    Friend WithEvents SelectedPrepCMB As System.Windows.Forms.ComboBox
    Friend WithEvents lblPrepLB As System.Windows.Forms.Label
    Friend WithEvents lblPrepCMB As System.Windows.Forms.Label
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents NewApptBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents SearchBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrintBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents ReportsBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExportBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents SetupBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents HelpBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExitBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents PushPullBTN As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents PullApptsBTN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendApptsBTN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveImportedBTN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BatchBTN As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents GenerateBatchAppointmentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoBatchGeneratedAppointmentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HScrollBar1 As Windows.Forms.HScrollBar
    Friend WithEvents CheckBoxAll As Windows.Forms.CheckBox
    Friend WithEvents Panel3 As Windows.Forms.Panel
    Friend WithEvents Panel4 As Windows.Forms.Panel
    Friend WithEvents Panel5 As Windows.Forms.Panel
    Friend WithEvents FileWatcherPauseBW As System.ComponentModel.BackgroundWorker
    Friend WithEvents ItemToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents TopDTP As System.Windows.Forms.DateTimePicker
    Friend WithEvents DTPPanel As System.Windows.Forms.Panel
    Friend WithEvents ShutdownWorker As System.ComponentModel.BackgroundWorker
End Class
