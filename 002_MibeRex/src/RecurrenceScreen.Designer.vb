<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RecurrenceScreen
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.WeeklyPane = New System.Windows.Forms.Panel()
        Me.lblWeeklyMessage = New System.Windows.Forms.Label()
        Me.MonthlyRDO = New System.Windows.Forms.RadioButton()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.DailyPane = New System.Windows.Forms.Panel()
        Me.SundayCHK = New System.Windows.Forms.CheckBox()
        Me.MondayCHK = New System.Windows.Forms.CheckBox()
        Me.SaturdayCHK = New System.Windows.Forms.CheckBox()
        Me.TuesdayCHK = New System.Windows.Forms.CheckBox()
        Me.WednesdayCHK = New System.Windows.Forms.CheckBox()
        Me.FridayCHK = New System.Windows.Forms.CheckBox()
        Me.ThursdayCHK = New System.Windows.Forms.CheckBox()
        Me.MonthlyPane = New System.Windows.Forms.Panel()
        Me.lblWeekOfMonth = New System.Windows.Forms.Label()
        Me.WeekOfMonthNumberCMB = New System.Windows.Forms.ComboBox()
        Me.lblDayOfMonth = New System.Windows.Forms.Label()
        Me.WeekOfMonthRDO = New System.Windows.Forms.RadioButton()
        Me.DayOfMonthRDO = New System.Windows.Forms.RadioButton()
        Me.DailyRDO = New System.Windows.Forms.RadioButton()
        Me.WeeklyRDO = New System.Windows.Forms.RadioButton()
        Me.DayOfWeekTXT = New System.Windows.Forms.TextBox()
        Me.DayOfMonthTXT = New System.Windows.Forms.TextBox()
        Me.OKBTN = New System.Windows.Forms.Button()
        Me.CancelBTN = New System.Windows.Forms.Button()
        Me.EndDateDTP = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnRemoveRecur = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.WeeklyPane.SuspendLayout()
        Me.DailyPane.SuspendLayout()
        Me.MonthlyPane.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.WeeklyPane)
        Me.GroupBox1.Controls.Add(Me.MonthlyRDO)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.DailyPane)
        Me.GroupBox1.Controls.Add(Me.MonthlyPane)
        Me.GroupBox1.Controls.Add(Me.DailyRDO)
        Me.GroupBox1.Controls.Add(Me.WeeklyRDO)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(370, 117)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Recurrence pattern"
        '
        'WeeklyPane
        '
        Me.WeeklyPane.Controls.Add(Me.lblWeeklyMessage)
        Me.WeeklyPane.Location = New System.Drawing.Point(91, 16)
        Me.WeeklyPane.Name = "WeeklyPane"
        Me.WeeklyPane.Size = New System.Drawing.Size(273, 62)
        Me.WeeklyPane.TabIndex = 11
        '
        'lblWeeklyMessage
        '
        Me.lblWeeklyMessage.Location = New System.Drawing.Point(14, 17)
        Me.lblWeeklyMessage.Name = "lblWeeklyMessage"
        Me.lblWeeklyMessage.Size = New System.Drawing.Size(244, 28)
        Me.lblWeeklyMessage.TabIndex = 1
        Me.lblWeeklyMessage.Text = "This weekly recurrence will occur every WhatDay until thisDate."
        '
        'MonthlyRDO
        '
        Me.MonthlyRDO.AutoSize = True
        Me.MonthlyRDO.Location = New System.Drawing.Point(6, 65)
        Me.MonthlyRDO.Name = "MonthlyRDO"
        Me.MonthlyRDO.Size = New System.Drawing.Size(62, 17)
        Me.MonthlyRDO.TabIndex = 2
        Me.MonthlyRDO.Text = "Monthly"
        Me.MonthlyRDO.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox1.Location = New System.Drawing.Point(70, 16)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(1, 80)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.TabStop = False
        '
        'DailyPane
        '
        Me.DailyPane.Controls.Add(Me.SundayCHK)
        Me.DailyPane.Controls.Add(Me.MondayCHK)
        Me.DailyPane.Controls.Add(Me.SaturdayCHK)
        Me.DailyPane.Controls.Add(Me.TuesdayCHK)
        Me.DailyPane.Controls.Add(Me.WednesdayCHK)
        Me.DailyPane.Controls.Add(Me.FridayCHK)
        Me.DailyPane.Controls.Add(Me.ThursdayCHK)
        Me.DailyPane.Location = New System.Drawing.Point(74, 16)
        Me.DailyPane.Name = "DailyPane"
        Me.DailyPane.Size = New System.Drawing.Size(282, 80)
        Me.DailyPane.TabIndex = 3
        '
        'SundayCHK
        '
        Me.SundayCHK.AutoSize = True
        Me.SundayCHK.Location = New System.Drawing.Point(56, 26)
        Me.SundayCHK.Name = "SundayCHK"
        Me.SundayCHK.Size = New System.Drawing.Size(45, 17)
        Me.SundayCHK.TabIndex = 6
        Me.SundayCHK.Text = "Sun"
        Me.SundayCHK.UseVisualStyleBackColor = True
        '
        'MondayCHK
        '
        Me.MondayCHK.AutoSize = True
        Me.MondayCHK.Location = New System.Drawing.Point(3, 4)
        Me.MondayCHK.Name = "MondayCHK"
        Me.MondayCHK.Size = New System.Drawing.Size(47, 17)
        Me.MondayCHK.TabIndex = 0
        Me.MondayCHK.Text = "Mon"
        Me.MondayCHK.UseVisualStyleBackColor = True
        '
        'SaturdayCHK
        '
        Me.SaturdayCHK.AutoSize = True
        Me.SaturdayCHK.Location = New System.Drawing.Point(3, 26)
        Me.SaturdayCHK.Name = "SaturdayCHK"
        Me.SaturdayCHK.Size = New System.Drawing.Size(42, 17)
        Me.SaturdayCHK.TabIndex = 5
        Me.SaturdayCHK.Text = "Sat"
        Me.SaturdayCHK.UseVisualStyleBackColor = True
        '
        'TuesdayCHK
        '
        Me.TuesdayCHK.AutoSize = True
        Me.TuesdayCHK.Location = New System.Drawing.Point(56, 4)
        Me.TuesdayCHK.Name = "TuesdayCHK"
        Me.TuesdayCHK.Size = New System.Drawing.Size(50, 17)
        Me.TuesdayCHK.TabIndex = 1
        Me.TuesdayCHK.Text = "Tues"
        Me.TuesdayCHK.UseVisualStyleBackColor = True
        '
        'WednesdayCHK
        '
        Me.WednesdayCHK.AutoSize = True
        Me.WednesdayCHK.Location = New System.Drawing.Point(112, 4)
        Me.WednesdayCHK.Name = "WednesdayCHK"
        Me.WednesdayCHK.Size = New System.Drawing.Size(49, 17)
        Me.WednesdayCHK.TabIndex = 2
        Me.WednesdayCHK.Text = "Wed"
        Me.WednesdayCHK.UseVisualStyleBackColor = True
        '
        'FridayCHK
        '
        Me.FridayCHK.AutoSize = True
        Me.FridayCHK.Location = New System.Drawing.Point(226, 4)
        Me.FridayCHK.Name = "FridayCHK"
        Me.FridayCHK.Size = New System.Drawing.Size(37, 17)
        Me.FridayCHK.TabIndex = 4
        Me.FridayCHK.Text = "Fri"
        Me.FridayCHK.UseVisualStyleBackColor = True
        '
        'ThursdayCHK
        '
        Me.ThursdayCHK.AutoSize = True
        Me.ThursdayCHK.Location = New System.Drawing.Point(167, 4)
        Me.ThursdayCHK.Name = "ThursdayCHK"
        Me.ThursdayCHK.Size = New System.Drawing.Size(53, 17)
        Me.ThursdayCHK.TabIndex = 3
        Me.ThursdayCHK.Text = "Thurs"
        Me.ThursdayCHK.UseVisualStyleBackColor = True
        '
        'MonthlyPane
        '
        Me.MonthlyPane.Controls.Add(Me.lblWeekOfMonth)
        Me.MonthlyPane.Controls.Add(Me.WeekOfMonthNumberCMB)
        Me.MonthlyPane.Controls.Add(Me.lblDayOfMonth)
        Me.MonthlyPane.Controls.Add(Me.WeekOfMonthRDO)
        Me.MonthlyPane.Controls.Add(Me.DayOfMonthRDO)
        Me.MonthlyPane.Location = New System.Drawing.Point(74, 16)
        Me.MonthlyPane.Name = "MonthlyPane"
        Me.MonthlyPane.Size = New System.Drawing.Size(280, 80)
        Me.MonthlyPane.TabIndex = 5
        '
        'lblWeekOfMonth
        '
        Me.lblWeekOfMonth.Location = New System.Drawing.Point(115, 28)
        Me.lblWeekOfMonth.Name = "lblWeekOfMonth"
        Me.lblWeekOfMonth.Size = New System.Drawing.Size(159, 13)
        Me.lblWeekOfMonth.TabIndex = 6
        Me.lblWeekOfMonth.Text = "of the month."
        '
        'WeekOfMonthNumberCMB
        '
        Me.WeekOfMonthNumberCMB.FormattingEnabled = True
        Me.WeekOfMonthNumberCMB.Items.AddRange(New Object() {"first", "second", "third", "fourth", "last"})
        Me.WeekOfMonthNumberCMB.Location = New System.Drawing.Point(49, 25)
        Me.WeekOfMonthNumberCMB.Name = "WeekOfMonthNumberCMB"
        Me.WeekOfMonthNumberCMB.Size = New System.Drawing.Size(60, 21)
        Me.WeekOfMonthNumberCMB.TabIndex = 4
        '
        'lblDayOfMonth
        '
        Me.lblDayOfMonth.Location = New System.Drawing.Point(49, 5)
        Me.lblDayOfMonth.Name = "lblDayOfMonth"
        Me.lblDayOfMonth.Size = New System.Drawing.Size(168, 13)
        Me.lblDayOfMonth.TabIndex = 3
        Me.lblDayOfMonth.Text = "of the month."
        '
        'WeekOfMonthRDO
        '
        Me.WeekOfMonthRDO.AutoSize = True
        Me.WeekOfMonthRDO.Location = New System.Drawing.Point(3, 26)
        Me.WeekOfMonthRDO.Name = "WeekOfMonthRDO"
        Me.WeekOfMonthRDO.Size = New System.Drawing.Size(44, 17)
        Me.WeekOfMonthRDO.TabIndex = 1
        Me.WeekOfMonthRDO.Text = "The"
        Me.WeekOfMonthRDO.UseVisualStyleBackColor = True
        '
        'DayOfMonthRDO
        '
        Me.DayOfMonthRDO.AutoSize = True
        Me.DayOfMonthRDO.Checked = True
        Me.DayOfMonthRDO.Location = New System.Drawing.Point(3, 3)
        Me.DayOfMonthRDO.Name = "DayOfMonthRDO"
        Me.DayOfMonthRDO.Size = New System.Drawing.Size(44, 17)
        Me.DayOfMonthRDO.TabIndex = 0
        Me.DayOfMonthRDO.TabStop = True
        Me.DayOfMonthRDO.Text = "Day"
        Me.DayOfMonthRDO.UseVisualStyleBackColor = True
        '
        'DailyRDO
        '
        Me.DailyRDO.AutoSize = True
        Me.DailyRDO.Checked = True
        Me.DailyRDO.Location = New System.Drawing.Point(6, 19)
        Me.DailyRDO.Name = "DailyRDO"
        Me.DailyRDO.Size = New System.Drawing.Size(48, 17)
        Me.DailyRDO.TabIndex = 0
        Me.DailyRDO.TabStop = True
        Me.DailyRDO.Text = "Daily"
        Me.DailyRDO.UseVisualStyleBackColor = True
        '
        'WeeklyRDO
        '
        Me.WeeklyRDO.AutoSize = True
        Me.WeeklyRDO.Location = New System.Drawing.Point(6, 42)
        Me.WeeklyRDO.Name = "WeeklyRDO"
        Me.WeeklyRDO.Size = New System.Drawing.Size(61, 17)
        Me.WeeklyRDO.TabIndex = 1
        Me.WeeklyRDO.Text = "Weekly"
        Me.WeeklyRDO.UseVisualStyleBackColor = True
        '
        'DayOfWeekTXT
        '
        Me.DayOfWeekTXT.Enabled = False
        Me.DayOfWeekTXT.Location = New System.Drawing.Point(70, 206)
        Me.DayOfWeekTXT.Name = "DayOfWeekTXT"
        Me.DayOfWeekTXT.Size = New System.Drawing.Size(87, 20)
        Me.DayOfWeekTXT.TabIndex = 7
        Me.DayOfWeekTXT.Visible = False
        '
        'DayOfMonthTXT
        '
        Me.DayOfMonthTXT.Enabled = False
        Me.DayOfMonthTXT.Location = New System.Drawing.Point(4, 206)
        Me.DayOfMonthTXT.MaxLength = 2
        Me.DayOfMonthTXT.Name = "DayOfMonthTXT"
        Me.DayOfMonthTXT.Size = New System.Drawing.Size(60, 20)
        Me.DayOfMonthTXT.TabIndex = 2
        Me.DayOfMonthTXT.Visible = False
        '
        'OKBTN
        '
        Me.OKBTN.Location = New System.Drawing.Point(220, 176)
        Me.OKBTN.Name = "OKBTN"
        Me.OKBTN.Size = New System.Drawing.Size(75, 23)
        Me.OKBTN.TabIndex = 4
        Me.OKBTN.Text = "&OK"
        Me.OKBTN.UseVisualStyleBackColor = True
        '
        'CancelBTN
        '
        Me.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBTN.Location = New System.Drawing.Point(301, 176)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 23)
        Me.CancelBTN.TabIndex = 5
        Me.CancelBTN.Text = "&Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'EndDateDTP
        '
        Me.EndDateDTP.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.EndDateDTP.Location = New System.Drawing.Point(82, 140)
        Me.EndDateDTP.Name = "EndDateDTP"
        Me.EndDateDTP.Size = New System.Drawing.Size(115, 20)
        Me.EndDateDTP.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 143)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "End date:"
        '
        'btnRemoveRecur
        '
        Me.btnRemoveRecur.Location = New System.Drawing.Point(10, 176)
        Me.btnRemoveRecur.Name = "btnRemoveRecur"
        Me.btnRemoveRecur.Size = New System.Drawing.Size(121, 23)
        Me.btnRemoveRecur.TabIndex = 6
        Me.btnRemoveRecur.Text = "&Remove Recurrence"
        Me.btnRemoveRecur.UseVisualStyleBackColor = True
        '
        'RecurrenceScreen
        '
        Me.AcceptButton = Me.OKBTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(386, 206)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnRemoveRecur)
        Me.Controls.Add(Me.DayOfWeekTXT)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.EndDateDTP)
        Me.Controls.Add(Me.CancelBTN)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.DayOfMonthTXT)
        Me.Controls.Add(Me.OKBTN)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "RecurrenceScreen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Appointment Recurrence"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.WeeklyPane.ResumeLayout(False)
        Me.DailyPane.ResumeLayout(False)
        Me.DailyPane.PerformLayout()
        Me.MonthlyPane.ResumeLayout(False)
        Me.MonthlyPane.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents DailyPane As System.Windows.Forms.Panel
    Friend WithEvents MonthlyPane As System.Windows.Forms.Panel
    Friend WithEvents lblWeekOfMonth As System.Windows.Forms.Label
    Friend WithEvents WeekOfMonthNumberCMB As System.Windows.Forms.ComboBox
    Friend WithEvents lblDayOfMonth As System.Windows.Forms.Label
    Friend WithEvents DayOfMonthTXT As System.Windows.Forms.TextBox
    Friend WithEvents WeekOfMonthRDO As System.Windows.Forms.RadioButton
    Friend WithEvents DayOfMonthRDO As System.Windows.Forms.RadioButton
    Friend WithEvents SundayCHK As System.Windows.Forms.CheckBox
    Friend WithEvents MondayCHK As System.Windows.Forms.CheckBox
    Friend WithEvents SaturdayCHK As System.Windows.Forms.CheckBox
    Friend WithEvents TuesdayCHK As System.Windows.Forms.CheckBox
    Friend WithEvents WednesdayCHK As System.Windows.Forms.CheckBox
    Friend WithEvents FridayCHK As System.Windows.Forms.CheckBox
    Friend WithEvents ThursdayCHK As System.Windows.Forms.CheckBox
    Friend WithEvents MonthlyRDO As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents DailyRDO As System.Windows.Forms.RadioButton
    Friend WithEvents WeeklyRDO As System.Windows.Forms.RadioButton
    Friend WithEvents OKBTN As System.Windows.Forms.Button
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
    Friend WithEvents EndDateDTP As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DayOfWeekTXT As System.Windows.Forms.TextBox
    Friend WithEvents btnRemoveRecur As System.Windows.Forms.Button
    Friend WithEvents WeeklyPane As System.Windows.Forms.Panel
    Friend WithEvents lblWeeklyMessage As System.Windows.Forms.Label
End Class
