<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PortalPublicFolders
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PortalPublicFolders))
        Me.Label1 = New System.Windows.Forms.Label
        Me.UploadBTN = New System.Windows.Forms.Button
        Me.CancelBTN = New System.Windows.Forms.Button
        Me.FoldersTVW = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(9, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(297, 28)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select a folder to upload to.  Files uploaded to Public folders will be available " & _
            "to every client setup in your portal."
        '
        'UploadBTN
        '
        Me.UploadBTN.Location = New System.Drawing.Point(150, 201)
        Me.UploadBTN.Name = "UploadBTN"
        Me.UploadBTN.Size = New System.Drawing.Size(75, 23)
        Me.UploadBTN.TabIndex = 2
        Me.UploadBTN.Text = "&Upload"
        Me.UploadBTN.UseVisualStyleBackColor = True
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
        'FoldersTVW
        '
        Me.FoldersTVW.HideSelection = False
        Me.FoldersTVW.ImageIndex = 0
        Me.FoldersTVW.ImageList = Me.ImageList1
        Me.FoldersTVW.Location = New System.Drawing.Point(12, 40)
        Me.FoldersTVW.Name = "FoldersTVW"
        Me.FoldersTVW.SelectedImageIndex = 0
        Me.FoldersTVW.Size = New System.Drawing.Size(294, 155)
        Me.FoldersTVW.TabIndex = 5
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "FOLDER 16x16.BMP")
        '
        'PortalPublicFolders
        '
        Me.AcceptButton = Me.UploadBTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(319, 230)
        Me.Controls.Add(Me.FoldersTVW)
        Me.Controls.Add(Me.CancelBTN)
        Me.Controls.Add(Me.UploadBTN)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PortalPublicFolders"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Public Folders List"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UploadBTN As System.Windows.Forms.Button
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
    Friend WithEvents FoldersTVW As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
End Class
