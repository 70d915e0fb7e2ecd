<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OComPP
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OComPP))
        Dim CalendarHighlightRange1 As OComCal.CalendarHighlightRange = New OComCal.CalendarHighlightRange()
        Dim CalendarHighlightRange2 As OComCal.CalendarHighlightRange = New OComCal.CalendarHighlightRange()
        Dim CalendarHighlightRange3 As OComCal.CalendarHighlightRange = New OComCal.CalendarHighlightRange()
        Dim CalendarHighlightRange4 As OComCal.CalendarHighlightRange = New OComCal.CalendarHighlightRange()
        Dim CalendarHighlightRange5 As OComCal.CalendarHighlightRange = New OComCal.CalendarHighlightRange()
        Me.FileSystemWatcher1 = New System.IO.FileSystemWatcher()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.PushPullBTN = New System.Windows.Forms.ToolStripDropDownButton()
        Me.PullApptsBTN = New System.Windows.Forms.ToolStripMenuItem()
        Me.SendApptsBTN = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveImportedBTN = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitBTN = New System.Windows.Forms.ToolStripButton()
        Me.Calendar1 = New OComCal.Calendar()
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'FileSystemWatcher1
        '
        Me.FileSystemWatcher1.EnableRaisingEvents = True
        Me.FileSystemWatcher1.NotifyFilter = System.IO.NotifyFilters.LastWrite
        Me.FileSystemWatcher1.SynchronizingObject = Me
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Calendar1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 39)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(189, 38)
        Me.Panel1.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PushPullBTN, Me.ExitBTN})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStrip1.Size = New System.Drawing.Size(189, 39)
        Me.ToolStrip1.TabIndex = 8
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'PushPullBTN
        '
        Me.PushPullBTN.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PushPullBTN.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PullApptsBTN, Me.SendApptsBTN, Me.RemoveImportedBTN})
        Me.PushPullBTN.Image = CType(resources.GetObject("PushPullBTN.Image"), System.Drawing.Image)
        Me.PushPullBTN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PushPullBTN.Name = "PushPullBTN"
        Me.PushPullBTN.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.PushPullBTN.Size = New System.Drawing.Size(55, 36)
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
        'ExitBTN
        '
        Me.ExitBTN.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExitBTN.Image = CType(resources.GetObject("ExitBTN.Image"), System.Drawing.Image)
        Me.ExitBTN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExitBTN.Name = "ExitBTN"
        Me.ExitBTN.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.ExitBTN.Size = New System.Drawing.Size(46, 36)
        Me.ExitBTN.Text = "Exit"
        Me.ExitBTN.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ExitBTN.ToolTipText = "Close the appointment scheduler [ESC]"
        '
        'Calendar1
        '
        Me.Calendar1.calendarView = 1
        Me.Calendar1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        CalendarHighlightRange1.DayOfWeek = System.DayOfWeek.Monday
        CalendarHighlightRange1.EndTime = System.TimeSpan.Parse("17:00:00")
        CalendarHighlightRange1.StartTime = System.TimeSpan.Parse("08:00:00")
        CalendarHighlightRange2.DayOfWeek = System.DayOfWeek.Tuesday
        CalendarHighlightRange2.EndTime = System.TimeSpan.Parse("17:00:00")
        CalendarHighlightRange2.StartTime = System.TimeSpan.Parse("08:00:00")
        CalendarHighlightRange3.DayOfWeek = System.DayOfWeek.Wednesday
        CalendarHighlightRange3.EndTime = System.TimeSpan.Parse("17:00:00")
        CalendarHighlightRange3.StartTime = System.TimeSpan.Parse("08:00:00")
        CalendarHighlightRange4.DayOfWeek = System.DayOfWeek.Thursday
        CalendarHighlightRange4.EndTime = System.TimeSpan.Parse("17:00:00")
        CalendarHighlightRange4.StartTime = System.TimeSpan.Parse("08:00:00")
        CalendarHighlightRange5.DayOfWeek = System.DayOfWeek.Friday
        CalendarHighlightRange5.EndTime = System.TimeSpan.Parse("17:00:00")
        CalendarHighlightRange5.StartTime = System.TimeSpan.Parse("08:00:00")
        Me.Calendar1.HighlightRanges = New OComCal.CalendarHighlightRange() {CalendarHighlightRange1, CalendarHighlightRange2, CalendarHighlightRange3, CalendarHighlightRange4, CalendarHighlightRange5}
        Me.Calendar1.Location = New System.Drawing.Point(3, 3)
        Me.Calendar1.Name = "Calendar1"
        Me.Calendar1.prepList = Nothing
        Me.Calendar1.prepListFull = Nothing
        Me.Calendar1.prepsInView = 1
        Me.Calendar1.scrollEnd = 0
        Me.Calendar1.scrollStart = 0
        Me.Calendar1.SelectedElementHeader = Nothing
        Me.Calendar1.Size = New System.Drawing.Size(75, 23)
        Me.Calendar1.TabIndex = 0
        Me.Calendar1.Text = "Calendar1"
        '
        'OComPP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.ClientSize = New System.Drawing.Size(189, 77)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.KeyPreview = True
        Me.Name = "OComPP"
        Me.Text = "OComPP"
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FileSystemWatcher1 As System.IO.FileSystemWatcher
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ExitBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents PushPullBTN As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents PullApptsBTN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendApptsBTN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveImportedBTN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Calendar1 As OComCal.Calendar
End Class
