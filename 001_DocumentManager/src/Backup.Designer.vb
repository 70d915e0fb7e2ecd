<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Backup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Backup))
        Me.Button1 = New System.Windows.Forms.Button
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.StartBTN = New System.Windows.Forms.Button
        Me.CloseBTN = New System.Windows.Forms.Button
        Me.HelpBTN = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.FolderNameLBL = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.EstimatedSizeLBL = New System.Windows.Forms.Label
        Me.SelectedRDO = New System.Windows.Forms.RadioButton
        Me.EntireRDO = New System.Windows.Forms.RadioButton
        Me.BackupNameTXT = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.RestoreSizeLBL = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.RestoreCMB = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.ProgressLBL = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.FreeSpaceLBL = New System.Windows.Forms.Label
        Me.LocationLBL = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.BackupTAB = New System.Windows.Forms.TabPage
        Me.RestoreTAB = New System.Windows.Forms.TabPage
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.BackgroundWorker2 = New System.ComponentModel.BackgroundWorker
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.BackupTAB.SuspendLayout()
        Me.RestoreTAB.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(4, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(24, 24)
        Me.Button1.TabIndex = 0
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 49)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(383, 30)
        Me.ProgressBar1.TabIndex = 1
        '
        'StartBTN
        '
        Me.StartBTN.Location = New System.Drawing.Point(227, 85)
        Me.StartBTN.Name = "StartBTN"
        Me.StartBTN.Size = New System.Drawing.Size(75, 23)
        Me.StartBTN.TabIndex = 2
        Me.StartBTN.Text = "&Start"
        Me.StartBTN.UseVisualStyleBackColor = True
        '
        'CloseBTN
        '
        Me.CloseBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseBTN.Location = New System.Drawing.Point(308, 85)
        Me.CloseBTN.Name = "CloseBTN"
        Me.CloseBTN.Size = New System.Drawing.Size(75, 23)
        Me.CloseBTN.TabIndex = 3
        Me.CloseBTN.Text = "&Close"
        Me.CloseBTN.UseVisualStyleBackColor = True
        '
        'HelpBTN
        '
        Me.HelpBTN.Location = New System.Drawing.Point(0, 85)
        Me.HelpBTN.Name = "HelpBTN"
        Me.HelpBTN.Size = New System.Drawing.Size(75, 23)
        Me.HelpBTN.TabIndex = 4
        Me.HelpBTN.Text = "&Help"
        Me.HelpBTN.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.FolderNameLBL)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.EstimatedSizeLBL)
        Me.Panel1.Controls.Add(Me.SelectedRDO)
        Me.Panel1.Controls.Add(Me.EntireRDO)
        Me.Panel1.Controls.Add(Me.BackupNameTXT)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Location = New System.Drawing.Point(9, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(366, 93)
        Me.Panel1.TabIndex = 5
        '
        'FolderNameLBL
        '
        Me.FolderNameLBL.AutoEllipsis = True
        Me.FolderNameLBL.AutoSize = True
        Me.FolderNameLBL.Location = New System.Drawing.Point(112, 45)
        Me.FolderNameLBL.Name = "FolderNameLBL"
        Me.FolderNameLBL.Size = New System.Drawing.Size(38, 13)
        Me.FolderNameLBL.TabIndex = 9
        Me.FolderNameLBL.Text = "Clients"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Backup Name:"
        '
        'EstimatedSizeLBL
        '
        Me.EstimatedSizeLBL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EstimatedSizeLBL.Location = New System.Drawing.Point(297, 67)
        Me.EstimatedSizeLBL.Name = "EstimatedSizeLBL"
        Me.EstimatedSizeLBL.Size = New System.Drawing.Size(68, 13)
        Me.EstimatedSizeLBL.TabIndex = 11
        Me.EstimatedSizeLBL.Text = "Calculating..."
        Me.EstimatedSizeLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SelectedRDO
        '
        Me.SelectedRDO.AutoSize = True
        Me.SelectedRDO.Location = New System.Drawing.Point(14, 43)
        Me.SelectedRDO.Name = "SelectedRDO"
        Me.SelectedRDO.Size = New System.Drawing.Size(102, 17)
        Me.SelectedRDO.TabIndex = 7
        Me.SelectedRDO.Text = "Selected Folder:"
        Me.SelectedRDO.UseVisualStyleBackColor = True
        '
        'EntireRDO
        '
        Me.EntireRDO.AutoSize = True
        Me.EntireRDO.Checked = True
        Me.EntireRDO.Location = New System.Drawing.Point(14, 65)
        Me.EntireRDO.Name = "EntireRDO"
        Me.EntireRDO.Size = New System.Drawing.Size(80, 17)
        Me.EntireRDO.TabIndex = 8
        Me.EntireRDO.TabStop = True
        Me.EntireRDO.Text = "Entire DDM"
        Me.EntireRDO.UseVisualStyleBackColor = True
        '
        'BackupNameTXT
        '
        Me.BackupNameTXT.Location = New System.Drawing.Point(96, 6)
        Me.BackupNameTXT.Name = "BackupNameTXT"
        Me.BackupNameTXT.Size = New System.Drawing.Size(213, 20)
        Me.BackupNameTXT.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(181, 67)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(119, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Estimated Backup Size:"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.RestoreSizeLBL)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.RestoreCMB)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Location = New System.Drawing.Point(6, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(366, 84)
        Me.Panel2.TabIndex = 0
        '
        'RestoreSizeLBL
        '
        Me.RestoreSizeLBL.Location = New System.Drawing.Point(309, 67)
        Me.RestoreSizeLBL.Name = "RestoreSizeLBL"
        Me.RestoreSizeLBL.Size = New System.Drawing.Size(59, 13)
        Me.RestoreSizeLBL.TabIndex = 4
        Me.RestoreSizeLBL.Text = "6.4 MB"
        Me.RestoreSizeLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(139, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Select A Backup to Restore"
        '
        'RestoreCMB
        '
        Me.RestoreCMB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RestoreCMB.FormattingEnabled = True
        Me.RestoreCMB.Location = New System.Drawing.Point(20, 26)
        Me.RestoreCMB.Name = "RestoreCMB"
        Me.RestoreCMB.Size = New System.Drawing.Size(294, 21)
        Me.RestoreCMB.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(233, 67)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Restore Size:"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.ProgressLBL)
        Me.Panel3.Controls.Add(Me.ProgressBar1)
        Me.Panel3.Controls.Add(Me.HelpBTN)
        Me.Panel3.Controls.Add(Me.CloseBTN)
        Me.Panel3.Controls.Add(Me.StartBTN)
        Me.Panel3.Location = New System.Drawing.Point(0, 153)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(383, 111)
        Me.Panel3.TabIndex = 0
        '
        'ProgressLBL
        '
        Me.ProgressLBL.Location = New System.Drawing.Point(1, 1)
        Me.ProgressLBL.Name = "ProgressLBL"
        Me.ProgressLBL.Size = New System.Drawing.Size(380, 45)
        Me.ProgressLBL.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(31, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Location:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(252, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Free Space:"
        '
        'FreeSpaceLBL
        '
        Me.FreeSpaceLBL.AutoSize = True
        Me.FreeSpaceLBL.Location = New System.Drawing.Point(336, 18)
        Me.FreeSpaceLBL.Name = "FreeSpaceLBL"
        Me.FreeSpaceLBL.Size = New System.Drawing.Size(46, 13)
        Me.FreeSpaceLBL.TabIndex = 8
        Me.FreeSpaceLBL.Text = "14.1 GB"
        Me.FreeSpaceLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LocationLBL
        '
        Me.LocationLBL.AutoSize = True
        Me.LocationLBL.Location = New System.Drawing.Point(77, 18)
        Me.LocationLBL.Name = "LocationLBL"
        Me.LocationLBL.Size = New System.Drawing.Size(84, 13)
        Me.LocationLBL.TabIndex = 9
        Me.LocationLBL.Text = "C:\backupfolder"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.BackupTAB)
        Me.TabControl1.Controls.Add(Me.RestoreTAB)
        Me.TabControl1.Location = New System.Drawing.Point(4, 42)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(383, 109)
        Me.TabControl1.TabIndex = 1
        '
        'BackupTAB
        '
        Me.BackupTAB.BackColor = System.Drawing.SystemColors.Control
        Me.BackupTAB.Controls.Add(Me.Panel1)
        Me.BackupTAB.Location = New System.Drawing.Point(4, 22)
        Me.BackupTAB.Name = "BackupTAB"
        Me.BackupTAB.Padding = New System.Windows.Forms.Padding(3)
        Me.BackupTAB.Size = New System.Drawing.Size(375, 83)
        Me.BackupTAB.TabIndex = 0
        Me.BackupTAB.Text = "Backup"
        '
        'RestoreTAB
        '
        Me.RestoreTAB.BackColor = System.Drawing.SystemColors.Control
        Me.RestoreTAB.Controls.Add(Me.Panel2)
        Me.RestoreTAB.Location = New System.Drawing.Point(4, 22)
        Me.RestoreTAB.Name = "RestoreTAB"
        Me.RestoreTAB.Padding = New System.Windows.Forms.Padding(3)
        Me.RestoreTAB.Size = New System.Drawing.Size(375, 83)
        Me.RestoreTAB.TabIndex = 1
        Me.RestoreTAB.Text = "Restore"
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'BackgroundWorker2
        '
        Me.BackgroundWorker2.WorkerReportsProgress = True
        Me.BackgroundWorker2.WorkerSupportsCancellation = True
        '
        'Backup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseBTN
        Me.ClientSize = New System.Drawing.Size(389, 266)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.LocationLBL)
        Me.Controls.Add(Me.FreeSpaceLBL)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(200, 42)
        Me.Name = "Backup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Backup"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.BackupTAB.ResumeLayout(False)
        Me.RestoreTAB.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents StartBTN As System.Windows.Forms.Button
    Friend WithEvents CloseBTN As System.Windows.Forms.Button
    Friend WithEvents HelpBTN As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents ProgressLBL As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FreeSpaceLBL As System.Windows.Forms.Label
    Friend WithEvents LocationLBL As System.Windows.Forms.Label
    Friend WithEvents RestoreSizeLBL As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents RestoreCMB As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents BackupTAB As System.Windows.Forms.TabPage
    Friend WithEvents RestoreTAB As System.Windows.Forms.TabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents EstimatedSizeLBL As System.Windows.Forms.Label
    Friend WithEvents SelectedRDO As System.Windows.Forms.RadioButton
    Friend WithEvents EntireRDO As System.Windows.Forms.RadioButton
    Friend WithEvents FolderNameLBL As System.Windows.Forms.Label
    Friend WithEvents BackupNameTXT As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker

End Class
