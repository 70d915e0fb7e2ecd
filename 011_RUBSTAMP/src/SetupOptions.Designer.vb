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
        Me.LCDCHK = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComTXT = New System.Windows.Forms.TextBox()
        Me.USBRDO = New System.Windows.Forms.RadioButton()
        Me.COMRDO = New System.Windows.Forms.RadioButton()
        Me.SaveBTN = New System.Windows.Forms.Button()
        Me.CancelBTN = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LCDCHK
        '
        Me.LCDCHK.AutoSize = True
        Me.LCDCHK.Location = New System.Drawing.Point(12, 12)
        Me.LCDCHK.Name = "LCDCHK"
        Me.LCDCHK.Size = New System.Drawing.Size(136, 17)
        Me.LCDCHK.TabIndex = 0
        Me.LCDCHK.Text = "Signature pad has LCD"
        Me.LCDCHK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(109, 87)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Com Port Number:"
        '
        'ComTXT
        '
        Me.ComTXT.Location = New System.Drawing.Point(208, 84)
        Me.ComTXT.Name = "ComTXT"
        Me.ComTXT.Size = New System.Drawing.Size(36, 20)
        Me.ComTXT.TabIndex = 3
        '
        'USBRDO
        '
        Me.USBRDO.AutoSize = True
        Me.USBRDO.Location = New System.Drawing.Point(12, 58)
        Me.USBRDO.Name = "USBRDO"
        Me.USBRDO.Size = New System.Drawing.Size(69, 17)
        Me.USBRDO.TabIndex = 4
        Me.USBRDO.TabStop = True
        Me.USBRDO.Text = "Use USB"
        Me.USBRDO.UseVisualStyleBackColor = True
        '
        'COMRDO
        '
        Me.COMRDO.AutoSize = True
        Me.COMRDO.Location = New System.Drawing.Point(112, 58)
        Me.COMRDO.Name = "COMRDO"
        Me.COMRDO.Size = New System.Drawing.Size(90, 17)
        Me.COMRDO.TabIndex = 5
        Me.COMRDO.TabStop = True
        Me.COMRDO.Text = "Use Com Port"
        Me.COMRDO.UseVisualStyleBackColor = True
        '
        'SaveBTN
        '
        Me.SaveBTN.Location = New System.Drawing.Point(88, 135)
        Me.SaveBTN.Name = "SaveBTN"
        Me.SaveBTN.Size = New System.Drawing.Size(75, 23)
        Me.SaveBTN.TabIndex = 6
        Me.SaveBTN.Text = "&Save"
        Me.SaveBTN.UseVisualStyleBackColor = True
        '
        'CancelBTN
        '
        Me.CancelBTN.Location = New System.Drawing.Point(169, 135)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 23)
        Me.CancelBTN.TabIndex = 7
        Me.CancelBTN.Text = "&Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'SetupOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(251, 172)
        Me.Controls.Add(Me.CancelBTN)
        Me.Controls.Add(Me.SaveBTN)
        Me.Controls.Add(Me.COMRDO)
        Me.Controls.Add(Me.USBRDO)
        Me.Controls.Add(Me.ComTXT)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LCDCHK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SetupOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Sign Options"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LCDCHK As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComTXT As System.Windows.Forms.TextBox
    Friend WithEvents USBRDO As System.Windows.Forms.RadioButton
    Friend WithEvents COMRDO As System.Windows.Forms.RadioButton
    Friend WithEvents SaveBTN As System.Windows.Forms.Button
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
End Class
