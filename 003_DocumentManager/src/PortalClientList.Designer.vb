<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PortalClientList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PortalClientList))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FolderLVW = New System.Windows.Forms.ListView()
        Me.SelectBTN = New System.Windows.Forms.Button()
        Me.CancelBTN = New System.Windows.Forms.Button()
        Me.CreateBTN = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(203, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select client folder or click ""Create New"":"
        '
        'FolderLVW
        '
        Me.FolderLVW.HideSelection = False
        Me.FolderLVW.Location = New System.Drawing.Point(12, 25)
        Me.FolderLVW.MultiSelect = False
        Me.FolderLVW.Name = "FolderLVW"
        Me.FolderLVW.Size = New System.Drawing.Size(320, 170)
        Me.FolderLVW.TabIndex = 1
        Me.FolderLVW.UseCompatibleStateImageBehavior = False
        Me.FolderLVW.View = System.Windows.Forms.View.List
        '
        'SelectBTN
        '
        Me.SelectBTN.Location = New System.Drawing.Point(176, 201)
        Me.SelectBTN.Name = "SelectBTN"
        Me.SelectBTN.Size = New System.Drawing.Size(75, 23)
        Me.SelectBTN.TabIndex = 2
        Me.SelectBTN.Text = "&Select"
        Me.SelectBTN.UseVisualStyleBackColor = True
        '
        'CancelBTN
        '
        Me.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBTN.Location = New System.Drawing.Point(257, 201)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 23)
        Me.CancelBTN.TabIndex = 3
        Me.CancelBTN.Text = "&Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'CreateBTN
        '
        Me.CreateBTN.Location = New System.Drawing.Point(12, 201)
        Me.CreateBTN.Name = "CreateBTN"
        Me.CreateBTN.Size = New System.Drawing.Size(75, 23)
        Me.CreateBTN.TabIndex = 4
        Me.CreateBTN.Text = "Create &New"
        Me.CreateBTN.UseVisualStyleBackColor = True
        '
        'PortalClientList
        '
        Me.AcceptButton = Me.SelectBTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(344, 230)
        Me.Controls.Add(Me.CreateBTN)
        Me.Controls.Add(Me.CancelBTN)
        Me.Controls.Add(Me.SelectBTN)
        Me.Controls.Add(Me.FolderLVW)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PortalClientList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Client List"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FolderLVW As System.Windows.Forms.ListView
    Friend WithEvents SelectBTN As System.Windows.Forms.Button
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
    Friend WithEvents CreateBTN As System.Windows.Forms.Button
End Class
