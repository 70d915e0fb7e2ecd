<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DownloadFilesList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DownloadFilesList))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DownloadBTN = New System.Windows.Forms.Button()
        Me.CancelBTN = New System.Windows.Forms.Button()
        Me.ChangeBTN = New System.Windows.Forms.Button()
        Me.FolderLVW = New System.Windows.Forms.ListView()
        Me.FileNameHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(9, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(297, 28)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select a file to download, or press ""Change"" to select a different client folder:"
        '
        'DownloadBTN
        '
        Me.DownloadBTN.Location = New System.Drawing.Point(150, 201)
        Me.DownloadBTN.Name = "DownloadBTN"
        Me.DownloadBTN.Size = New System.Drawing.Size(75, 23)
        Me.DownloadBTN.TabIndex = 2
        Me.DownloadBTN.Text = "&Download"
        Me.DownloadBTN.UseVisualStyleBackColor = True
        '
        'CancelBTN
        '
        Me.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBTN.Location = New System.Drawing.Point(231, 201)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 23)
        Me.CancelBTN.TabIndex = 3
        Me.CancelBTN.Text = "&Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'ChangeBTN
        '
        Me.ChangeBTN.Location = New System.Drawing.Point(12, 201)
        Me.ChangeBTN.Name = "ChangeBTN"
        Me.ChangeBTN.Size = New System.Drawing.Size(75, 23)
        Me.ChangeBTN.TabIndex = 4
        Me.ChangeBTN.Text = "Chan&ge Folder"
        Me.ChangeBTN.UseVisualStyleBackColor = True
        '
        'FolderLVW
        '
        Me.FolderLVW.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.FileNameHDR})
        Me.FolderLVW.GridLines = True
        Me.FolderLVW.Location = New System.Drawing.Point(12, 40)
        Me.FolderLVW.Name = "FolderLVW"
        Me.FolderLVW.Size = New System.Drawing.Size(294, 155)
        Me.FolderLVW.TabIndex = 5
        Me.FolderLVW.UseCompatibleStateImageBehavior = False
        Me.FolderLVW.View = System.Windows.Forms.View.Details
        '
        'FileNameHDR
        '
        Me.FileNameHDR.Text = "File Name"
        Me.FileNameHDR.Width = 289
        '
        'DownloadFilesList
        '
        Me.AcceptButton = Me.DownloadBTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(319, 230)
        Me.Controls.Add(Me.FolderLVW)
        Me.Controls.Add(Me.ChangeBTN)
        Me.Controls.Add(Me.CancelBTN)
        Me.Controls.Add(Me.DownloadBTN)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DownloadFilesList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Download Files for "
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DownloadBTN As System.Windows.Forms.Button
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
    Friend WithEvents ChangeBTN As System.Windows.Forms.Button
    Friend WithEvents FolderLVW As System.Windows.Forms.ListView
    Friend WithEvents FileNameHDR As System.Windows.Forms.ColumnHeader
End Class
