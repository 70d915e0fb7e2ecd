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
        Me.ReDownloadStrip.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'JobsLVW
        '
        Me.JobsLVW.CheckBoxes = True
        Me.JobsLVW.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ClientIDHDR, Me.ClientNameHDR, Me.StatusHDR, Me.DateSentHDR, Me.DateDownloadedHDR, Me.ProductHDR, Me.TokensHDR, Me.FullPathHDR})
        Me.JobsLVW.ContextMenuStrip = Me.ReDownloadStrip
        Me.JobsLVW.FullRowSelect = True
        Me.JobsLVW.GridLines = True
        Me.JobsLVW.Location = New System.Drawing.Point(12, 108)
        Me.JobsLVW.Name = "JobsLVW"
        Me.JobsLVW.OwnerDraw = True
        Me.JobsLVW.Size = New System.Drawing.Size(617, 208)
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
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(145, 90)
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
        Me.DownloadBTN.Location = New System.Drawing.Point(554, 12)
        Me.DownloadBTN.Name = "DownloadBTN"
        Me.DownloadBTN.Size = New System.Drawing.Size(75, 23)
        Me.DownloadBTN.TabIndex = 4
        Me.DownloadBTN.Text = "&Download"
        Me.DownloadBTN.UseVisualStyleBackColor = True
        '
        'RefreshBTN
        '
        Me.RefreshBTN.Location = New System.Drawing.Point(554, 40)
        Me.RefreshBTN.Name = "RefreshBTN"
        Me.RefreshBTN.Size = New System.Drawing.Size(75, 23)
        Me.RefreshBTN.TabIndex = 5
        Me.RefreshBTN.Text = "&Refresh"
        Me.RefreshBTN.UseVisualStyleBackColor = True
        '
        'CheckAllCBK
        '
        Me.CheckAllCBK.AutoSize = True
        Me.CheckAllCBK.Location = New System.Drawing.Point(18, 115)
        Me.CheckAllCBK.Name = "CheckAllCBK"
        Me.CheckAllCBK.Size = New System.Drawing.Size(15, 14)
        Me.CheckAllCBK.TabIndex = 2
        Me.CheckAllCBK.UseVisualStyleBackColor = True
        '
        'ExitBTN
        '
        Me.ExitBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ExitBTN.Location = New System.Drawing.Point(554, 68)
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
        Me.ShowCompleteCHK.Location = New System.Drawing.Point(163, 85)
        Me.ShowCompleteCHK.Name = "ShowCompleteCHK"
        Me.ShowCompleteCHK.Size = New System.Drawing.Size(169, 17)
        Me.ShowCompleteCHK.TabIndex = 1
        Me.ShowCompleteCHK.Text = "Do not show downloaded jobs"
        Me.ShowCompleteCHK.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(160, 320)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(248, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Right click on downloaded jobs to download again."
        '
        'BackgroundWorker1
        '
        '
        'DortemexStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ExitBTN
        Me.ClientSize = New System.Drawing.Size(641, 342)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ShowCompleteCHK)
        Me.Controls.Add(Me.CheckAllCBK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.DownloadBTN)
        Me.Controls.Add(Me.ExitBTN)
        Me.Controls.Add(Me.JobsLVW)
        Me.Controls.Add(Me.RefreshBTN)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DortemexStatus"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DorteMex Status"
        Me.ReDownloadStrip.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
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
End Class
