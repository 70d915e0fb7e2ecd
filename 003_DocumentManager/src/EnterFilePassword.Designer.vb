<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EnterFilePassword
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EnterFilePassword))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PassTXT = New System.Windows.Forms.TextBox()
        Me.OKBTN = New System.Windows.Forms.Button()
        Me.CANCELBTN = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FileNameTXT = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Enter Password:"
        '
        'PassTXT
        '
        Me.PassTXT.Location = New System.Drawing.Point(102, 28)
        Me.PassTXT.Name = "PassTXT"
        Me.PassTXT.Size = New System.Drawing.Size(155, 20)
        Me.PassTXT.TabIndex = 1
        Me.PassTXT.UseSystemPasswordChar = True
        '
        'OKBTN
        '
        Me.OKBTN.Location = New System.Drawing.Point(101, 54)
        Me.OKBTN.Name = "OKBTN"
        Me.OKBTN.Size = New System.Drawing.Size(75, 23)
        Me.OKBTN.TabIndex = 2
        Me.OKBTN.Text = "&OK"
        Me.OKBTN.UseVisualStyleBackColor = True
        '
        'CANCELBTN
        '
        Me.CANCELBTN.Location = New System.Drawing.Point(182, 54)
        Me.CANCELBTN.Name = "CANCELBTN"
        Me.CANCELBTN.Size = New System.Drawing.Size(75, 23)
        Me.CANCELBTN.TabIndex = 3
        Me.CANCELBTN.Text = "&Cancel"
        Me.CANCELBTN.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "File Name:"
        '
        'FileNameTXT
        '
        Me.FileNameTXT.AutoSize = True
        Me.FileNameTXT.Location = New System.Drawing.Point(99, 9)
        Me.FileNameTXT.Name = "FileNameTXT"
        Me.FileNameTXT.Size = New System.Drawing.Size(0, 13)
        Me.FileNameTXT.TabIndex = 5
        '
        'EnterFilePassword
        '
        Me.AcceptButton = Me.OKBTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(269, 85)
        Me.Controls.Add(Me.FileNameTXT)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CANCELBTN)
        Me.Controls.Add(Me.OKBTN)
        Me.Controls.Add(Me.PassTXT)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EnterFilePassword"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DMS - Password Needed"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PassTXT As System.Windows.Forms.TextBox
    Friend WithEvents OKBTN As System.Windows.Forms.Button
    Friend WithEvents CANCELBTN As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FileNameTXT As System.Windows.Forms.Label
End Class
