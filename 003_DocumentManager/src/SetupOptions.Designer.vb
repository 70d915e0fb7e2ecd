<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetupOptions))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabelUI = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.EditCommonBTN = New System.Windows.Forms.Button()
        Me.SecureIDBtn = New System.Windows.Forms.Button()
        Me.SaveBTN = New System.Windows.Forms.Button()
        Me.CancelBTN = New System.Windows.Forms.Button()
        Me.DataPathTXT = New System.Windows.Forms.TextBox()
        Me.ScannersCMB = New System.Windows.Forms.ComboBox()
        Me.ScannerUICHK = New System.Windows.Forms.CheckBox()
        Me.BrowseBTN = New System.Windows.Forms.Button()
        Me.EFINTXT = New System.Windows.Forms.TextBox()
        Me.PasswordTXT = New System.Windows.Forms.TextBox()
        Me.EditStatusBTN = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.AcctTXT = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.StatusTXT = New System.Windows.Forms.TextBox()
        Me.CommonTXT = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.CurUserRDO = New System.Windows.Forms.RadioButton()
        Me.LocMachineRDO = New System.Windows.Forms.RadioButton()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(155, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Document Manager Data Path:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(109, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Use this scan device:"
        '
        'LabelUI
        '
        Me.LabelUI.AutoSize = True
        Me.LabelUI.Location = New System.Drawing.Point(12, 67)
        Me.LabelUI.Name = "LabelUI"
        Me.LabelUI.Size = New System.Drawing.Size(132, 13)
        Me.LabelUI.TabIndex = 2
        Me.LabelUI.Text = "Turn off scanner interface:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 107)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(123, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Common Documents list:"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(9, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(155, 32)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Secure customer folder names by truncating 9-digit IDs now:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(187, 47)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(31, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "EFIN"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(345, 47)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Password"
        '
        'EditCommonBTN
        '
        Me.EditCommonBTN.Location = New System.Drawing.Point(432, 102)
        Me.EditCommonBTN.Name = "EditCommonBTN"
        Me.EditCommonBTN.Size = New System.Drawing.Size(75, 23)
        Me.EditCommonBTN.TabIndex = 5
        Me.EditCommonBTN.Text = "S&how/Hide"
        Me.EditCommonBTN.UseVisualStyleBackColor = True
        '
        'SecureIDBtn
        '
        Me.SecureIDBtn.Location = New System.Drawing.Point(174, 0)
        Me.SecureIDBtn.Name = "SecureIDBtn"
        Me.SecureIDBtn.Size = New System.Drawing.Size(75, 23)
        Me.SecureIDBtn.TabIndex = 9
        Me.SecureIDBtn.Text = "Secure &IDs"
        Me.SecureIDBtn.UseVisualStyleBackColor = True
        '
        'SaveBTN
        '
        Me.SaveBTN.Location = New System.Drawing.Point(348, 84)
        Me.SaveBTN.Name = "SaveBTN"
        Me.SaveBTN.Size = New System.Drawing.Size(75, 23)
        Me.SaveBTN.TabIndex = 13
        Me.SaveBTN.Text = "&Save"
        Me.SaveBTN.UseVisualStyleBackColor = True
        '
        'CancelBTN
        '
        Me.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBTN.Location = New System.Drawing.Point(429, 84)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 23)
        Me.CancelBTN.TabIndex = 14
        Me.CancelBTN.Text = "&Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'DataPathTXT
        '
        Me.DataPathTXT.Location = New System.Drawing.Point(177, 6)
        Me.DataPathTXT.Name = "DataPathTXT"
        Me.DataPathTXT.Size = New System.Drawing.Size(249, 20)
        Me.DataPathTXT.TabIndex = 1
        '
        'ScannersCMB
        '
        Me.ScannersCMB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ScannersCMB.FormattingEnabled = True
        Me.ScannersCMB.Location = New System.Drawing.Point(177, 35)
        Me.ScannersCMB.Name = "ScannersCMB"
        Me.ScannersCMB.Size = New System.Drawing.Size(249, 21)
        Me.ScannersCMB.TabIndex = 3
        '
        'ScannerUICHK
        '
        Me.ScannerUICHK.AutoSize = True
        Me.ScannerUICHK.Location = New System.Drawing.Point(177, 67)
        Me.ScannerUICHK.Name = "ScannerUICHK"
        Me.ScannerUICHK.Size = New System.Drawing.Size(15, 14)
        Me.ScannerUICHK.TabIndex = 4
        Me.ScannerUICHK.UseVisualStyleBackColor = True
        '
        'BrowseBTN
        '
        Me.BrowseBTN.Location = New System.Drawing.Point(432, 4)
        Me.BrowseBTN.Name = "BrowseBTN"
        Me.BrowseBTN.Size = New System.Drawing.Size(75, 23)
        Me.BrowseBTN.TabIndex = 2
        Me.BrowseBTN.Text = "&Browse..."
        Me.BrowseBTN.UseVisualStyleBackColor = True
        '
        'EFINTXT
        '
        Me.EFINTXT.Location = New System.Drawing.Point(224, 44)
        Me.EFINTXT.Name = "EFINTXT"
        Me.EFINTXT.Size = New System.Drawing.Size(100, 20)
        Me.EFINTXT.TabIndex = 11
        '
        'PasswordTXT
        '
        Me.PasswordTXT.Location = New System.Drawing.Point(402, 44)
        Me.PasswordTXT.Name = "PasswordTXT"
        Me.PasswordTXT.Size = New System.Drawing.Size(100, 20)
        Me.PasswordTXT.TabIndex = 12
        Me.PasswordTXT.UseSystemPasswordChar = True
        '
        'EditStatusBTN
        '
        Me.EditStatusBTN.Location = New System.Drawing.Point(432, 2)
        Me.EditStatusBTN.Name = "EditStatusBTN"
        Me.EditStatusBTN.Size = New System.Drawing.Size(75, 23)
        Me.EditStatusBTN.TabIndex = 7
        Me.EditStatusBTN.Text = "Sh&ow/Hide"
        Me.EditStatusBTN.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(107, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Document Status list:"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CancelBTN)
        Me.Panel1.Controls.Add(Me.SaveBTN)
        Me.Panel1.Controls.Add(Me.AcctTXT)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.PasswordTXT)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.EFINTXT)
        Me.Panel1.Controls.Add(Me.SecureIDBtn)
        Me.Panel1.Location = New System.Drawing.Point(3, 85)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(505, 127)
        Me.Panel1.TabIndex = 21
        '
        'AcctTXT
        '
        Me.AcctTXT.Location = New System.Drawing.Point(72, 44)
        Me.AcctTXT.Name = "AcctTXT"
        Me.AcctTXT.Size = New System.Drawing.Size(100, 20)
        Me.AcctTXT.TabIndex = 10
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(9, 47)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(57, 13)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Account #"
        '
        'StatusTXT
        '
        Me.StatusTXT.Location = New System.Drawing.Point(71, 27)
        Me.StatusTXT.Multiline = True
        Me.StatusTXT.Name = "StatusTXT"
        Me.StatusTXT.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.StatusTXT.Size = New System.Drawing.Size(355, 51)
        Me.StatusTXT.TabIndex = 8
        '
        'CommonTXT
        '
        Me.CommonTXT.Location = New System.Drawing.Point(71, 123)
        Me.CommonTXT.Multiline = True
        Me.CommonTXT.Name = "CommonTXT"
        Me.CommonTXT.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.CommonTXT.Size = New System.Drawing.Size(355, 45)
        Me.CommonTXT.TabIndex = 6
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.Panel1)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.StatusTXT)
        Me.Panel2.Controls.Add(Me.EditStatusBTN)
        Me.Panel2.Location = New System.Drawing.Point(0, 174)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(520, 212)
        Me.Panel2.TabIndex = 18
        '
        'Label10
        '
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Location = New System.Drawing.Point(136, 13)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(292, 2)
        Me.Label10.TabIndex = 26
        '
        'Label9
        '
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(136, 114)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(292, 2)
        Me.Label9.TabIndex = 25
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'CurUserRDO
        '
        Me.CurUserRDO.AutoSize = True
        Me.CurUserRDO.Location = New System.Drawing.Point(177, 87)
        Me.CurUserRDO.Name = "CurUserRDO"
        Me.CurUserRDO.Size = New System.Drawing.Size(90, 17)
        Me.CurUserRDO.TabIndex = 26
        Me.CurUserRDO.TabStop = True
        Me.CurUserRDO.Text = "This user only"
        Me.CurUserRDO.UseVisualStyleBackColor = True
        Me.CurUserRDO.Visible = False
        '
        'LocMachineRDO
        '
        Me.LocMachineRDO.AutoSize = True
        Me.LocMachineRDO.Location = New System.Drawing.Point(273, 87)
        Me.LocMachineRDO.Name = "LocMachineRDO"
        Me.LocMachineRDO.Size = New System.Drawing.Size(142, 17)
        Me.LocMachineRDO.TabIndex = 27
        Me.LocMachineRDO.TabStop = True
        Me.LocMachineRDO.Text = "All users of this computer"
        Me.LocMachineRDO.UseVisualStyleBackColor = True
        Me.LocMachineRDO.Visible = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 89)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(121, 13)
        Me.Label11.TabIndex = 28
        Me.Label11.Text = "Save these settings for: "
        Me.Label11.Visible = False
        '
        'SetupOptions
        '
        Me.AcceptButton = Me.SaveBTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(518, 385)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.LocMachineRDO)
        Me.Controls.Add(Me.CurUserRDO)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabelUI)
        Me.Controls.Add(Me.ScannersCMB)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ScannerUICHK)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.DataPathTXT)
        Me.Controls.Add(Me.CommonTXT)
        Me.Controls.Add(Me.BrowseBTN)
        Me.Controls.Add(Me.EditCommonBTN)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SetupOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Document Manager Options"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelUI As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents EditCommonBTN As System.Windows.Forms.Button
    Friend WithEvents SecureIDBtn As System.Windows.Forms.Button
    Friend WithEvents SaveBTN As System.Windows.Forms.Button
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
    Friend WithEvents DataPathTXT As System.Windows.Forms.TextBox
    Friend WithEvents ScannersCMB As System.Windows.Forms.ComboBox
    Friend WithEvents ScannerUICHK As System.Windows.Forms.CheckBox
    Friend WithEvents BrowseBTN As System.Windows.Forms.Button
    Friend WithEvents EFINTXT As System.Windows.Forms.TextBox
    Friend WithEvents PasswordTXT As System.Windows.Forms.TextBox
    Friend WithEvents EditStatusBTN As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents StatusTXT As System.Windows.Forms.TextBox
    Friend WithEvents CommonTXT As System.Windows.Forms.TextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents AcctTXT As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CurUserRDO As System.Windows.Forms.RadioButton
    Friend WithEvents LocMachineRDO As System.Windows.Forms.RadioButton
    Friend WithEvents Label11 As System.Windows.Forms.Label
End Class
