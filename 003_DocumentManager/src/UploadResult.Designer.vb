<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UploadResult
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UploadResult))
        Me.Label1 = New System.Windows.Forms.Label
        Me.UpLoadResultLBL = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.LoginLink = New System.Windows.Forms.LinkLabel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.LocationLBL = New System.Windows.Forms.Label
        Me.SizeLBL = New System.Windows.Forms.Label
        Me.SpaceWarningLBL = New System.Windows.Forms.Label
        Me.OKBTN = New System.Windows.Forms.Button
        Me.UploadedFilesLVW = New System.Windows.Forms.ListView
        Me.FileNameHDR = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Upload result: "
        '
        'UpLoadResultLBL
        '
        Me.UpLoadResultLBL.Location = New System.Drawing.Point(107, 9)
        Me.UpLoadResultLBL.Name = "UpLoadResultLBL"
        Me.UpLoadResultLBL.Size = New System.Drawing.Size(229, 32)
        Me.UpLoadResultLBL.TabIndex = 1
        Me.UpLoadResultLBL.Text = "PlaceHolder,m,,,,,,,,,,"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "File uploaded:"
        '
        'LoginLink
        '
        Me.LoginLink.AutoSize = True
        Me.LoginLink.Location = New System.Drawing.Point(12, 262)
        Me.LoginLink.Name = "LoginLink"
        Me.LoginLink.Size = New System.Drawing.Size(125, 13)
        Me.LoginLink.TabIndex = 2
        Me.LoginLink.TabStop = True
        Me.LoginLink.Text = "http://docvault.example"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 152)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Upload location:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 193)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(89, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Space remaining:"
        '
        'LocationLBL
        '
        Me.LocationLBL.Location = New System.Drawing.Point(12, 165)
        Me.LocationLBL.Name = "LocationLBL"
        Me.LocationLBL.Size = New System.Drawing.Size(323, 28)
        Me.LocationLBL.TabIndex = 7
        Me.LocationLBL.Text = "Label6"
        '
        'SizeLBL
        '
        Me.SizeLBL.AutoSize = True
        Me.SizeLBL.Location = New System.Drawing.Point(107, 193)
        Me.SizeLBL.Name = "SizeLBL"
        Me.SizeLBL.Size = New System.Drawing.Size(66, 13)
        Me.SizeLBL.TabIndex = 8
        Me.SizeLBL.Text = "1MB of 2MB"
        '
        'SpaceWarningLBL
        '
        Me.SpaceWarningLBL.Location = New System.Drawing.Point(12, 215)
        Me.SpaceWarningLBL.Name = "SpaceWarningLBL"
        Me.SpaceWarningLBL.Size = New System.Drawing.Size(323, 60)
        Me.SpaceWarningLBL.TabIndex = 9
        Me.SpaceWarningLBL.Text = "You are close to using all the space available for your portal.  Please, log into" & _
            " your portal and remove some files or upgrade to more space."
        '
        'OKBTN
        '
        Me.OKBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OKBTN.Location = New System.Drawing.Point(138, 278)
        Me.OKBTN.Name = "OKBTN"
        Me.OKBTN.Size = New System.Drawing.Size(75, 23)
        Me.OKBTN.TabIndex = 3
        Me.OKBTN.Text = "&OK"
        Me.OKBTN.UseVisualStyleBackColor = True
        '
        'UploadedFilesLVW
        '
        Me.UploadedFilesLVW.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.FileNameHDR})
        Me.UploadedFilesLVW.GridLines = True
        Me.UploadedFilesLVW.Location = New System.Drawing.Point(15, 44)
        Me.UploadedFilesLVW.Name = "UploadedFilesLVW"
        Me.UploadedFilesLVW.Size = New System.Drawing.Size(320, 105)
        Me.UploadedFilesLVW.TabIndex = 1
        Me.UploadedFilesLVW.UseCompatibleStateImageBehavior = False
        Me.UploadedFilesLVW.View = System.Windows.Forms.View.Details
        '
        'FileNameHDR
        '
        Me.FileNameHDR.Text = "File Name"
        Me.FileNameHDR.Width = 307
        '
        'UploadResult
        '
        Me.AcceptButton = Me.OKBTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.OKBTN
        Me.ClientSize = New System.Drawing.Size(348, 306)
        Me.Controls.Add(Me.UploadedFilesLVW)
        Me.Controls.Add(Me.OKBTN)
        Me.Controls.Add(Me.SizeLBL)
        Me.Controls.Add(Me.LocationLBL)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LoginLink)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.UpLoadResultLBL)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SpaceWarningLBL)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UploadResult"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Portal Upload Result"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UpLoadResultLBL As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LoginLink As System.Windows.Forms.LinkLabel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LocationLBL As System.Windows.Forms.Label
    Friend WithEvents SizeLBL As System.Windows.Forms.Label
    Friend WithEvents SpaceWarningLBL As System.Windows.Forms.Label
    Friend WithEvents OKBTN As System.Windows.Forms.Button
    Friend WithEvents UploadedFilesLVW As System.Windows.Forms.ListView
    Friend WithEvents FileNameHDR As System.Windows.Forms.ColumnHeader
End Class
