<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DortemexStatus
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DortemexStatus))
        Me.JobsLVW = New System.Windows.Forms.ListView()
        Me.ClientIDHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ClientNameHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.StatusHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DateSentHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DateDownloadedHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ProductHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TokensHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.FullPathHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ReDownloadStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RedownloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TokensAvailableLBL = New System.Windows.Forms.Label()
        Me.TokensUsedLBL = New System.Windows.Forms.Label()
        Me.TokensTotalLBL = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DownloadBTN = New System.Windows.Forms.Button()
        Me.RefreshBTN = New System.Windows.Forms.Button()
        Me.CheckAllCBK = New System.Windows.Forms.CheckBox()
        Me.ExitBTN = New System.Windows.Forms.Button()
        Me.ShowCompleteCHK = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SubmitBTN = New System.Windows.Forms.Button()
        Me.SavedJobsLVW = New System.Windows.Forms.ListView()
        Me.CheckHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.CNameHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ReadyHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.JobTypeHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DateHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.UserHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.EstTokenHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.FilePathHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SavedJobsCNTXT = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LoadJobCNTXT = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveJobCNTXT = New System.Windows.Forms.ToolStripMenuItem()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.WhichClientCMB = New System.Windows.Forms.ComboBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ReadyBTN = New System.Windows.Forms.Button()
        Me.DuplexCHK = New System.Windows.Forms.CheckBox()
        Me.ScanBTN = New System.Windows.Forms.Button()
        Me.EmailTXT = New System.Windows.Forms.TextBox()
        Me.EmailCHK = New System.Windows.Forms.CheckBox()
        Me.RemoveFilesBTN = New System.Windows.Forms.Button()
        Me.AddFilesBTN = New System.Windows.Forms.Button()
        Me.FilestosubmitLBX = New System.Windows.Forms.ListBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TokensNeededLBL = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TokensLeftLBL = New System.Windows.Forms.Label()
        Me.TokensUsedLBL2 = New System.Windows.Forms.Label()
        Me.TokensBoughtLBL = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PopulateCHK = New System.Windows.Forms.CheckBox()
        Me.HelpLink = New System.Windows.Forms.LinkLabel()
        Me.TradesCHK = New System.Windows.Forms.CheckBox()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.AddFilesDLG = New System.Windows.Forms.OpenFileDialog()
        Me.BackgroundWorker2 = New System.ComponentModel.BackgroundWorker()
        Me.ReDownloadStrip.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SavedJobsCNTXT.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'JobsLVW
        '
        Me.JobsLVW.CheckBoxes = True
        Me.JobsLVW.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ClientIDHDR, Me.ClientNameHDR, Me.StatusHDR, Me.DateSentHDR, Me.DateDownloadedHDR, Me.ProductHDR, Me.TokensHDR, Me.FullPathHDR})
        Me.JobsLVW.ContextMenuStrip = Me.ReDownloadStrip
        Me.JobsLVW.FullRowSelect = True
        Me.JobsLVW.GridLines = True
        Me.JobsLVW.Location = New System.Drawing.Point(5, 102)
        Me.JobsLVW.Name = "JobsLVW"
        Me.JobsLVW.OwnerDraw = True
        Me.JobsLVW.Size = New System.Drawing.Size(613, 374)
        Me.JobsLVW.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.JobsLVW.TabIndex = 3
        Me.JobsLVW.UseCompatibleStateImageBehavior = False
        Me.JobsLVW.View = System.Windows.Forms.View.Details
        '
        'ClientIDHDR
        '
        Me.ClientIDHDR.Text = "      ID"
        Me.ClientIDHDR.Width = 56
        '
        'ClientNameHDR
        '
        Me.ClientNameHDR.Text = "Client Name"
        Me.ClientNameHDR.Width = 155
        '
        'StatusHDR
        '
        Me.StatusHDR.Text = "Status"
        Me.StatusHDR.Width = 73
        '
        'DateSentHDR
        '
        Me.DateSentHDR.Text = "Date Sent"
        Me.DateSentHDR.Width = 74
        '
        'DateDownloadedHDR
        '
        Me.DateDownloadedHDR.Text = "Date Downloaded"
        Me.DateDownloadedHDR.Width = 97
        '
        'ProductHDR
        '
        Me.ProductHDR.Text = "Product"
        Me.ProductHDR.Width = 87
        '
        'TokensHDR
        '
        Me.TokensHDR.Text = "Tokens"
        Me.TokensHDR.Width = 48
        '
        'FullPathHDR
        '
        Me.FullPathHDR.Text = ""
        Me.FullPathHDR.Width = 0
        '
        'ReDownloadStrip
        '
        Me.ReDownloadStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RedownloadToolStripMenuItem})
        Me.ReDownloadStrip.Name = "ReDownloadStrip"
        Me.ReDownloadStrip.Size = New System.Drawing.Size(146, 26)
        '
        'RedownloadToolStripMenuItem
        '
        Me.RedownloadToolStripMenuItem.Name = "RedownloadToolStripMenuItem"
        Me.RedownloadToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.RedownloadToolStripMenuItem.Text = "Re-download"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TokensAvailableLBL)
        Me.GroupBox1.Controls.Add(Me.TokensUsedLBL)
        Me.GroupBox1.Controls.Add(Me.TokensTotalLBL)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(475, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(143, 90)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Token Information"
        '
        'TokensAvailableLBL
        '
        Me.TokensAvailableLBL.AutoSize = True
        Me.TokensAvailableLBL.Location = New System.Drawing.Point(109, 60)
        Me.TokensAvailableLBL.Name = "TokensAvailableLBL"
        Me.TokensAvailableLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensAvailableLBL.TabIndex = 5
        Me.TokensAvailableLBL.Text = "0"
        '
        'TokensUsedLBL
        '
        Me.TokensUsedLBL.AutoSize = True
        Me.TokensUsedLBL.Location = New System.Drawing.Point(109, 38)
        Me.TokensUsedLBL.Name = "TokensUsedLBL"
        Me.TokensUsedLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensUsedLBL.TabIndex = 4
        Me.TokensUsedLBL.Text = "0"
        '
        'TokensTotalLBL
        '
        Me.TokensTotalLBL.AutoSize = True
        Me.TokensTotalLBL.Location = New System.Drawing.Point(109, 16)
        Me.TokensTotalLBL.Name = "TokensTotalLBL"
        Me.TokensTotalLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensTotalLBL.TabIndex = 3
        Me.TokensTotalLBL.Text = "0"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Tokens Available:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Tokens Used:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Tokens Purchased:"
        '
        'DownloadBTN
        '
        Me.DownloadBTN.Location = New System.Drawing.Point(381, 501)
        Me.DownloadBTN.Name = "DownloadBTN"
        Me.DownloadBTN.Size = New System.Drawing.Size(75, 23)
        Me.DownloadBTN.TabIndex = 4
        Me.DownloadBTN.Text = "&Download"
        Me.DownloadBTN.UseVisualStyleBackColor = True
        '
        'RefreshBTN
        '
        Me.RefreshBTN.Location = New System.Drawing.Point(462, 501)
        Me.RefreshBTN.Name = "RefreshBTN"
        Me.RefreshBTN.Size = New System.Drawing.Size(75, 23)
        Me.RefreshBTN.TabIndex = 5
        Me.RefreshBTN.Text = "&Refresh"
        Me.RefreshBTN.UseVisualStyleBackColor = True
        '
        'CheckAllCBK
        '
        Me.CheckAllCBK.AutoSize = True
        Me.CheckAllCBK.Location = New System.Drawing.Point(10, 109)
        Me.CheckAllCBK.Name = "CheckAllCBK"
        Me.CheckAllCBK.Size = New System.Drawing.Size(15, 14)
        Me.CheckAllCBK.TabIndex = 2
        Me.CheckAllCBK.UseVisualStyleBackColor = True
        '
        'ExitBTN
        '
        Me.ExitBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ExitBTN.Location = New System.Drawing.Point(543, 501)
        Me.ExitBTN.Name = "ExitBTN"
        Me.ExitBTN.Size = New System.Drawing.Size(75, 23)
        Me.ExitBTN.TabIndex = 6
        Me.ExitBTN.Text = "E&xit"
        Me.ExitBTN.UseVisualStyleBackColor = True
        '
        'ShowCompleteCHK
        '
        Me.ShowCompleteCHK.AutoSize = True
        Me.ShowCompleteCHK.Checked = True
        Me.ShowCompleteCHK.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowCompleteCHK.Location = New System.Drawing.Point(245, 79)
        Me.ShowCompleteCHK.Name = "ShowCompleteCHK"
        Me.ShowCompleteCHK.Size = New System.Drawing.Size(131, 17)
        Me.ShowCompleteCHK.TabIndex = 1
        Me.ShowCompleteCHK.Text = "Hide downloaded jobs"
        Me.ShowCompleteCHK.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(183, 479)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(248, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Right click on downloaded jobs to download again."
        '
        'BackgroundWorker1
        '
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(634, 559)
        Me.TabControl1.TabIndex = 10
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.SubmitBTN)
        Me.TabPage2.Controls.Add(Me.SavedJobsLVW)
        Me.TabPage2.Controls.Add(Me.LinkLabel1)
        Me.TabPage2.Controls.Add(Me.WhichClientCMB)
        Me.TabPage2.Controls.Add(Me.Button2)
        Me.TabPage2.Controls.Add(Me.ReadyBTN)
        Me.TabPage2.Controls.Add(Me.DuplexCHK)
        Me.TabPage2.Controls.Add(Me.ScanBTN)
        Me.TabPage2.Controls.Add(Me.EmailTXT)
        Me.TabPage2.Controls.Add(Me.EmailCHK)
        Me.TabPage2.Controls.Add(Me.RemoveFilesBTN)
        Me.TabPage2.Controls.Add(Me.AddFilesBTN)
        Me.TabPage2.Controls.Add(Me.FilestosubmitLBX)
        Me.TabPage2.Controls.Add(Me.Label19)
        Me.TabPage2.Controls.Add(Me.Label15)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(626, 533)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Submit Jobs"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(418, 334)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(115, 13)
        Me.Label8.TabIndex = 39
        Me.Label8.Text = "Mark as ready to send:"
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(3, 355)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(611, 2)
        Me.Label7.TabIndex = 38
        '
        'SubmitBTN
        '
        Me.SubmitBTN.Location = New System.Drawing.Point(458, 500)
        Me.SubmitBTN.Name = "SubmitBTN"
        Me.SubmitBTN.Size = New System.Drawing.Size(75, 23)
        Me.SubmitBTN.TabIndex = 37
        Me.SubmitBTN.Text = "&Submit"
        Me.SubmitBTN.UseVisualStyleBackColor = True
        '
        'SavedJobsLVW
        '
        Me.SavedJobsLVW.CheckBoxes = True
        Me.SavedJobsLVW.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CheckHDR, Me.CNameHDR, Me.ReadyHDR, Me.JobTypeHDR, Me.DateHDR, Me.UserHDR, Me.EstTokenHDR, Me.FilePathHDR})
        Me.SavedJobsLVW.ContextMenuStrip = Me.SavedJobsCNTXT
        Me.SavedJobsLVW.FullRowSelect = True
        Me.SavedJobsLVW.GridLines = True
        Me.SavedJobsLVW.Location = New System.Drawing.Point(6, 378)
        Me.SavedJobsLVW.MultiSelect = False
        Me.SavedJobsLVW.Name = "SavedJobsLVW"
        Me.SavedJobsLVW.OwnerDraw = True
        Me.SavedJobsLVW.Size = New System.Drawing.Size(608, 116)
        Me.SavedJobsLVW.TabIndex = 36
        Me.SavedJobsLVW.UseCompatibleStateImageBehavior = False
        Me.SavedJobsLVW.View = System.Windows.Forms.View.Details
        '
        'CheckHDR
        '
        Me.CheckHDR.Text = " "
        Me.CheckHDR.Width = 20
        '
        'CNameHDR
        '
        Me.CNameHDR.Text = "Client Name"
        Me.CNameHDR.Width = 200
        '
        'ReadyHDR
        '
        Me.ReadyHDR.Text = "Ready"
        Me.ReadyHDR.Width = 45
        '
        'JobTypeHDR
        '
        Me.JobTypeHDR.Text = "Job Type"
        Me.JobTypeHDR.Width = 120
        '
        'DateHDR
        '
        Me.DateHDR.Text = "Date Created"
        Me.DateHDR.Width = 80
        '
        'UserHDR
        '
        Me.UserHDR.Text = "User"
        Me.UserHDR.Width = 50
        '
        'EstTokenHDR
        '
        Me.EstTokenHDR.Text = "Est. Tokens"
        Me.EstTokenHDR.Width = 80
        '
        'FilePathHDR
        '
        Me.FilePathHDR.Text = "FilePath"
        Me.FilePathHDR.Width = 0
        '
        'SavedJobsCNTXT
        '
        Me.SavedJobsCNTXT.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadJobCNTXT, Me.RemoveJobCNTXT})
        Me.SavedJobsCNTXT.Name = "SavedJobsCNTXT"
        Me.SavedJobsCNTXT.Size = New System.Drawing.Size(118, 48)
        '
        'LoadJobCNTXT
        '
        Me.LoadJobCNTXT.Name = "LoadJobCNTXT"
        Me.LoadJobCNTXT.Size = New System.Drawing.Size(117, 22)
        Me.LoadJobCNTXT.Text = "Load"
        '
        'RemoveJobCNTXT
        '
        Me.RemoveJobCNTXT.Name = "RemoveJobCNTXT"
        Me.RemoveJobCNTXT.Size = New System.Drawing.Size(117, 22)
        Me.RemoveJobCNTXT.Text = "Remove"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(3, 3)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(122, 13)
        Me.LinkLabel1.TabIndex = 30
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Click to read instuctions."
        '
        'WhichClientCMB
        '
        Me.WhichClientCMB.AllowDrop = True
        Me.WhichClientCMB.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.WhichClientCMB.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.WhichClientCMB.FormatString = "{200}"
        Me.WhichClientCMB.FormattingEnabled = True
        Me.WhichClientCMB.Location = New System.Drawing.Point(54, 23)
        Me.WhichClientCMB.Name = "WhichClientCMB"
        Me.WhichClientCMB.Size = New System.Drawing.Size(407, 21)
        Me.WhichClientCMB.Sorted = True
        Me.WhichClientCMB.TabIndex = 34
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(539, 500)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 33
        Me.Button2.Text = "E&xit"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'ReadyBTN
        '
        Me.ReadyBTN.Location = New System.Drawing.Point(539, 329)
        Me.ReadyBTN.Name = "ReadyBTN"
        Me.ReadyBTN.Size = New System.Drawing.Size(75, 23)
        Me.ReadyBTN.TabIndex = 30
        Me.ReadyBTN.Text = "&Ready"
        Me.ReadyBTN.UseVisualStyleBackColor = True
        '
        'DuplexCHK
        '
        Me.DuplexCHK.Location = New System.Drawing.Point(548, 236)
        Me.DuplexCHK.Name = "DuplexCHK"
        Me.DuplexCHK.Size = New System.Drawing.Size(74, 32)
        Me.DuplexCHK.TabIndex = 26
        Me.DuplexCHK.Text = "Duplex Scanning"
        Me.DuplexCHK.UseVisualStyleBackColor = True
        '
        'ScanBTN
        '
        Me.ScanBTN.Location = New System.Drawing.Point(539, 212)
        Me.ScanBTN.Name = "ScanBTN"
        Me.ScanBTN.Size = New System.Drawing.Size(75, 23)
        Me.ScanBTN.TabIndex = 25
        Me.ScanBTN.Text = "Sca&n"
        Me.ScanBTN.UseVisualStyleBackColor = True
        '
        'EmailTXT
        '
        Me.EmailTXT.Location = New System.Drawing.Point(182, 310)
        Me.EmailTXT.Name = "EmailTXT"
        Me.EmailTXT.Size = New System.Drawing.Size(351, 20)
        Me.EmailTXT.TabIndex = 22
        '
        'EmailCHK
        '
        Me.EmailCHK.AutoSize = True
        Me.EmailCHK.Location = New System.Drawing.Point(6, 310)
        Me.EmailCHK.Name = "EmailCHK"
        Me.EmailCHK.Size = New System.Drawing.Size(179, 17)
        Me.EmailCHK.TabIndex = 21
        Me.EmailCHK.Text = "Send e-mail when job is done to:"
        Me.EmailCHK.UseVisualStyleBackColor = True
        '
        'RemoveFilesBTN
        '
        Me.RemoveFilesBTN.Location = New System.Drawing.Point(539, 281)
        Me.RemoveFilesBTN.Name = "RemoveFilesBTN"
        Me.RemoveFilesBTN.Size = New System.Drawing.Size(75, 23)
        Me.RemoveFilesBTN.TabIndex = 27
        Me.RemoveFilesBTN.Text = "&Remove"
        Me.RemoveFilesBTN.UseVisualStyleBackColor = True
        '
        'AddFilesBTN
        '
        Me.AddFilesBTN.Location = New System.Drawing.Point(539, 183)
        Me.AddFilesBTN.Name = "AddFilesBTN"
        Me.AddFilesBTN.Size = New System.Drawing.Size(75, 23)
        Me.AddFilesBTN.TabIndex = 24
        Me.AddFilesBTN.Text = "&Add Files"
        Me.AddFilesBTN.UseVisualStyleBackColor = True
        '
        'FilestosubmitLBX
        '
        Me.FilestosubmitLBX.FormattingEnabled = True
        Me.FilestosubmitLBX.Location = New System.Drawing.Point(6, 183)
        Me.FilestosubmitLBX.Name = "FilestosubmitLBX"
        Me.FilestosubmitLBX.Size = New System.Drawing.Size(527, 121)
        Me.FilestosubmitLBX.TabIndex = 23
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(3, 167)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(115, 13)
        Me.Label19.TabIndex = 20
        Me.Label19.Text = "Files to submit with job:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(3, 26)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(45, 13)
        Me.Label15.TabIndex = 14
        Me.Label15.Text = "Job For:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TokensNeededLBL)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.TokensLeftLBL)
        Me.GroupBox2.Controls.Add(Me.TokensUsedLBL2)
        Me.GroupBox2.Controls.Add(Me.TokensBoughtLBL)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Location = New System.Drawing.Point(467, 50)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(145, 114)
        Me.GroupBox2.TabIndex = 13
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Token Information"
        '
        'TokensNeededLBL
        '
        Me.TokensNeededLBL.AutoSize = True
        Me.TokensNeededLBL.Location = New System.Drawing.Point(110, 87)
        Me.TokensNeededLBL.Name = "TokensNeededLBL"
        Me.TokensNeededLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensNeededLBL.TabIndex = 8
        Me.TokensNeededLBL.Text = "1"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 87)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(87, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Tokens Needed:"
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.Location = New System.Drawing.Point(10, 75)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 1)
        Me.Label6.TabIndex = 6
        '
        'TokensLeftLBL
        '
        Me.TokensLeftLBL.AutoSize = True
        Me.TokensLeftLBL.Location = New System.Drawing.Point(109, 56)
        Me.TokensLeftLBL.Name = "TokensLeftLBL"
        Me.TokensLeftLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensLeftLBL.TabIndex = 5
        Me.TokensLeftLBL.Text = "0"
        '
        'TokensUsedLBL2
        '
        Me.TokensUsedLBL2.AutoSize = True
        Me.TokensUsedLBL2.Location = New System.Drawing.Point(109, 37)
        Me.TokensUsedLBL2.Name = "TokensUsedLBL2"
        Me.TokensUsedLBL2.Size = New System.Drawing.Size(13, 13)
        Me.TokensUsedLBL2.TabIndex = 4
        Me.TokensUsedLBL2.Text = "0"
        '
        'TokensBoughtLBL
        '
        Me.TokensBoughtLBL.AutoSize = True
        Me.TokensBoughtLBL.Location = New System.Drawing.Point(109, 15)
        Me.TokensBoughtLBL.Name = "TokensBoughtLBL"
        Me.TokensBoughtLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensBoughtLBL.TabIndex = 3
        Me.TokensBoughtLBL.Text = "0"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(5, 56)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(91, 13)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Tokens available:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 37)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 13)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Tokens used:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(5, 15)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(99, 13)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Tokens purchased:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.PopulateCHK)
        Me.GroupBox3.Controls.Add(Me.HelpLink)
        Me.GroupBox3.Controls.Add(Me.TradesCHK)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 50)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(455, 114)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Job Options"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(23, 37)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(140, 13)
        Me.Label13.TabIndex = 11
        Me.Label13.Text = "Organize document (default)"
        '
        'PopulateCHK
        '
        Me.PopulateCHK.AutoSize = True
        Me.PopulateCHK.Location = New System.Drawing.Point(6, 55)
        Me.PopulateCHK.Name = "PopulateCHK"
        Me.PopulateCHK.Size = New System.Drawing.Size(281, 17)
        Me.PopulateCHK.TabIndex = 1
        Me.PopulateCHK.Text = "Populate (includes tax data import) (1 additional token)"
        Me.PopulateCHK.UseVisualStyleBackColor = True
        '
        'HelpLink
        '
        Me.HelpLink.AutoSize = True
        Me.HelpLink.Location = New System.Drawing.Point(6, 16)
        Me.HelpLink.Name = "HelpLink"
        Me.HelpLink.Size = New System.Drawing.Size(120, 13)
        Me.HelpLink.TabIndex = 10
        Me.HelpLink.TabStop = True
        Me.HelpLink.Text = "Which option to choose"
        '
        'TradesCHK
        '
        Me.TradesCHK.Location = New System.Drawing.Point(6, 74)
        Me.TradesCHK.Name = "TradesCHK"
        Me.TradesCHK.Size = New System.Drawing.Size(300, 40)
        Me.TradesCHK.TabIndex = 2
        Me.TradesCHK.Text = "Trades (includes Sch. D import file) (1 additional token per 50 trades)"
        Me.TradesCHK.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.DownloadBTN)
        Me.TabPage1.Controls.Add(Me.RefreshBTN)
        Me.TabPage1.Controls.Add(Me.CheckAllCBK)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.ExitBTN)
        Me.TabPage1.Controls.Add(Me.ShowCompleteCHK)
        Me.TabPage1.Controls.Add(Me.JobsLVW)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(626, 533)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Job Status"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(640, 193)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(341, 23)
        Me.Label21.TabIndex = 29
        Me.Label21.Text = "Step 5:  Click ""Save"" once all files have been added to this clients"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(640, 59)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(356, 13)
        Me.Label16.TabIndex = 17
        Me.Label16.Text = "Step 1:  Click ""Select Client"" to select or change which client needs a job."
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(640, 112)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(452, 34)
        Me.Label18.TabIndex = 19
        Me.Label18.Text = "Step 3: Select ""Add Files"" to browse for PDF documents; you may also select ""Scan""" &
    " to scan client documents now."
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(640, 82)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(452, 30)
        Me.Label17.TabIndex = 18
        Me.Label17.Text = "Step 2: Select the job types desired (by default, all Jobs begin with Organize) " &
    " You may select Populate or Trades or both."
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(640, 9)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(480, 34)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = resources.GetString("Label12.Text")
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(640, 155)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(452, 26)
        Me.Label20.TabIndex = 28
        Me.Label20.Text = "Step 4 (Optional):  To receive an e-mail once the job is complete, mark the box a" &
    "nd enter your email address."
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(640, 216)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(452, 27)
        Me.Label22.TabIndex = 34
        Me.Label22.Text = "Step 6: Submit selected jobs.  You may unselect a job or right-click and delete a" &
    " job that is not ready to submit."
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(640, 252)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(410, 49)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "Once a job is completed, it is available to download.  To show previously downloa" &
    "ded jobs, clear the ""Hide downloaded jobs"" box."
        '
        'AddFilesDLG
        '
        Me.AddFilesDLG.Filter = "PDF files|*.pdf"
        Me.AddFilesDLG.Multiselect = True
        '
        'BackgroundWorker2
        '
        Me.BackgroundWorker2.WorkerReportsProgress = True
        '
        'DortemexStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ExitBTN
        Me.ClientSize = New System.Drawing.Size(632, 558)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label12)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DortemexStatus"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DorteMex"
        Me.ReDownloadStrip.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.SavedJobsCNTXT.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents JobsLVW As System.Windows.Forms.ListView
    Friend WithEvents ClientNameHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents StatusHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents ClientIDHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents DateSentHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents ProductHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents TokensHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TokensAvailableLBL As System.Windows.Forms.Label
    Friend WithEvents TokensUsedLBL As System.Windows.Forms.Label
    Friend WithEvents TokensTotalLBL As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DownloadBTN As System.Windows.Forms.Button
    Friend WithEvents RefreshBTN As System.Windows.Forms.Button
    Friend WithEvents CheckAllCBK As System.Windows.Forms.CheckBox
    Friend WithEvents ExitBTN As System.Windows.Forms.Button
    Friend WithEvents ShowCompleteCHK As System.Windows.Forms.CheckBox
    Friend WithEvents DateDownloadedHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents FullPathHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents ReDownloadStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RedownloadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents PopulateCHK As System.Windows.Forms.CheckBox
    Friend WithEvents HelpLink As System.Windows.Forms.LinkLabel
    Friend WithEvents TradesCHK As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TokensNeededLBL As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TokensLeftLBL As System.Windows.Forms.Label
    Friend WithEvents TokensUsedLBL2 As System.Windows.Forms.Label
    Friend WithEvents TokensBoughtLBL As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ReadyBTN As System.Windows.Forms.Button
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents DuplexCHK As System.Windows.Forms.CheckBox
    Friend WithEvents ScanBTN As System.Windows.Forms.Button
    Friend WithEvents EmailTXT As System.Windows.Forms.TextBox
    Friend WithEvents EmailCHK As System.Windows.Forms.CheckBox
    Friend WithEvents RemoveFilesBTN As System.Windows.Forms.Button
    Friend WithEvents AddFilesBTN As System.Windows.Forms.Button
    Friend WithEvents FilestosubmitLBX As System.Windows.Forms.ListBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents AddFilesDLG As System.Windows.Forms.OpenFileDialog
    Friend WithEvents WhichClientCMB As System.Windows.Forms.ComboBox
    Friend WithEvents SubmitBTN As System.Windows.Forms.Button
    Friend WithEvents SavedJobsLVW As System.Windows.Forms.ListView
    Friend WithEvents CheckHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents CNameHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents JobTypeHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents DateHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents UserHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents EstTokenHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker
    Friend WithEvents SavedJobsCNTXT As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LoadJobCNTXT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveJobCNTXT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadyHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents FilePathHDR As System.Windows.Forms.ColumnHeader
End Class
