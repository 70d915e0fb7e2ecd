<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFindAvailableAppt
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
        Me.EndDateDTP = New System.Windows.Forms.DateTimePicker()
        Me.BeginDateDTP = New System.Windows.Forms.DateTimePicker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PrepsLB = New System.Windows.Forms.ListBox()
        Me.lblPreparers = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cbDay = New System.Windows.Forms.ComboBox()
        Me.ckDay = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbOut1 = New System.Windows.Forms.ComboBox()
        Me.cbIn1 = New System.Windows.Forms.ComboBox()
        Me.lvwItemsFound = New System.Windows.Forms.ListView()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.btnFind = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lblPrep = New System.Windows.Forms.Label()
        Me.btnExitQuickView = New System.Windows.Forms.Button()
        Me.btnOkQuickList = New System.Windows.Forms.Button()
        Me.lblQuickFindPrep = New System.Windows.Forms.Label()
        Me.lvQuickView = New System.Windows.Forms.ListView()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'EndDateDTP
        '
        Me.EndDateDTP.Location = New System.Drawing.Point(327, 67)
        Me.EndDateDTP.Name = "EndDateDTP"
        Me.EndDateDTP.Size = New System.Drawing.Size(188, 20)
        Me.EndDateDTP.TabIndex = 35
        '
        'BeginDateDTP
        '
        Me.BeginDateDTP.Location = New System.Drawing.Point(327, 26)
        Me.BeginDateDTP.Name = "BeginDateDTP"
        Me.BeginDateDTP.Size = New System.Drawing.Size(188, 20)
        Me.BeginDateDTP.TabIndex = 34
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(258, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 13)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "Begin Date:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(266, 73)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 38
        Me.Label1.Text = "End Date:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PrepsLB)
        Me.GroupBox1.Controls.Add(Me.lblPreparers)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.BeginDateDTP)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.EndDateDTP)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(534, 133)
        Me.GroupBox1.TabIndex = 39
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Required Search Options"
        '
        'PrepsLB
        '
        Me.PrepsLB.FormattingEnabled = True
        Me.PrepsLB.Location = New System.Drawing.Point(69, 19)
        Me.PrepsLB.Name = "PrepsLB"
        Me.PrepsLB.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.PrepsLB.Size = New System.Drawing.Size(141, 108)
        Me.PrepsLB.TabIndex = 39
        '
        'lblPreparers
        '
        Me.lblPreparers.AutoSize = True
        Me.lblPreparers.Location = New System.Drawing.Point(11, 19)
        Me.lblPreparers.Name = "lblPreparers"
        Me.lblPreparers.Size = New System.Drawing.Size(52, 13)
        Me.lblPreparers.TabIndex = 40
        Me.lblPreparers.Text = "Preparers"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbDay)
        Me.GroupBox2.Controls.Add(Me.ckDay)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.cbOut1)
        Me.GroupBox2.Controls.Add(Me.cbIn1)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 145)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(533, 48)
        Me.GroupBox2.TabIndex = 40
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Optional Search Options"
        '
        'cbDay
        '
        Me.cbDay.FormattingEnabled = True
        Me.cbDay.Items.AddRange(New Object() {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday"})
        Me.cbDay.Location = New System.Drawing.Point(109, 20)
        Me.cbDay.Name = "cbDay"
        Me.cbDay.Size = New System.Drawing.Size(91, 21)
        Me.cbDay.TabIndex = 46
        '
        'ckDay
        '
        Me.ckDay.AutoSize = True
        Me.ckDay.Location = New System.Drawing.Point(15, 23)
        Me.ckDay.Name = "ckDay"
        Me.ckDay.Size = New System.Drawing.Size(86, 17)
        Me.ckDay.TabIndex = 45
        Me.ckDay.Text = "Specify Day:"
        Me.ckDay.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(403, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(23, 13)
        Me.Label5.TabIndex = 44
        Me.Label5.Text = "To:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(278, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(33, 13)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "From:"
        '
        'cbOut1
        '
        Me.cbOut1.FormattingEnabled = True
        Me.cbOut1.Location = New System.Drawing.Point(432, 21)
        Me.cbOut1.Name = "cbOut1"
        Me.cbOut1.Size = New System.Drawing.Size(82, 21)
        Me.cbOut1.TabIndex = 42
        '
        'cbIn1
        '
        Me.cbIn1.FormattingEnabled = True
        Me.cbIn1.Location = New System.Drawing.Point(317, 20)
        Me.cbIn1.Name = "cbIn1"
        Me.cbIn1.Size = New System.Drawing.Size(82, 21)
        Me.cbIn1.TabIndex = 41
        '
        'lvwItemsFound
        '
        Me.lvwItemsFound.AllowColumnReorder = True
        Me.lvwItemsFound.FullRowSelect = True
        Me.lvwItemsFound.GridLines = True
        Me.lvwItemsFound.LabelEdit = True
        Me.lvwItemsFound.Location = New System.Drawing.Point(9, 199)
        Me.lvwItemsFound.MultiSelect = False
        Me.lvwItemsFound.Name = "lvwItemsFound"
        Me.lvwItemsFound.Size = New System.Drawing.Size(533, 255)
        Me.lvwItemsFound.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwItemsFound.TabIndex = 41
        Me.lvwItemsFound.UseCompatibleStateImageBehavior = False
        Me.lvwItemsFound.View = System.Windows.Forms.View.Details
        '
        'btnSelect
        '
        Me.btnSelect.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnSelect.Location = New System.Drawing.Point(305, 460)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(75, 23)
        Me.btnSelect.TabIndex = 42
        Me.btnSelect.Text = "&Select"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'btnFind
        '
        Me.btnFind.Location = New System.Drawing.Point(386, 460)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(75, 23)
        Me.btnFind.TabIndex = 43
        Me.btnFind.Text = "&Find"
        Me.btnFind.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.Location = New System.Drawing.Point(467, 460)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(75, 23)
        Me.btnExit.TabIndex = 44
        Me.btnExit.Text = "&Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(556, 515)
        Me.TabControl1.TabIndex = 46
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.btnExit)
        Me.TabPage1.Controls.Add(Me.btnFind)
        Me.TabPage1.Controls.Add(Me.lvwItemsFound)
        Me.TabPage1.Controls.Add(Me.btnSelect)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(548, 489)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Detailed Search Filters"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage2.Controls.Add(Me.lblPrep)
        Me.TabPage2.Controls.Add(Me.btnExitQuickView)
        Me.TabPage2.Controls.Add(Me.btnOkQuickList)
        Me.TabPage2.Controls.Add(Me.lblQuickFindPrep)
        Me.TabPage2.Controls.Add(Me.lvQuickView)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(548, 489)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Quick List (Next Available for 'logged in' Preparer)"
        '
        'lblPrep
        '
        Me.lblPrep.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrep.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblPrep.Location = New System.Drawing.Point(338, 17)
        Me.lblPrep.Name = "lblPrep"
        Me.lblPrep.Size = New System.Drawing.Size(64, 13)
        Me.lblPrep.TabIndex = 47
        Me.lblPrep.Text = " Preparer" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.lblPrep.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnExitQuickView
        '
        Me.btnExitQuickView.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExitQuickView.Location = New System.Drawing.Point(467, 460)
        Me.btnExitQuickView.Name = "btnExitQuickView"
        Me.btnExitQuickView.Size = New System.Drawing.Size(75, 23)
        Me.btnExitQuickView.TabIndex = 46
        Me.btnExitQuickView.Text = "&Exit"
        Me.btnExitQuickView.UseVisualStyleBackColor = True
        '
        'btnOkQuickList
        '
        Me.btnOkQuickList.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOkQuickList.Location = New System.Drawing.Point(386, 460)
        Me.btnOkQuickList.Name = "btnOkQuickList"
        Me.btnOkQuickList.Size = New System.Drawing.Size(75, 23)
        Me.btnOkQuickList.TabIndex = 45
        Me.btnOkQuickList.Text = "&Select"
        Me.btnOkQuickList.UseVisualStyleBackColor = True
        '
        'lblQuickFindPrep
        '
        Me.lblQuickFindPrep.AutoSize = True
        Me.lblQuickFindPrep.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQuickFindPrep.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblQuickFindPrep.Location = New System.Drawing.Point(88, 17)
        Me.lblQuickFindPrep.Name = "lblQuickFindPrep"
        Me.lblQuickFindPrep.Size = New System.Drawing.Size(244, 13)
        Me.lblQuickFindPrep.TabIndex = 43
        Me.lblQuickFindPrep.Text = "Next Available Appointments for Preparer:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.lblQuickFindPrep.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lvQuickView
        '
        Me.lvQuickView.AllowColumnReorder = True
        Me.lvQuickView.FullRowSelect = True
        Me.lvQuickView.GridLines = True
        Me.lvQuickView.LabelEdit = True
        Me.lvQuickView.Location = New System.Drawing.Point(6, 43)
        Me.lvQuickView.MultiSelect = False
        Me.lvQuickView.Name = "lvQuickView"
        Me.lvQuickView.Size = New System.Drawing.Size(536, 411)
        Me.lvQuickView.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvQuickView.TabIndex = 42
        Me.lvQuickView.UseCompatibleStateImageBehavior = False
        Me.lvQuickView.View = System.Windows.Forms.View.Details
        '
        'FrmFindAvailableAppt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(573, 530)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFindAvailableAppt"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MibeRex - Find Next Appointment"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EndDateDTP As System.Windows.Forms.DateTimePicker
    Friend WithEvents BeginDateDTP As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbOut1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbIn1 As System.Windows.Forms.ComboBox
    Friend WithEvents lvwItemsFound As System.Windows.Forms.ListView
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents btnFind As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents lvQuickView As System.Windows.Forms.ListView
    Friend WithEvents lblQuickFindPrep As System.Windows.Forms.Label
    Friend WithEvents btnExitQuickView As System.Windows.Forms.Button
    Friend WithEvents btnOkQuickList As System.Windows.Forms.Button
    Friend WithEvents lblPrep As System.Windows.Forms.Label
    Friend WithEvents ckDay As System.Windows.Forms.CheckBox
    Friend WithEvents cbDay As System.Windows.Forms.ComboBox
    Friend WithEvents PrepsLB As System.Windows.Forms.ListBox
    Friend WithEvents lblPreparers As System.Windows.Forms.Label
    Private ToolTip1 As ToolTip = New ToolTip()
End Class
