<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GWDownload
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GWDownload))
        Me.TotalPB = New System.Windows.Forms.ProgressBar()
        Me.DownloadJobsLVW = New System.Windows.Forms.ListView()
        Me.JobHDR = New System.Windows.Forms.ColumnHeader()
        Me.ClientHDR = New System.Windows.Forms.ColumnHeader()
        Me.StatusHDR = New System.Windows.Forms.ColumnHeader()
        Me.FullPathHDR = New System.Windows.Forms.ColumnHeader()
        Me.DownloadLBL = New System.Windows.Forms.Label()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.CancelBTN = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TotalPB
        '
        Me.TotalPB.Location = New System.Drawing.Point(12, 22)
        Me.TotalPB.Name = "TotalPB"
        Me.TotalPB.Size = New System.Drawing.Size(375, 23)
        Me.TotalPB.TabIndex = 0
        '
        'DownloadJobsLVW
        '
        Me.DownloadJobsLVW.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.JobHDR, Me.ClientHDR, Me.StatusHDR, Me.FullPathHDR})
        Me.DownloadJobsLVW.GridLines = True
        Me.DownloadJobsLVW.Location = New System.Drawing.Point(12, 51)
        Me.DownloadJobsLVW.Name = "DownloadJobsLVW"
        Me.DownloadJobsLVW.Size = New System.Drawing.Size(375, 136)
        Me.DownloadJobsLVW.TabIndex = 2
        Me.DownloadJobsLVW.UseCompatibleStateImageBehavior = False
        Me.DownloadJobsLVW.View = System.Windows.Forms.View.Details
        '
        'JobHDR
        '
        Me.JobHDR.Text = "Job"
        Me.JobHDR.Width = 30
        '
        'ClientHDR
        '
        Me.ClientHDR.Text = "Client"
        Me.ClientHDR.Width = 230
        '
        'StatusHDR
        '
        Me.StatusHDR.Text = "Status"
        Me.StatusHDR.Width = 90
        '
        'FullPathHDR
        '
        Me.FullPathHDR.Text = ""
        Me.FullPathHDR.Width = 0
        '
        'DownloadLBL
        '
        Me.DownloadLBL.AutoSize = True
        Me.DownloadLBL.Location = New System.Drawing.Point(12, 6)
        Me.DownloadLBL.Name = "DownloadLBL"
        Me.DownloadLBL.Size = New System.Drawing.Size(64, 13)
        Me.DownloadLBL.TabIndex = 3
        Me.DownloadLBL.Text = "Download..."
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'CancelBTN
        '
        Me.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBTN.Location = New System.Drawing.Point(312, 193)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 23)
        Me.CancelBTN.TabIndex = 4
        Me.CancelBTN.Text = "&Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'GWDownload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(399, 220)
        Me.Controls.Add(Me.CancelBTN)
        Me.Controls.Add(Me.DownloadLBL)
        Me.Controls.Add(Me.DownloadJobsLVW)
        Me.Controls.Add(Me.TotalPB)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "GWDownload"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DorteMex Download"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TotalPB As System.Windows.Forms.ProgressBar
    Friend WithEvents DownloadJobsLVW As System.Windows.Forms.ListView
    Friend WithEvents JobHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents ClientHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents StatusHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents DownloadLBL As System.Windows.Forms.Label
    Friend WithEvents FullPathHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
End Class
