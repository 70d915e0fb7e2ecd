<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailControl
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
        Me.SendBTN = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ToTXT = New System.Windows.Forms.TextBox()
        Me.SubjectTXT = New System.Windows.Forms.TextBox()
        Me.BodyTXT = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'SendBTN
        '
        Me.SendBTN.Location = New System.Drawing.Point(6, 4)
        Me.SendBTN.Name = "SendBTN"
        Me.SendBTN.Size = New System.Drawing.Size(75, 23)
        Me.SendBTN.TabIndex = 4
        Me.SendBTN.Text = "&Send"
        Me.SendBTN.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(87, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(23, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "To:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(87, 31)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Subject:"
        '
        'ToTXT
        '
        Me.ToTXT.Location = New System.Drawing.Point(157, 6)
        Me.ToTXT.Name = "ToTXT"
        Me.ToTXT.Size = New System.Drawing.Size(360, 20)
        Me.ToTXT.TabIndex = 1
        '
        'SubjectTXT
        '
        Me.SubjectTXT.Location = New System.Drawing.Point(157, 28)
        Me.SubjectTXT.Name = "SubjectTXT"
        Me.SubjectTXT.Size = New System.Drawing.Size(360, 20)
        Me.SubjectTXT.TabIndex = 2
        '
        'BodyTXT
        '
        Me.BodyTXT.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BodyTXT.Location = New System.Drawing.Point(0, 54)
        Me.BodyTXT.Name = "BodyTXT"
        Me.BodyTXT.Size = New System.Drawing.Size(533, 147)
        Me.BodyTXT.TabIndex = 5
        Me.BodyTXT.Text = ""
        '
        'EmailControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(533, 201)
        Me.Controls.Add(Me.BodyTXT)
        Me.Controls.Add(Me.SubjectTXT)
        Me.Controls.Add(Me.ToTXT)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SendBTN)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.Name = "EmailControl"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Email"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SendBTN As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ToTXT As System.Windows.Forms.TextBox
    Friend WithEvents SubjectTXT As System.Windows.Forms.TextBox
    Friend WithEvents BodyTXT As System.Windows.Forms.RichTextBox
End Class
