<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmScheduleSetup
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
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.btnClear = New System.Windows.Forms.Button
        Me.Label23 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CheckBoxAllDaysStandard = New System.Windows.Forms.CheckBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.btnStandard = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.cbOut4Stand = New System.Windows.Forms.ComboBox
        Me.cbIn4Stand = New System.Windows.Forms.ComboBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.cbOut3Stand = New System.Windows.Forms.ComboBox
        Me.cbIn3Stand = New System.Windows.Forms.ComboBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.cbOut2Stand = New System.Windows.Forms.ComboBox
        Me.cbIn2Stand = New System.Windows.Forms.ComboBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.cbOut1Stand = New System.Windows.Forms.ComboBox
        Me.cbIn1Stand = New System.Windows.Forms.ComboBox
        Me.chkSundayStand = New System.Windows.Forms.CheckBox
        Me.chkSaturdayStand = New System.Windows.Forms.CheckBox
        Me.chkFridayStand = New System.Windows.Forms.CheckBox
        Me.chkThursdayStand = New System.Windows.Forms.CheckBox
        Me.chkWednesdayStand = New System.Windows.Forms.CheckBox
        Me.chkTuesdayStand = New System.Windows.Forms.CheckBox
        Me.chkMondayStand = New System.Windows.Forms.CheckBox
        Me.dgPrepStandard = New System.Windows.Forms.DataGridView
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.DeleteBTN = New System.Windows.Forms.Button
        Me.AddBTN = New System.Windows.Forms.Button
        Me.Label24 = New System.Windows.Forms.Label
        Me.dgPrepDetail = New System.Windows.Forms.DataGridView
        Me.grpDaysAvail = New System.Windows.Forms.GroupBox
        Me.CheckBoxAllDaysDetail = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnDetail = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.cbOut4 = New System.Windows.Forms.ComboBox
        Me.cbIn4 = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.cbOut3 = New System.Windows.Forms.ComboBox
        Me.cbIn3 = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.cbOut2 = New System.Windows.Forms.ComboBox
        Me.cbIn2 = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.cbOut1 = New System.Windows.Forms.ComboBox
        Me.cbIn1 = New System.Windows.Forms.ComboBox
        Me.EndDateDTP = New System.Windows.Forms.DateTimePicker
        Me.BeginDateDTP = New System.Windows.Forms.DateTimePicker
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkSunday = New System.Windows.Forms.CheckBox
        Me.chkSaturday = New System.Windows.Forms.CheckBox
        Me.chkfriday = New System.Windows.Forms.CheckBox
        Me.chkThursday = New System.Windows.Forms.CheckBox
        Me.chkWednesday = New System.Windows.Forms.CheckBox
        Me.chkTuesday = New System.Windows.Forms.CheckBox
        Me.chkMonday = New System.Windows.Forms.CheckBox
        Me.CancelBTN = New System.Windows.Forms.Button
        Me.OkBTN = New System.Windows.Forms.Button
        Me.cbPrep = New System.Windows.Forms.ComboBox
        Me.lblPreparer = New System.Windows.Forms.Label
        Me.lblPrepSelected = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.rbSaveForThisPreparer = New System.Windows.Forms.RadioButton
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Label21 = New System.Windows.Forms.Label
        Me.rbSaveAllPreparers = New System.Windows.Forms.RadioButton
        Me.rbAllPreparersWOScheds = New System.Windows.Forms.RadioButton
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgPrepStandard, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.dgPrepDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDaysAvail.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(0, 63)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(789, 394)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnClear)
        Me.TabPage1.Controls.Add(Me.Label23)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.dgPrepStandard)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(781, 368)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Standard Schedule"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(17, 333)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(95, 26)
        Me.btnClear.TabIndex = 34
        Me.btnClear.Text = "Clear Schedules"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label23.Location = New System.Drawing.Point(312, 131)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(140, 16)
        Me.Label23.TabIndex = 30
        Me.Label23.Text = "Standard Schedule"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBoxAllDaysStandard)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.btnStandard)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.cbOut4Stand)
        Me.GroupBox1.Controls.Add(Me.cbIn4Stand)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.cbOut3Stand)
        Me.GroupBox1.Controls.Add(Me.cbIn3Stand)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.cbOut2Stand)
        Me.GroupBox1.Controls.Add(Me.cbIn2Stand)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.cbOut1Stand)
        Me.GroupBox1.Controls.Add(Me.cbIn1Stand)
        Me.GroupBox1.Controls.Add(Me.chkSundayStand)
        Me.GroupBox1.Controls.Add(Me.chkSaturdayStand)
        Me.GroupBox1.Controls.Add(Me.chkFridayStand)
        Me.GroupBox1.Controls.Add(Me.chkThursdayStand)
        Me.GroupBox1.Controls.Add(Me.chkWednesdayStand)
        Me.GroupBox1.Controls.Add(Me.chkTuesdayStand)
        Me.GroupBox1.Controls.Add(Me.chkMondayStand)
        Me.GroupBox1.Location = New System.Drawing.Point(17, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(745, 122)
        Me.GroupBox1.TabIndex = 29
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Set up Times"
        '
        'CheckBoxAllDaysStandard
        '
        Me.CheckBoxAllDaysStandard.AutoSize = True
        Me.CheckBoxAllDaysStandard.Location = New System.Drawing.Point(15, 19)
        Me.CheckBoxAllDaysStandard.Name = "CheckBoxAllDaysStandard"
        Me.CheckBoxAllDaysStandard.Size = New System.Drawing.Size(98, 17)
        Me.CheckBoxAllDaysStandard.TabIndex = 35
        Me.CheckBoxAllDaysStandard.Text = "Check All Days"
        Me.CheckBoxAllDaysStandard.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(12, 43)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(71, 13)
        Me.Label13.TabIndex = 50
        Me.Label13.Text = "Select day(s):"
        '
        'btnStandard
        '
        Me.btnStandard.Location = New System.Drawing.Point(591, 81)
        Me.btnStandard.Name = "btnStandard"
        Me.btnStandard.Size = New System.Drawing.Size(121, 26)
        Me.btnStandard.TabIndex = 47
        Me.btnStandard.Text = "Apply"
        Me.btnStandard.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label3.Location = New System.Drawing.Point(435, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(31, 13)
        Me.Label3.TabIndex = 45
        Me.Label3.Text = "In (4)"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label14.Location = New System.Drawing.Point(511, 70)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(39, 13)
        Me.Label14.TabIndex = 44
        Me.Label14.Text = "Out (4)"
        '
        'cbOut4Stand
        '
        Me.cbOut4Stand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOut4Stand.FormattingEnabled = True
        Me.cbOut4Stand.Location = New System.Drawing.Point(505, 86)
        Me.cbOut4Stand.Name = "cbOut4Stand"
        Me.cbOut4Stand.Size = New System.Drawing.Size(70, 21)
        Me.cbOut4Stand.TabIndex = 43
        '
        'cbIn4Stand
        '
        Me.cbIn4Stand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbIn4Stand.FormattingEnabled = True
        Me.cbIn4Stand.Location = New System.Drawing.Point(435, 86)
        Me.cbIn4Stand.Name = "cbIn4Stand"
        Me.cbIn4Stand.Size = New System.Drawing.Size(70, 21)
        Me.cbIn4Stand.TabIndex = 42
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label15.Location = New System.Drawing.Point(365, 70)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(39, 13)
        Me.Label15.TabIndex = 41
        Me.Label15.Text = "Out (3)"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label16.Location = New System.Drawing.Point(295, 70)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(31, 13)
        Me.Label16.TabIndex = 40
        Me.Label16.Text = "In (3)"
        '
        'cbOut3Stand
        '
        Me.cbOut3Stand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOut3Stand.FormattingEnabled = True
        Me.cbOut3Stand.Location = New System.Drawing.Point(365, 86)
        Me.cbOut3Stand.Name = "cbOut3Stand"
        Me.cbOut3Stand.Size = New System.Drawing.Size(70, 21)
        Me.cbOut3Stand.TabIndex = 39
        '
        'cbIn3Stand
        '
        Me.cbIn3Stand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbIn3Stand.FormattingEnabled = True
        Me.cbIn3Stand.Location = New System.Drawing.Point(295, 86)
        Me.cbIn3Stand.Name = "cbIn3Stand"
        Me.cbIn3Stand.Size = New System.Drawing.Size(70, 21)
        Me.cbIn3Stand.TabIndex = 38
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label17.Location = New System.Drawing.Point(225, 70)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(39, 13)
        Me.Label17.TabIndex = 37
        Me.Label17.Text = "Out (2)"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label18.Location = New System.Drawing.Point(155, 70)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(31, 13)
        Me.Label18.TabIndex = 36
        Me.Label18.Text = "In (2)"
        '
        'cbOut2Stand
        '
        Me.cbOut2Stand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOut2Stand.FormattingEnabled = True
        Me.cbOut2Stand.Location = New System.Drawing.Point(225, 86)
        Me.cbOut2Stand.Name = "cbOut2Stand"
        Me.cbOut2Stand.Size = New System.Drawing.Size(70, 21)
        Me.cbOut2Stand.TabIndex = 35
        '
        'cbIn2Stand
        '
        Me.cbIn2Stand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbIn2Stand.FormattingEnabled = True
        Me.cbIn2Stand.Location = New System.Drawing.Point(155, 86)
        Me.cbIn2Stand.Name = "cbIn2Stand"
        Me.cbIn2Stand.Size = New System.Drawing.Size(70, 21)
        Me.cbIn2Stand.TabIndex = 34
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label19.Location = New System.Drawing.Point(85, 70)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(39, 13)
        Me.Label19.TabIndex = 33
        Me.Label19.Text = "Out (1)"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label20.Location = New System.Drawing.Point(15, 70)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(31, 13)
        Me.Label20.TabIndex = 32
        Me.Label20.Text = "In (1)"
        '
        'cbOut1Stand
        '
        Me.cbOut1Stand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOut1Stand.FormattingEnabled = True
        Me.cbOut1Stand.Location = New System.Drawing.Point(85, 86)
        Me.cbOut1Stand.Name = "cbOut1Stand"
        Me.cbOut1Stand.Size = New System.Drawing.Size(70, 21)
        Me.cbOut1Stand.TabIndex = 31
        '
        'cbIn1Stand
        '
        Me.cbIn1Stand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbIn1Stand.FormattingEnabled = True
        Me.cbIn1Stand.Location = New System.Drawing.Point(15, 86)
        Me.cbIn1Stand.Name = "cbIn1Stand"
        Me.cbIn1Stand.Size = New System.Drawing.Size(70, 21)
        Me.cbIn1Stand.TabIndex = 30
        '
        'chkSundayStand
        '
        Me.chkSundayStand.AutoSize = True
        Me.chkSundayStand.Location = New System.Drawing.Point(576, 42)
        Me.chkSundayStand.Name = "chkSundayStand"
        Me.chkSundayStand.Size = New System.Drawing.Size(62, 17)
        Me.chkSundayStand.TabIndex = 7
        Me.chkSundayStand.Text = "Sunday"
        Me.chkSundayStand.UseVisualStyleBackColor = True
        '
        'chkSaturdayStand
        '
        Me.chkSaturdayStand.AutoSize = True
        Me.chkSaturdayStand.Location = New System.Drawing.Point(494, 42)
        Me.chkSaturdayStand.Name = "chkSaturdayStand"
        Me.chkSaturdayStand.Size = New System.Drawing.Size(68, 17)
        Me.chkSaturdayStand.TabIndex = 6
        Me.chkSaturdayStand.Text = "Saturday"
        Me.chkSaturdayStand.UseVisualStyleBackColor = True
        '
        'chkFridayStand
        '
        Me.chkFridayStand.AutoSize = True
        Me.chkFridayStand.Location = New System.Drawing.Point(426, 42)
        Me.chkFridayStand.Name = "chkFridayStand"
        Me.chkFridayStand.Size = New System.Drawing.Size(54, 17)
        Me.chkFridayStand.TabIndex = 5
        Me.chkFridayStand.Text = "Friday"
        Me.chkFridayStand.UseVisualStyleBackColor = True
        '
        'chkThursdayStand
        '
        Me.chkThursdayStand.AutoSize = True
        Me.chkThursdayStand.Location = New System.Drawing.Point(342, 42)
        Me.chkThursdayStand.Name = "chkThursdayStand"
        Me.chkThursdayStand.Size = New System.Drawing.Size(70, 17)
        Me.chkThursdayStand.TabIndex = 4
        Me.chkThursdayStand.Text = "Thursday"
        Me.chkThursdayStand.UseVisualStyleBackColor = True
        '
        'chkWednesdayStand
        '
        Me.chkWednesdayStand.AutoSize = True
        Me.chkWednesdayStand.Location = New System.Drawing.Point(245, 42)
        Me.chkWednesdayStand.Name = "chkWednesdayStand"
        Me.chkWednesdayStand.Size = New System.Drawing.Size(83, 17)
        Me.chkWednesdayStand.TabIndex = 3
        Me.chkWednesdayStand.Text = "Wednesday"
        Me.chkWednesdayStand.UseVisualStyleBackColor = True
        '
        'chkTuesdayStand
        '
        Me.chkTuesdayStand.AutoSize = True
        Me.chkTuesdayStand.Location = New System.Drawing.Point(164, 42)
        Me.chkTuesdayStand.Name = "chkTuesdayStand"
        Me.chkTuesdayStand.Size = New System.Drawing.Size(67, 17)
        Me.chkTuesdayStand.TabIndex = 2
        Me.chkTuesdayStand.Text = "Tuesday"
        Me.chkTuesdayStand.UseVisualStyleBackColor = True
        '
        'chkMondayStand
        '
        Me.chkMondayStand.AutoSize = True
        Me.chkMondayStand.Location = New System.Drawing.Point(86, 42)
        Me.chkMondayStand.Name = "chkMondayStand"
        Me.chkMondayStand.Size = New System.Drawing.Size(64, 17)
        Me.chkMondayStand.TabIndex = 1
        Me.chkMondayStand.Text = "Monday"
        Me.chkMondayStand.UseVisualStyleBackColor = True
        '
        'dgPrepStandard
        '
        Me.dgPrepStandard.AllowUserToAddRows = False
        Me.dgPrepStandard.AllowUserToResizeColumns = False
        Me.dgPrepStandard.AllowUserToResizeRows = False
        Me.dgPrepStandard.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgPrepStandard.Location = New System.Drawing.Point(17, 150)
        Me.dgPrepStandard.MultiSelect = False
        Me.dgPrepStandard.Name = "dgPrepStandard"
        Me.dgPrepStandard.Size = New System.Drawing.Size(745, 177)
        Me.dgPrepStandard.TabIndex = 6
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.DeleteBTN)
        Me.TabPage2.Controls.Add(Me.AddBTN)
        Me.TabPage2.Controls.Add(Me.Label24)
        Me.TabPage2.Controls.Add(Me.dgPrepDetail)
        Me.TabPage2.Controls.Add(Me.grpDaysAvail)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(781, 368)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Detail Schedule"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'DeleteBTN
        '
        Me.DeleteBTN.Location = New System.Drawing.Point(96, 342)
        Me.DeleteBTN.Name = "DeleteBTN"
        Me.DeleteBTN.Size = New System.Drawing.Size(75, 23)
        Me.DeleteBTN.TabIndex = 33
        Me.DeleteBTN.Text = "&Delete"
        Me.DeleteBTN.UseVisualStyleBackColor = True
        '
        'AddBTN
        '
        Me.AddBTN.Location = New System.Drawing.Point(15, 342)
        Me.AddBTN.Name = "AddBTN"
        Me.AddBTN.Size = New System.Drawing.Size(75, 23)
        Me.AddBTN.TabIndex = 32
        Me.AddBTN.Text = "&Add"
        Me.AddBTN.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label24.Location = New System.Drawing.Point(312, 162)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(118, 16)
        Me.Label24.TabIndex = 31
        Me.Label24.Text = "Detail Schedule"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'dgPrepDetail
        '
        Me.dgPrepDetail.AllowUserToAddRows = False
        Me.dgPrepDetail.AllowUserToDeleteRows = False
        Me.dgPrepDetail.AllowUserToResizeColumns = False
        Me.dgPrepDetail.AllowUserToResizeRows = False
        Me.dgPrepDetail.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgPrepDetail.Location = New System.Drawing.Point(15, 181)
        Me.dgPrepDetail.Name = "dgPrepDetail"
        Me.dgPrepDetail.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgPrepDetail.Size = New System.Drawing.Size(745, 155)
        Me.dgPrepDetail.TabIndex = 30
        '
        'grpDaysAvail
        '
        Me.grpDaysAvail.Controls.Add(Me.CheckBoxAllDaysDetail)
        Me.grpDaysAvail.Controls.Add(Me.Label2)
        Me.grpDaysAvail.Controls.Add(Me.btnDetail)
        Me.grpDaysAvail.Controls.Add(Me.Label12)
        Me.grpDaysAvail.Controls.Add(Me.Label11)
        Me.grpDaysAvail.Controls.Add(Me.cbOut4)
        Me.grpDaysAvail.Controls.Add(Me.cbIn4)
        Me.grpDaysAvail.Controls.Add(Me.Label9)
        Me.grpDaysAvail.Controls.Add(Me.Label10)
        Me.grpDaysAvail.Controls.Add(Me.cbOut3)
        Me.grpDaysAvail.Controls.Add(Me.cbIn3)
        Me.grpDaysAvail.Controls.Add(Me.Label7)
        Me.grpDaysAvail.Controls.Add(Me.Label8)
        Me.grpDaysAvail.Controls.Add(Me.cbOut2)
        Me.grpDaysAvail.Controls.Add(Me.cbIn2)
        Me.grpDaysAvail.Controls.Add(Me.Label6)
        Me.grpDaysAvail.Controls.Add(Me.Label5)
        Me.grpDaysAvail.Controls.Add(Me.cbOut1)
        Me.grpDaysAvail.Controls.Add(Me.cbIn1)
        Me.grpDaysAvail.Controls.Add(Me.EndDateDTP)
        Me.grpDaysAvail.Controls.Add(Me.BeginDateDTP)
        Me.grpDaysAvail.Controls.Add(Me.Label1)
        Me.grpDaysAvail.Controls.Add(Me.Label4)
        Me.grpDaysAvail.Controls.Add(Me.chkSunday)
        Me.grpDaysAvail.Controls.Add(Me.chkSaturday)
        Me.grpDaysAvail.Controls.Add(Me.chkfriday)
        Me.grpDaysAvail.Controls.Add(Me.chkThursday)
        Me.grpDaysAvail.Controls.Add(Me.chkWednesday)
        Me.grpDaysAvail.Controls.Add(Me.chkTuesday)
        Me.grpDaysAvail.Controls.Add(Me.chkMonday)
        Me.grpDaysAvail.Location = New System.Drawing.Point(15, 6)
        Me.grpDaysAvail.Name = "grpDaysAvail"
        Me.grpDaysAvail.Size = New System.Drawing.Size(745, 153)
        Me.grpDaysAvail.TabIndex = 29
        Me.grpDaysAvail.TabStop = False
        Me.grpDaysAvail.Text = "Set up Times"
        '
        'CheckBoxAllDaysDetail
        '
        Me.CheckBoxAllDaysDetail.AutoSize = True
        Me.CheckBoxAllDaysDetail.Location = New System.Drawing.Point(28, 56)
        Me.CheckBoxAllDaysDetail.Name = "CheckBoxAllDaysDetail"
        Me.CheckBoxAllDaysDetail.Size = New System.Drawing.Size(98, 17)
        Me.CheckBoxAllDaysDetail.TabIndex = 50
        Me.CheckBoxAllDaysDetail.Text = "Check All Days"
        Me.CheckBoxAllDaysDetail.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 79)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 13)
        Me.Label2.TabIndex = 49
        Me.Label2.Text = "Select day(s):"
        '
        'btnDetail
        '
        Me.btnDetail.Location = New System.Drawing.Point(602, 122)
        Me.btnDetail.Name = "btnDetail"
        Me.btnDetail.Size = New System.Drawing.Size(121, 26)
        Me.btnDetail.TabIndex = 48
        Me.btnDetail.Text = "Apply"
        Me.btnDetail.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label12.Location = New System.Drawing.Point(437, 110)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(31, 13)
        Me.Label12.TabIndex = 45
        Me.Label12.Text = "In (4)"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label11.Location = New System.Drawing.Point(507, 110)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(39, 13)
        Me.Label11.TabIndex = 44
        Me.Label11.Text = "Out (4)"
        '
        'cbOut4
        '
        Me.cbOut4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOut4.FormattingEnabled = True
        Me.cbOut4.Location = New System.Drawing.Point(507, 126)
        Me.cbOut4.Name = "cbOut4"
        Me.cbOut4.Size = New System.Drawing.Size(70, 21)
        Me.cbOut4.TabIndex = 43
        '
        'cbIn4
        '
        Me.cbIn4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbIn4.FormattingEnabled = True
        Me.cbIn4.Location = New System.Drawing.Point(437, 126)
        Me.cbIn4.Name = "cbIn4"
        Me.cbIn4.Size = New System.Drawing.Size(70, 21)
        Me.cbIn4.TabIndex = 42
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label9.Location = New System.Drawing.Point(367, 110)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(39, 13)
        Me.Label9.TabIndex = 41
        Me.Label9.Text = "Out (3)"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label10.Location = New System.Drawing.Point(297, 110)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(31, 13)
        Me.Label10.TabIndex = 40
        Me.Label10.Text = "In (3)"
        '
        'cbOut3
        '
        Me.cbOut3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOut3.FormattingEnabled = True
        Me.cbOut3.Location = New System.Drawing.Point(367, 126)
        Me.cbOut3.Name = "cbOut3"
        Me.cbOut3.Size = New System.Drawing.Size(70, 21)
        Me.cbOut3.TabIndex = 39
        '
        'cbIn3
        '
        Me.cbIn3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbIn3.FormattingEnabled = True
        Me.cbIn3.Location = New System.Drawing.Point(297, 126)
        Me.cbIn3.Name = "cbIn3"
        Me.cbIn3.Size = New System.Drawing.Size(70, 21)
        Me.cbIn3.TabIndex = 38
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label7.Location = New System.Drawing.Point(227, 110)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 37
        Me.Label7.Text = "Out (2)"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label8.Location = New System.Drawing.Point(157, 110)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(31, 13)
        Me.Label8.TabIndex = 36
        Me.Label8.Text = "In (2)"
        '
        'cbOut2
        '
        Me.cbOut2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOut2.FormattingEnabled = True
        Me.cbOut2.Location = New System.Drawing.Point(227, 126)
        Me.cbOut2.Name = "cbOut2"
        Me.cbOut2.Size = New System.Drawing.Size(70, 21)
        Me.cbOut2.TabIndex = 35
        '
        'cbIn2
        '
        Me.cbIn2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbIn2.FormattingEnabled = True
        Me.cbIn2.Location = New System.Drawing.Point(157, 126)
        Me.cbIn2.Name = "cbIn2"
        Me.cbIn2.Size = New System.Drawing.Size(70, 21)
        Me.cbIn2.TabIndex = 34
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label6.Location = New System.Drawing.Point(87, 110)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(39, 13)
        Me.Label6.TabIndex = 33
        Me.Label6.Text = "Out (1)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label5.Location = New System.Drawing.Point(17, 110)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(31, 13)
        Me.Label5.TabIndex = 32
        Me.Label5.Text = "In (1)"
        '
        'cbOut1
        '
        Me.cbOut1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOut1.FormattingEnabled = True
        Me.cbOut1.Location = New System.Drawing.Point(87, 126)
        Me.cbOut1.Name = "cbOut1"
        Me.cbOut1.Size = New System.Drawing.Size(70, 21)
        Me.cbOut1.TabIndex = 31
        '
        'cbIn1
        '
        Me.cbIn1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbIn1.FormattingEnabled = True
        Me.cbIn1.Location = New System.Drawing.Point(17, 126)
        Me.cbIn1.Name = "cbIn1"
        Me.cbIn1.Size = New System.Drawing.Size(70, 21)
        Me.cbIn1.TabIndex = 30
        '
        'EndDateDTP
        '
        Me.EndDateDTP.Location = New System.Drawing.Point(383, 24)
        Me.EndDateDTP.Name = "EndDateDTP"
        Me.EndDateDTP.Size = New System.Drawing.Size(188, 20)
        Me.EndDateDTP.TabIndex = 20
        '
        'BeginDateDTP
        '
        Me.BeginDateDTP.Location = New System.Drawing.Point(102, 24)
        Me.BeginDateDTP.Name = "BeginDateDTP"
        Me.BeginDateDTP.Size = New System.Drawing.Size(188, 20)
        Me.BeginDateDTP.TabIndex = 19
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(315, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "End Date:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(26, 26)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 13)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "Begin Date:"
        '
        'chkSunday
        '
        Me.chkSunday.AutoSize = True
        Me.chkSunday.Location = New System.Drawing.Point(602, 79)
        Me.chkSunday.Name = "chkSunday"
        Me.chkSunday.Size = New System.Drawing.Size(62, 17)
        Me.chkSunday.TabIndex = 7
        Me.chkSunday.Text = "Sunday"
        Me.chkSunday.UseVisualStyleBackColor = True
        '
        'chkSaturday
        '
        Me.chkSaturday.AutoSize = True
        Me.chkSaturday.Location = New System.Drawing.Point(520, 79)
        Me.chkSaturday.Name = "chkSaturday"
        Me.chkSaturday.Size = New System.Drawing.Size(68, 17)
        Me.chkSaturday.TabIndex = 6
        Me.chkSaturday.Text = "Saturday"
        Me.chkSaturday.UseVisualStyleBackColor = True
        '
        'chkfriday
        '
        Me.chkfriday.AutoSize = True
        Me.chkfriday.Location = New System.Drawing.Point(452, 79)
        Me.chkfriday.Name = "chkfriday"
        Me.chkfriday.Size = New System.Drawing.Size(54, 17)
        Me.chkfriday.TabIndex = 5
        Me.chkfriday.Text = "Friday"
        Me.chkfriday.UseVisualStyleBackColor = True
        '
        'chkThursday
        '
        Me.chkThursday.AutoSize = True
        Me.chkThursday.Location = New System.Drawing.Point(368, 79)
        Me.chkThursday.Name = "chkThursday"
        Me.chkThursday.Size = New System.Drawing.Size(70, 17)
        Me.chkThursday.TabIndex = 4
        Me.chkThursday.Text = "Thursday"
        Me.chkThursday.UseVisualStyleBackColor = True
        '
        'chkWednesday
        '
        Me.chkWednesday.AutoSize = True
        Me.chkWednesday.Location = New System.Drawing.Point(271, 79)
        Me.chkWednesday.Name = "chkWednesday"
        Me.chkWednesday.Size = New System.Drawing.Size(83, 17)
        Me.chkWednesday.TabIndex = 3
        Me.chkWednesday.Text = "Wednesday"
        Me.chkWednesday.UseVisualStyleBackColor = True
        '
        'chkTuesday
        '
        Me.chkTuesday.AutoSize = True
        Me.chkTuesday.Location = New System.Drawing.Point(190, 79)
        Me.chkTuesday.Name = "chkTuesday"
        Me.chkTuesday.Size = New System.Drawing.Size(67, 17)
        Me.chkTuesday.TabIndex = 2
        Me.chkTuesday.Text = "Tuesday"
        Me.chkTuesday.UseVisualStyleBackColor = True
        '
        'chkMonday
        '
        Me.chkMonday.AutoSize = True
        Me.chkMonday.Location = New System.Drawing.Point(112, 79)
        Me.chkMonday.Name = "chkMonday"
        Me.chkMonday.Size = New System.Drawing.Size(64, 17)
        Me.chkMonday.TabIndex = 1
        Me.chkMonday.Text = "Monday"
        Me.chkMonday.UseVisualStyleBackColor = True
        '
        'CancelBTN
        '
        Me.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBTN.Location = New System.Drawing.Point(563, 47)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 26)
        Me.CancelBTN.TabIndex = 19
        Me.CancelBTN.Text = "&Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'OkBTN
        '
        Me.OkBTN.Location = New System.Drawing.Point(482, 47)
        Me.OkBTN.Name = "OkBTN"
        Me.OkBTN.Size = New System.Drawing.Size(75, 26)
        Me.OkBTN.TabIndex = 18
        Me.OkBTN.Text = "&Save"
        Me.OkBTN.UseVisualStyleBackColor = True
        '
        'cbPrep
        '
        Me.cbPrep.FormattingEnabled = True
        Me.cbPrep.Location = New System.Drawing.Point(121, 25)
        Me.cbPrep.Name = "cbPrep"
        Me.cbPrep.Size = New System.Drawing.Size(172, 21)
        Me.cbPrep.TabIndex = 32
        '
        'lblPreparer
        '
        Me.lblPreparer.AutoSize = True
        Me.lblPreparer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPreparer.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblPreparer.Location = New System.Drawing.Point(16, 28)
        Me.lblPreparer.Name = "lblPreparer"
        Me.lblPreparer.Size = New System.Drawing.Size(99, 13)
        Me.lblPreparer.TabIndex = 31
        Me.lblPreparer.Text = "Select Preparer:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'lblPrepSelected
        '
        Me.lblPrepSelected.AutoSize = True
        Me.lblPrepSelected.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrepSelected.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblPrepSelected.Location = New System.Drawing.Point(399, 28)
        Me.lblPrepSelected.Name = "lblPrepSelected"
        Me.lblPrepSelected.Size = New System.Drawing.Size(169, 13)
        Me.lblPrepSelected.TabIndex = 30
        Me.lblPrepSelected.Text = "Schedule for Preparer: None"
        Me.lblPrepSelected.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(21, 51)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 26)
        Me.btnHelp.TabIndex = 33
        Me.btnHelp.Text = "&Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.cbPrep)
        Me.Panel1.Controls.Add(Me.lblPreparer)
        Me.Panel1.Controls.Add(Me.lblPrepSelected)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(788, 63)
        Me.Panel1.TabIndex = 35
        '
        'rbSaveForThisPreparer
        '
        Me.rbSaveForThisPreparer.AutoSize = True
        Me.rbSaveForThisPreparer.Checked = True
        Me.rbSaveForThisPreparer.Location = New System.Drawing.Point(34, 31)
        Me.rbSaveForThisPreparer.Name = "rbSaveForThisPreparer"
        Me.rbSaveForThisPreparer.Size = New System.Drawing.Size(114, 17)
        Me.rbSaveForThisPreparer.TabIndex = 34
        Me.rbSaveForThisPreparer.TabStop = True
        Me.rbSaveForThisPreparer.Text = "Save for Preparer: "
        Me.rbSaveForThisPreparer.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.btnHelp)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 459)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(788, 86)
        Me.Panel2.TabIndex = 36
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.Label21)
        Me.Panel3.Controls.Add(Me.rbSaveForThisPreparer)
        Me.Panel3.Controls.Add(Me.OkBTN)
        Me.Panel3.Controls.Add(Me.rbSaveAllPreparers)
        Me.Panel3.Controls.Add(Me.CancelBTN)
        Me.Panel3.Controls.Add(Me.rbAllPreparersWOScheds)
        Me.Panel3.Location = New System.Drawing.Point(138, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(645, 80)
        Me.Panel3.TabIndex = 37
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label21.Location = New System.Drawing.Point(35, 7)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(439, 13)
        Me.Label21.TabIndex = 37
        Me.Label21.Text = "Save Options - For current view (save both Standard and Detail Schedules)."
        '
        'rbSaveAllPreparers
        '
        Me.rbSaveAllPreparers.AutoSize = True
        Me.rbSaveAllPreparers.Location = New System.Drawing.Point(293, 52)
        Me.rbSaveAllPreparers.Name = "rbSaveAllPreparers"
        Me.rbSaveAllPreparers.Size = New System.Drawing.Size(135, 17)
        Me.rbSaveAllPreparers.TabIndex = 36
        Me.rbSaveAllPreparers.Text = "Save for ALL Preparers"
        Me.rbSaveAllPreparers.UseVisualStyleBackColor = True
        '
        'rbAllPreparersWOScheds
        '
        Me.rbAllPreparersWOScheds.AutoSize = True
        Me.rbAllPreparersWOScheds.Location = New System.Drawing.Point(34, 52)
        Me.rbAllPreparersWOScheds.Name = "rbAllPreparersWOScheds"
        Me.rbAllPreparersWOScheds.Size = New System.Drawing.Size(218, 17)
        Me.rbAllPreparersWOScheds.TabIndex = 35
        Me.rbAllPreparersWOScheds.Text = "Save for All Preparers without schedules."
        Me.rbAllPreparersWOScheds.UseVisualStyleBackColor = True
        '
        'FrmScheduleSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(788, 545)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmScheduleSetup"
        Me.ShowInTaskbar = False
        Me.Text = "MibeRex - Setup Preparer Schedule"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.dgPrepStandard, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.dgPrepDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDaysAvail.ResumeLayout(False)
        Me.grpDaysAvail.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
    Friend WithEvents OkBTN As System.Windows.Forms.Button
    Friend WithEvents cbPrep As System.Windows.Forms.ComboBox
    Friend WithEvents lblPreparer As System.Windows.Forms.Label
    Friend WithEvents lblPrepSelected As System.Windows.Forms.Label
    Friend WithEvents grpDaysAvail As System.Windows.Forms.GroupBox
    Friend WithEvents btnDetail As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cbOut4 As System.Windows.Forms.ComboBox
    Friend WithEvents cbIn4 As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cbOut3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbIn3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cbOut2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbIn2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbOut1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbIn1 As System.Windows.Forms.ComboBox
    Friend WithEvents EndDateDTP As System.Windows.Forms.DateTimePicker
    Friend WithEvents BeginDateDTP As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkSunday As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaturday As System.Windows.Forms.CheckBox
    Friend WithEvents chkfriday As System.Windows.Forms.CheckBox
    Friend WithEvents chkThursday As System.Windows.Forms.CheckBox
    Friend WithEvents chkWednesday As System.Windows.Forms.CheckBox
    Friend WithEvents chkTuesday As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonday As System.Windows.Forms.CheckBox
    Friend WithEvents dgPrepDetail As System.Windows.Forms.DataGridView
    Friend WithEvents dgPrepStandard As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnStandard As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cbOut4Stand As System.Windows.Forms.ComboBox
    Friend WithEvents cbIn4Stand As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cbOut3Stand As System.Windows.Forms.ComboBox
    Friend WithEvents cbIn3Stand As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents cbOut2Stand As System.Windows.Forms.ComboBox
    Friend WithEvents cbIn2Stand As System.Windows.Forms.ComboBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents cbOut1Stand As System.Windows.Forms.ComboBox
    Friend WithEvents cbIn1Stand As System.Windows.Forms.ComboBox
    Friend WithEvents chkSundayStand As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaturdayStand As System.Windows.Forms.CheckBox
    Friend WithEvents chkFridayStand As System.Windows.Forms.CheckBox
    Friend WithEvents chkThursdayStand As System.Windows.Forms.CheckBox
    Friend WithEvents chkWednesdayStand As System.Windows.Forms.CheckBox
    Friend WithEvents chkTuesdayStand As System.Windows.Forms.CheckBox
    Friend WithEvents chkMondayStand As System.Windows.Forms.CheckBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents DeleteBTN As System.Windows.Forms.Button
    Friend WithEvents AddBTN As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents rbSaveForThisPreparer As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents rbSaveAllPreparers As System.Windows.Forms.RadioButton
    Friend WithEvents rbAllPreparersWOScheds As System.Windows.Forms.RadioButton
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxAllDaysStandard As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAllDaysDetail As System.Windows.Forms.CheckBox
End Class
