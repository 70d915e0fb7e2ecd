<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ApptDetail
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ApptDetail))
        Me.FirstNameTXT = New System.Windows.Forms.TextBox()
        Me.IDTXT = New System.Windows.Forms.TextBox()
        Me.StreetTXT = New System.Windows.Forms.TextBox()
        Me.LabelZIP = New System.Windows.Forms.Label()
        Me.CityTXT = New System.Windows.Forms.TextBox()
        Me.LabelState = New System.Windows.Forms.Label()
        Me.STTXT = New System.Windows.Forms.TextBox()
        Me.LabelCity = New System.Windows.Forms.Label()
        Me.ZipTXT = New System.Windows.Forms.TextBox()
        Me.LabelStreet = New System.Windows.Forms.Label()
        Me.LabelPhoneDay = New System.Windows.Forms.Label()
        Me.LabelName = New System.Windows.Forms.Label()
        Me.LabelID = New System.Windows.Forms.Label()
        Me.LabelPhoneEve = New System.Windows.Forms.Label()
        Me.PhoneDayTXT = New System.Windows.Forms.TextBox()
        Me.PhoneEveTXT = New System.Windows.Forms.TextBox()
        Me.ApptDateDTP = New System.Windows.Forms.DateTimePicker()
        Me.LabelPhoneCell = New System.Windows.Forms.Label()
        Me.StartTimeDTP = New System.Windows.Forms.DateTimePicker()
        Me.PhoneCellTXT = New System.Windows.Forms.TextBox()
        Me.LblApptDate = New System.Windows.Forms.Label()
        Me.LabelExtDay = New System.Windows.Forms.Label()
        Me.LblApptStart = New System.Windows.Forms.Label()
        Me.ExtDayTXT = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabelExtEve = New System.Windows.Forms.Label()
        Me.EndTimeDTP = New System.Windows.Forms.DateTimePicker()
        Me.ExtEveTXT = New System.Windows.Forms.TextBox()
        Me.lblPreparers = New System.Windows.Forms.Label()
        Me.LabelEmail = New System.Windows.Forms.Label()
        Me.PrepsLB = New System.Windows.Forms.ListBox()
        Me.EmailTXT = New System.Windows.Forms.TextBox()
        Me.RecordNumberTXT = New System.Windows.Forms.TextBox()
        Me.RecurrenceBTN = New System.Windows.Forms.Button()
        Me.ReminderCHK = New System.Windows.Forms.CheckBox()
        Me.PrivateCHK = New System.Windows.Forms.CheckBox()
        Me.LastNameTXT = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.EmailNowBTN = New System.Windows.Forms.Button()
        Me.LabelClientType = New System.Windows.Forms.Label()
        Me.LabelAppointType = New System.Windows.Forms.Label()
        Me.cboClientType = New System.Windows.Forms.ComboBox()
        Me.cboAppointType = New System.Windows.Forms.ComboBox()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.TBFindNextAppt = New System.Windows.Forms.ToolStripButton()
        Me.TBSaveAppt = New System.Windows.Forms.ToolStripButton()
        Me.TBDeleteAppt = New System.Windows.Forms.ToolStripButton()
        Me.TBFindClient = New System.Windows.Forms.ToolStripButton()
        Me.TBDataEntry = New System.Windows.Forms.ToolStripButton()
        Me.TBOrganizer = New System.Windows.Forms.ToolStripButton()
        Me.TBProforma = New System.Windows.Forms.ToolStripButton()
        Me.TBHelp = New System.Windows.Forms.ToolStripButton()
        Me.TBExit = New System.Windows.Forms.ToolStripButton()
        Me.CommentTXT = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PushCHK = New System.Windows.Forms.CheckBox()
        Me.CompanyNameLBL = New System.Windows.Forms.Label()
        Me.CompanyNameTXT = New System.Windows.Forms.TextBox()
        Me.ToolStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'FirstNameTXT
        '
        Me.FirstNameTXT.Location = New System.Drawing.Point(263, 92)
        Me.FirstNameTXT.Name = "FirstNameTXT"
        Me.FirstNameTXT.Size = New System.Drawing.Size(132, 20)
        Me.FirstNameTXT.TabIndex = 7
        '
        'IDTXT
        '
        Me.IDTXT.Location = New System.Drawing.Point(263, 47)
        Me.IDTXT.MaxLength = 9
        Me.IDTXT.Name = "IDTXT"
        Me.IDTXT.Size = New System.Drawing.Size(133, 20)
        Me.IDTXT.TabIndex = 4
        '
        'StreetTXT
        '
        Me.StreetTXT.Location = New System.Drawing.Point(263, 141)
        Me.StreetTXT.Name = "StreetTXT"
        Me.StreetTXT.Size = New System.Drawing.Size(132, 20)
        Me.StreetTXT.TabIndex = 9
        '
        'LabelZIP
        '
        Me.LabelZIP.AutoSize = True
        Me.LabelZIP.Location = New System.Drawing.Point(303, 188)
        Me.LabelZIP.Name = "LabelZIP"
        Me.LabelZIP.Size = New System.Drawing.Size(24, 13)
        Me.LabelZIP.TabIndex = 5
        Me.LabelZIP.Text = "ZIP"
        '
        'CityTXT
        '
        Me.CityTXT.Location = New System.Drawing.Point(263, 163)
        Me.CityTXT.Name = "CityTXT"
        Me.CityTXT.Size = New System.Drawing.Size(132, 20)
        Me.CityTXT.TabIndex = 10
        '
        'LabelState
        '
        Me.LabelState.AutoSize = True
        Me.LabelState.Location = New System.Drawing.Point(213, 188)
        Me.LabelState.Name = "LabelState"
        Me.LabelState.Size = New System.Drawing.Size(21, 13)
        Me.LabelState.TabIndex = 4
        Me.LabelState.Text = "ST"
        '
        'STTXT
        '
        Me.STTXT.Location = New System.Drawing.Point(263, 185)
        Me.STTXT.Name = "STTXT"
        Me.STTXT.Size = New System.Drawing.Size(34, 20)
        Me.STTXT.TabIndex = 11
        '
        'LabelCity
        '
        Me.LabelCity.AutoSize = True
        Me.LabelCity.Location = New System.Drawing.Point(213, 166)
        Me.LabelCity.Name = "LabelCity"
        Me.LabelCity.Size = New System.Drawing.Size(24, 13)
        Me.LabelCity.TabIndex = 3
        Me.LabelCity.Text = "City"
        '
        'ZipTXT
        '
        Me.ZipTXT.Location = New System.Drawing.Point(333, 185)
        Me.ZipTXT.Name = "ZipTXT"
        Me.ZipTXT.Size = New System.Drawing.Size(62, 20)
        Me.ZipTXT.TabIndex = 12
        '
        'LabelStreet
        '
        Me.LabelStreet.AutoSize = True
        Me.LabelStreet.Location = New System.Drawing.Point(213, 144)
        Me.LabelStreet.Name = "LabelStreet"
        Me.LabelStreet.Size = New System.Drawing.Size(35, 13)
        Me.LabelStreet.TabIndex = 2
        Me.LabelStreet.Text = "Street"
        '
        'LabelPhoneDay
        '
        Me.LabelPhoneDay.AutoSize = True
        Me.LabelPhoneDay.Location = New System.Drawing.Point(402, 144)
        Me.LabelPhoneDay.Name = "LabelPhoneDay"
        Me.LabelPhoneDay.Size = New System.Drawing.Size(64, 13)
        Me.LabelPhoneDay.TabIndex = 12
        Me.LabelPhoneDay.Text = "Phone (day)"
        '
        'LabelName
        '
        Me.LabelName.AutoSize = True
        Me.LabelName.Location = New System.Drawing.Point(213, 95)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Size = New System.Drawing.Size(26, 13)
        Me.LabelName.TabIndex = 1
        Me.LabelName.Text = "First"
        '
        'LabelID
        '
        Me.LabelID.AutoSize = True
        Me.LabelID.Location = New System.Drawing.Point(213, 50)
        Me.LabelID.Name = "LabelID"
        Me.LabelID.Size = New System.Drawing.Size(18, 13)
        Me.LabelID.TabIndex = 0
        Me.LabelID.Text = "ID"
        '
        'LabelPhoneEve
        '
        Me.LabelPhoneEve.AutoSize = True
        Me.LabelPhoneEve.Location = New System.Drawing.Point(402, 166)
        Me.LabelPhoneEve.Name = "LabelPhoneEve"
        Me.LabelPhoneEve.Size = New System.Drawing.Size(65, 13)
        Me.LabelPhoneEve.TabIndex = 14
        Me.LabelPhoneEve.Text = "Phone (eve)"
        '
        'PhoneDayTXT
        '
        Me.PhoneDayTXT.Location = New System.Drawing.Point(465, 142)
        Me.PhoneDayTXT.MaxLength = 13
        Me.PhoneDayTXT.Name = "PhoneDayTXT"
        Me.PhoneDayTXT.Size = New System.Drawing.Size(82, 20)
        Me.PhoneDayTXT.TabIndex = 15
        '
        'PhoneEveTXT
        '
        Me.PhoneEveTXT.Location = New System.Drawing.Point(465, 163)
        Me.PhoneEveTXT.MaxLength = 13
        Me.PhoneEveTXT.Name = "PhoneEveTXT"
        Me.PhoneEveTXT.Size = New System.Drawing.Size(82, 20)
        Me.PhoneEveTXT.TabIndex = 17
        '
        'ApptDateDTP
        '
        Me.ApptDateDTP.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.ApptDateDTP.Location = New System.Drawing.Point(70, 47)
        Me.ApptDateDTP.Name = "ApptDateDTP"
        Me.ApptDateDTP.Size = New System.Drawing.Size(140, 20)
        Me.ApptDateDTP.TabIndex = 0
        '
        'LabelPhoneCell
        '
        Me.LabelPhoneCell.AutoSize = True
        Me.LabelPhoneCell.Location = New System.Drawing.Point(402, 188)
        Me.LabelPhoneCell.Name = "LabelPhoneCell"
        Me.LabelPhoneCell.Size = New System.Drawing.Size(63, 13)
        Me.LabelPhoneCell.TabIndex = 16
        Me.LabelPhoneCell.Text = "Phone (cell)"
        '
        'StartTimeDTP
        '
        Me.StartTimeDTP.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.StartTimeDTP.Location = New System.Drawing.Point(70, 70)
        Me.StartTimeDTP.Name = "StartTimeDTP"
        Me.StartTimeDTP.ShowUpDown = True
        Me.StartTimeDTP.Size = New System.Drawing.Size(140, 20)
        Me.StartTimeDTP.TabIndex = 1
        '
        'PhoneCellTXT
        '
        Me.PhoneCellTXT.Location = New System.Drawing.Point(465, 185)
        Me.PhoneCellTXT.MaxLength = 13
        Me.PhoneCellTXT.Name = "PhoneCellTXT"
        Me.PhoneCellTXT.Size = New System.Drawing.Size(82, 20)
        Me.PhoneCellTXT.TabIndex = 19
        '
        'LblApptDate
        '
        Me.LblApptDate.AutoSize = True
        Me.LblApptDate.Location = New System.Drawing.Point(32, 50)
        Me.LblApptDate.Name = "LblApptDate"
        Me.LblApptDate.Size = New System.Drawing.Size(30, 13)
        Me.LblApptDate.TabIndex = 2
        Me.LblApptDate.Text = "Date"
        '
        'LabelExtDay
        '
        Me.LabelExtDay.AutoSize = True
        Me.LabelExtDay.Location = New System.Drawing.Point(556, 145)
        Me.LabelExtDay.Name = "LabelExtDay"
        Me.LabelExtDay.Size = New System.Drawing.Size(22, 13)
        Me.LabelExtDay.TabIndex = 18
        Me.LabelExtDay.Text = "Ext"
        '
        'LblApptStart
        '
        Me.LblApptStart.AutoSize = True
        Me.LblApptStart.Location = New System.Drawing.Point(7, 72)
        Me.LblApptStart.Name = "LblApptStart"
        Me.LblApptStart.Size = New System.Drawing.Size(51, 13)
        Me.LblApptStart.TabIndex = 3
        Me.LblApptStart.Text = "Start time"
        '
        'ExtDayTXT
        '
        Me.ExtDayTXT.Location = New System.Drawing.Point(584, 142)
        Me.ExtDayTXT.MaxLength = 4
        Me.ExtDayTXT.Name = "ExtDayTXT"
        Me.ExtDayTXT.Size = New System.Drawing.Size(41, 20)
        Me.ExtDayTXT.TabIndex = 16
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 95)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "End time"
        '
        'LabelExtEve
        '
        Me.LabelExtEve.AutoSize = True
        Me.LabelExtEve.Location = New System.Drawing.Point(556, 166)
        Me.LabelExtEve.Name = "LabelExtEve"
        Me.LabelExtEve.Size = New System.Drawing.Size(22, 13)
        Me.LabelExtEve.TabIndex = 20
        Me.LabelExtEve.Text = "Ext"
        '
        'EndTimeDTP
        '
        Me.EndTimeDTP.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.EndTimeDTP.Location = New System.Drawing.Point(71, 92)
        Me.EndTimeDTP.Name = "EndTimeDTP"
        Me.EndTimeDTP.ShowUpDown = True
        Me.EndTimeDTP.Size = New System.Drawing.Size(140, 20)
        Me.EndTimeDTP.TabIndex = 2
        '
        'ExtEveTXT
        '
        Me.ExtEveTXT.Location = New System.Drawing.Point(584, 163)
        Me.ExtEveTXT.MaxLength = 4
        Me.ExtEveTXT.Name = "ExtEveTXT"
        Me.ExtEveTXT.Size = New System.Drawing.Size(41, 20)
        Me.ExtEveTXT.TabIndex = 18
        '
        'lblPreparers
        '
        Me.lblPreparers.AutoSize = True
        Me.lblPreparers.Location = New System.Drawing.Point(10, 119)
        Me.lblPreparers.Name = "lblPreparers"
        Me.lblPreparers.Size = New System.Drawing.Size(52, 13)
        Me.lblPreparers.TabIndex = 6
        Me.lblPreparers.Text = "Preparers"
        '
        'LabelEmail
        '
        Me.LabelEmail.AutoSize = True
        Me.LabelEmail.Location = New System.Drawing.Point(213, 210)
        Me.LabelEmail.Name = "LabelEmail"
        Me.LabelEmail.Size = New System.Drawing.Size(32, 13)
        Me.LabelEmail.TabIndex = 22
        Me.LabelEmail.Text = "Email"
        '
        'PrepsLB
        '
        Me.PrepsLB.FormattingEnabled = True
        Me.PrepsLB.Location = New System.Drawing.Point(70, 115)
        Me.PrepsLB.Name = "PrepsLB"
        Me.PrepsLB.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.PrepsLB.Size = New System.Drawing.Size(141, 160)
        Me.PrepsLB.TabIndex = 3
        '
        'EmailTXT
        '
        Me.EmailTXT.Location = New System.Drawing.Point(263, 207)
        Me.EmailTXT.Name = "EmailTXT"
        Me.EmailTXT.Size = New System.Drawing.Size(284, 20)
        Me.EmailTXT.TabIndex = 13
        '
        'RecordNumberTXT
        '
        Me.RecordNumberTXT.Location = New System.Drawing.Point(559, 26)
        Me.RecordNumberTXT.Name = "RecordNumberTXT"
        Me.RecordNumberTXT.Size = New System.Drawing.Size(57, 20)
        Me.RecordNumberTXT.TabIndex = 24
        Me.RecordNumberTXT.Visible = False
        '
        'RecurrenceBTN
        '
        Me.RecurrenceBTN.Location = New System.Drawing.Point(550, 252)
        Me.RecurrenceBTN.Name = "RecurrenceBTN"
        Me.RecurrenceBTN.Size = New System.Drawing.Size(75, 23)
        Me.RecurrenceBTN.TabIndex = 23
        Me.RecurrenceBTN.Text = "&Recurrence"
        Me.RecurrenceBTN.UseVisualStyleBackColor = True
        '
        'ReminderCHK
        '
        Me.ReminderCHK.AutoSize = True
        Me.ReminderCHK.Location = New System.Drawing.Point(216, 233)
        Me.ReminderCHK.Name = "ReminderCHK"
        Me.ReminderCHK.Size = New System.Drawing.Size(88, 17)
        Me.ReminderCHK.TabIndex = 20
        Me.ReminderCHK.Text = "Add reminder"
        Me.ReminderCHK.UseVisualStyleBackColor = True
        '
        'PrivateCHK
        '
        Me.PrivateCHK.AutoSize = True
        Me.PrivateCHK.Location = New System.Drawing.Point(312, 233)
        Me.PrivateCHK.Name = "PrivateCHK"
        Me.PrivateCHK.Size = New System.Drawing.Size(120, 17)
        Me.PrivateCHK.TabIndex = 21
        Me.PrivateCHK.Text = "Private appointment"
        Me.PrivateCHK.UseVisualStyleBackColor = True
        '
        'LastNameTXT
        '
        Me.LastNameTXT.Location = New System.Drawing.Point(464, 92)
        Me.LastNameTXT.Name = "LastNameTXT"
        Me.LastNameTXT.Size = New System.Drawing.Size(161, 20)
        Me.LastNameTXT.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(401, 95)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Last name"
        '
        'EmailNowBTN
        '
        Me.EmailNowBTN.Location = New System.Drawing.Point(550, 205)
        Me.EmailNowBTN.Name = "EmailNowBTN"
        Me.EmailNowBTN.Size = New System.Drawing.Size(75, 23)
        Me.EmailNowBTN.TabIndex = 14
        Me.EmailNowBTN.Text = "&Send"
        Me.EmailNowBTN.UseVisualStyleBackColor = True
        '
        'LabelClientType
        '
        Me.LabelClientType.AutoSize = True
        Me.LabelClientType.Location = New System.Drawing.Point(401, 72)
        Me.LabelClientType.Name = "LabelClientType"
        Me.LabelClientType.Size = New System.Drawing.Size(56, 13)
        Me.LabelClientType.TabIndex = 31
        Me.LabelClientType.Text = "Client type"
        '
        'LabelAppointType
        '
        Me.LabelAppointType.AutoSize = True
        Me.LabelAppointType.Location = New System.Drawing.Point(213, 72)
        Me.LabelAppointType.Name = "LabelAppointType"
        Me.LabelAppointType.Size = New System.Drawing.Size(31, 13)
        Me.LabelAppointType.TabIndex = 32
        Me.LabelAppointType.Text = "Type"
        '
        'cboClientType
        '
        Me.cboClientType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboClientType.FormattingEnabled = True
        Me.cboClientType.Location = New System.Drawing.Point(465, 69)
        Me.cboClientType.Name = "cboClientType"
        Me.cboClientType.Size = New System.Drawing.Size(82, 21)
        Me.cboClientType.TabIndex = 6
        '
        'cboAppointType
        '
        Me.cboAppointType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAppointType.FormattingEnabled = True
        Me.cboAppointType.Location = New System.Drawing.Point(263, 69)
        Me.cboAppointType.Name = "cboAppointType"
        Me.cboAppointType.Size = New System.Drawing.Size(132, 21)
        Me.cboAppointType.TabIndex = 5
        '
        'ToolStrip2
        '
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TBFindNextAppt, Me.TBSaveAppt, Me.TBDeleteAppt, Me.TBFindClient, Me.TBDataEntry, Me.TBOrganizer, Me.TBProforma, Me.TBHelp, Me.TBExit})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(636, 46)
        Me.ToolStrip2.TabIndex = 35
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'TBFindNextAppt
        '
        Me.TBFindNextAppt.Image = My.Resources.Resources.FindNextAppointment
        Me.TBFindNextAppt.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TBFindNextAppt.Name = "TBFindNextAppt"
        Me.TBFindNextAppt.Size = New System.Drawing.Size(61, 43)
        Me.TBFindNextAppt.Text = "Find Next"
        Me.TBFindNextAppt.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TBFindNextAppt.ToolTipText = "Find Next Available Appointment [Ctrl+F]"
        '
        'TBSaveAppt
        '
        Me.TBSaveAppt.Image = My.Resources.Resources.Save
        Me.TBSaveAppt.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TBSaveAppt.Name = "TBSaveAppt"
        Me.TBSaveAppt.Size = New System.Drawing.Size(35, 43)
        Me.TBSaveAppt.Text = "Save"
        Me.TBSaveAppt.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TBSaveAppt.ToolTipText = "Save Appointment [Ctrl+S]"
        '
        'TBDeleteAppt
        '
        Me.TBDeleteAppt.Image = My.Resources.Resources.Delete
        Me.TBDeleteAppt.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TBDeleteAppt.Name = "TBDeleteAppt"
        Me.TBDeleteAppt.Size = New System.Drawing.Size(44, 43)
        Me.TBDeleteAppt.Text = "Delete"
        Me.TBDeleteAppt.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TBDeleteAppt.ToolTipText = "Delete Appointment [Ctrl+Delete]"
        '
        'TBFindClient
        '
        Me.TBFindClient.Image = My.Resources.Resources.Lookup
        Me.TBFindClient.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TBFindClient.Name = "TBFindClient"
        Me.TBFindClient.Size = New System.Drawing.Size(34, 43)
        Me.TBFindClient.Text = "Find"
        Me.TBFindClient.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TBFindClient.ToolTipText = "Look up Client Data [Ctrl+L]"
        '
        'TBDataEntry
        '
        Me.TBDataEntry.Image = My.Resources.Resources.DataEntry
        Me.TBDataEntry.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TBDataEntry.Name = "TBDataEntry"
        Me.TBDataEntry.Size = New System.Drawing.Size(65, 43)
        Me.TBDataEntry.Text = "Data Entry"
        Me.TBDataEntry.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TBDataEntry.ToolTipText = "Open Return in Data Entry Mode [Ctrl+D]"
        '
        'TBOrganizer
        '
        Me.TBOrganizer.Image = My.Resources.Resources.Organizer
        Me.TBOrganizer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TBOrganizer.Name = "TBOrganizer"
        Me.TBOrganizer.Size = New System.Drawing.Size(62, 43)
        Me.TBOrganizer.Text = "Organizer"
        Me.TBOrganizer.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TBOrganizer.ToolTipText = "Create an Organizer for Taxpayer [Ctrl+O]"
        '
        'TBProforma
        '
        Me.TBProforma.Image = My.Resources.Resources.Proforma
        Me.TBProforma.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TBProforma.Name = "TBProforma"
        Me.TBProforma.Size = New System.Drawing.Size(61, 43)
        Me.TBProforma.Text = "Proforma"
        Me.TBProforma.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TBProforma.ToolTipText = "Create a Proforma for Taxpayer [Ctrl+P]"
        '
        'TBHelp
        '
        Me.TBHelp.Image = My.Resources.Resources.Help
        Me.TBHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TBHelp.Name = "TBHelp"
        Me.TBHelp.Size = New System.Drawing.Size(36, 43)
        Me.TBHelp.Text = "Help"
        Me.TBHelp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TBHelp.ToolTipText = "Get Help for Appointment Detail [F1]"
        '
        'TBExit
        '
        Me.TBExit.Image = My.Resources.Resources._Exit
        Me.TBExit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TBExit.Name = "TBExit"
        Me.TBExit.Size = New System.Drawing.Size(29, 43)
        Me.TBExit.Text = "Exit"
        Me.TBExit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TBExit.ToolTipText = "Exit Appointment Detail Screen [Esc]"
        '
        'CommentTXT
        '
        Me.CommentTXT.Location = New System.Drawing.Point(70, 284)
        Me.CommentTXT.MaxLength = 200
        Me.CommentTXT.Multiline = True
        Me.CommentTXT.Name = "CommentTXT"
        Me.CommentTXT.Size = New System.Drawing.Size(555, 84)
        Me.CommentTXT.TabIndex = 24
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 287)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 13)
        Me.Label3.TabIndex = 37
        Me.Label3.Text = "Comments"
        '
        'PushCHK
        '
        Me.PushCHK.AutoSize = True
        Me.PushCHK.Location = New System.Drawing.Point(438, 233)
        Me.PushCHK.Name = "PushCHK"
        Me.PushCHK.Size = New System.Drawing.Size(188, 17)
        Me.PushCHK.TabIndex = 252
        Me.PushCHK.Text = "Send to external calendar on save"
        Me.PushCHK.UseVisualStyleBackColor = True
        '
        'CompanyNameLBL
        '
        Me.CompanyNameLBL.AutoSize = True
        Me.CompanyNameLBL.Location = New System.Drawing.Point(213, 118)
        Me.CompanyNameLBL.Name = "CompanyNameLBL"
        Me.CompanyNameLBL.Size = New System.Drawing.Size(51, 13)
        Me.CompanyNameLBL.TabIndex = 253
        Me.CompanyNameLBL.Text = "Company"
        '
        'CompanyNameTXT
        '
        Me.CompanyNameTXT.Location = New System.Drawing.Point(263, 115)
        Me.CompanyNameTXT.MaxLength = 40
        Me.CompanyNameTXT.Name = "CompanyNameTXT"
        Me.CompanyNameTXT.Size = New System.Drawing.Size(362, 20)
        Me.CompanyNameTXT.TabIndex = 9
        '
        'ApptDetail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(636, 380)
        Me.Controls.Add(Me.CompanyNameTXT)
        Me.Controls.Add(Me.CompanyNameLBL)
        Me.Controls.Add(Me.PushCHK)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CommentTXT)
        Me.Controls.Add(Me.ToolStrip2)
        Me.Controls.Add(Me.cboAppointType)
        Me.Controls.Add(Me.cboClientType)
        Me.Controls.Add(Me.LblApptDate)
        Me.Controls.Add(Me.LabelAppointType)
        Me.Controls.Add(Me.FirstNameTXT)
        Me.Controls.Add(Me.LabelClientType)
        Me.Controls.Add(Me.IDTXT)
        Me.Controls.Add(Me.EmailNowBTN)
        Me.Controls.Add(Me.StreetTXT)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabelZIP)
        Me.Controls.Add(Me.LastNameTXT)
        Me.Controls.Add(Me.CityTXT)
        Me.Controls.Add(Me.LabelState)
        Me.Controls.Add(Me.STTXT)
        Me.Controls.Add(Me.PrivateCHK)
        Me.Controls.Add(Me.LabelCity)
        Me.Controls.Add(Me.ReminderCHK)
        Me.Controls.Add(Me.ZipTXT)
        Me.Controls.Add(Me.RecurrenceBTN)
        Me.Controls.Add(Me.LabelStreet)
        Me.Controls.Add(Me.RecordNumberTXT)
        Me.Controls.Add(Me.LabelPhoneDay)
        Me.Controls.Add(Me.LabelName)
        Me.Controls.Add(Me.EmailTXT)
        Me.Controls.Add(Me.LabelID)
        Me.Controls.Add(Me.PrepsLB)
        Me.Controls.Add(Me.LabelPhoneEve)
        Me.Controls.Add(Me.LabelEmail)
        Me.Controls.Add(Me.PhoneDayTXT)
        Me.Controls.Add(Me.lblPreparers)
        Me.Controls.Add(Me.PhoneEveTXT)
        Me.Controls.Add(Me.ExtEveTXT)
        Me.Controls.Add(Me.ApptDateDTP)
        Me.Controls.Add(Me.EndTimeDTP)
        Me.Controls.Add(Me.LabelPhoneCell)
        Me.Controls.Add(Me.LabelExtEve)
        Me.Controls.Add(Me.StartTimeDTP)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PhoneCellTXT)
        Me.Controls.Add(Me.ExtDayTXT)
        Me.Controls.Add(Me.LabelExtDay)
        Me.Controls.Add(Me.LblApptStart)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ApptDetail"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MibeRex - Appointment Detail"
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FirstNameTXT As System.Windows.Forms.TextBox
    Friend WithEvents IDTXT As System.Windows.Forms.TextBox
    Friend WithEvents StreetTXT As System.Windows.Forms.TextBox
    Friend WithEvents LabelZIP As System.Windows.Forms.Label
    Friend WithEvents CityTXT As System.Windows.Forms.TextBox
    Friend WithEvents LabelState As System.Windows.Forms.Label
    Friend WithEvents STTXT As System.Windows.Forms.TextBox
    Friend WithEvents LabelCity As System.Windows.Forms.Label
    Friend WithEvents ZipTXT As System.Windows.Forms.TextBox
    Friend WithEvents LabelStreet As System.Windows.Forms.Label
    Friend WithEvents LabelPhoneDay As System.Windows.Forms.Label
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents LabelID As System.Windows.Forms.Label
    Friend WithEvents LabelPhoneEve As System.Windows.Forms.Label
    Friend WithEvents PhoneDayTXT As System.Windows.Forms.TextBox
    Friend WithEvents PhoneEveTXT As System.Windows.Forms.TextBox
    Friend WithEvents ApptDateDTP As System.Windows.Forms.DateTimePicker
    Friend WithEvents LabelPhoneCell As System.Windows.Forms.Label
    Friend WithEvents StartTimeDTP As System.Windows.Forms.DateTimePicker
    Friend WithEvents PhoneCellTXT As System.Windows.Forms.TextBox
    Friend WithEvents LblApptDate As System.Windows.Forms.Label
    Friend WithEvents LabelExtDay As System.Windows.Forms.Label
    Friend WithEvents LblApptStart As System.Windows.Forms.Label
    Friend WithEvents ExtDayTXT As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LabelExtEve As System.Windows.Forms.Label
    Friend WithEvents EndTimeDTP As System.Windows.Forms.DateTimePicker
    Friend WithEvents ExtEveTXT As System.Windows.Forms.TextBox
    Friend WithEvents lblPreparers As System.Windows.Forms.Label
    Friend WithEvents LabelEmail As System.Windows.Forms.Label
    Friend WithEvents PrepsLB As System.Windows.Forms.ListBox
    Friend WithEvents EmailTXT As System.Windows.Forms.TextBox
    Friend WithEvents RecordNumberTXT As System.Windows.Forms.TextBox
    Friend WithEvents RecurrenceBTN As System.Windows.Forms.Button
    Friend WithEvents ReminderCHK As System.Windows.Forms.CheckBox
    Friend WithEvents PrivateCHK As System.Windows.Forms.CheckBox
    Friend WithEvents LastNameTXT As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents EmailNowBTN As System.Windows.Forms.Button
    Friend WithEvents LabelClientType As System.Windows.Forms.Label
    Friend WithEvents LabelAppointType As System.Windows.Forms.Label
    Friend WithEvents cboAppointType As System.Windows.Forms.ComboBox
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents TBFindNextAppt As System.Windows.Forms.ToolStripButton
    Friend WithEvents TBSaveAppt As System.Windows.Forms.ToolStripButton
    Friend WithEvents TBDeleteAppt As System.Windows.Forms.ToolStripButton
    Friend WithEvents TBFindClient As System.Windows.Forms.ToolStripButton
    Friend WithEvents TBDataEntry As System.Windows.Forms.ToolStripButton
    Friend WithEvents TBOrganizer As System.Windows.Forms.ToolStripButton
    Friend WithEvents TBProforma As System.Windows.Forms.ToolStripButton
    Friend WithEvents TBHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents TBExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents CommentTXT As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboClientType As System.Windows.Forms.ComboBox
    Friend WithEvents PushCHK As System.Windows.Forms.CheckBox
    Friend WithEvents CompanyNameLBL As System.Windows.Forms.Label
    Friend WithEvents CompanyNameTXT As System.Windows.Forms.TextBox
End Class
