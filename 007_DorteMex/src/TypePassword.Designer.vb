<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TypePassword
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TypePassword))
        Me.OldPassLBL = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.OldPass = New System.Windows.Forms.TextBox
        Me.NewPass = New System.Windows.Forms.TextBox
        Me.NewPass2 = New System.Windows.Forms.TextBox
        Me.SaveBTN = New System.Windows.Forms.Button
        Me.CancelBTN = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'OldPassLBL
        '
        Me.OldPassLBL.AutoSize = True
        Me.OldPassLBL.Location = New System.Drawing.Point(25, 10)
        Me.OldPassLBL.Name = "OldPassLBL"
        Me.OldPassLBL.Size = New System.Drawing.Size(109, 13)
        Me.OldPassLBL.TabIndex = 0
        Me.OldPassLBL.Text = "Enter OLD Password:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(113, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Enter NEW Password:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(5, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(129, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Re-enter NEW Passowrd:"
        '
        'OldPass
        '
        Me.OldPass.Location = New System.Drawing.Point(140, 7)
        Me.OldPass.Name = "OldPass"
        Me.OldPass.Size = New System.Drawing.Size(109, 20)
        Me.OldPass.TabIndex = 3
        Me.OldPass.UseSystemPasswordChar = True
        '
        'NewPass
        '
        Me.NewPass.Location = New System.Drawing.Point(140, 33)
        Me.NewPass.Name = "NewPass"
        Me.NewPass.Size = New System.Drawing.Size(109, 20)
        Me.NewPass.TabIndex = 4
        Me.NewPass.UseSystemPasswordChar = True
        '
        'NewPass2
        '
        Me.NewPass2.Location = New System.Drawing.Point(140, 59)
        Me.NewPass2.Name = "NewPass2"
        Me.NewPass2.Size = New System.Drawing.Size(109, 20)
        Me.NewPass2.TabIndex = 5
        Me.NewPass2.UseSystemPasswordChar = True
        '
        'SaveBTN
        '
        Me.SaveBTN.Location = New System.Drawing.Point(93, 95)
        Me.SaveBTN.Name = "SaveBTN"
        Me.SaveBTN.Size = New System.Drawing.Size(75, 23)
        Me.SaveBTN.TabIndex = 6
        Me.SaveBTN.Text = "&Save"
        Me.SaveBTN.UseVisualStyleBackColor = True
        '
        'CancelBTN
        '
        Me.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBTN.Location = New System.Drawing.Point(174, 95)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 23)
        Me.CancelBTN.TabIndex = 7
        Me.CancelBTN.Text = "&Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'TypePassword
        '
        Me.AcceptButton = Me.SaveBTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(261, 125)
        Me.Controls.Add(Me.CancelBTN)
        Me.Controls.Add(Me.SaveBTN)
        Me.Controls.Add(Me.NewPass2)
        Me.Controls.Add(Me.NewPass)
        Me.Controls.Add(Me.OldPass)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.OldPassLBL)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TypePassword"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Password Protection"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OldPassLBL As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents OldPass As System.Windows.Forms.TextBox
    Friend WithEvents NewPass As System.Windows.Forms.TextBox
    Friend WithEvents NewPass2 As System.Windows.Forms.TextBox
    Friend WithEvents SaveBTN As System.Windows.Forms.Button
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
End Class
