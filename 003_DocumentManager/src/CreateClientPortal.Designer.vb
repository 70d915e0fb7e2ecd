<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateClientPortal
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CreateClientPortal))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.FirstTXT = New System.Windows.Forms.TextBox()
        Me.LastTXT = New System.Windows.Forms.TextBox()
        Me.EmailTXT = New System.Windows.Forms.TextBox()
        Me.SSNTXT = New System.Windows.Forms.TextBox()
        Me.OKBTN = New System.Windows.Forms.Button()
        Me.CancelBTN = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "First name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Last name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 55)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "E-mail"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 77)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(57, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "SSN last 4"
        '
        'FirstTXT
        '
        Me.FirstTXT.Enabled = False
        Me.FirstTXT.Location = New System.Drawing.Point(93, 6)
        Me.FirstTXT.Name = "FirstTXT"
        Me.FirstTXT.Size = New System.Drawing.Size(157, 20)
        Me.FirstTXT.TabIndex = 4
        '
        'LastTXT
        '
        Me.LastTXT.Enabled = False
        Me.LastTXT.Location = New System.Drawing.Point(93, 29)
        Me.LastTXT.Name = "LastTXT"
        Me.LastTXT.Size = New System.Drawing.Size(157, 20)
        Me.LastTXT.TabIndex = 5
        '
        'EmailTXT
        '
        Me.EmailTXT.Location = New System.Drawing.Point(93, 52)
        Me.EmailTXT.Name = "EmailTXT"
        Me.EmailTXT.Size = New System.Drawing.Size(157, 20)
        Me.EmailTXT.TabIndex = 6
        '
        'SSNTXT
        '
        Me.SSNTXT.Enabled = False
        Me.SSNTXT.Location = New System.Drawing.Point(93, 74)
        Me.SSNTXT.Name = "SSNTXT"
        Me.SSNTXT.Size = New System.Drawing.Size(157, 20)
        Me.SSNTXT.TabIndex = 7
        '
        'OKBTN
        '
        Me.OKBTN.Location = New System.Drawing.Point(94, 100)
        Me.OKBTN.Name = "OKBTN"
        Me.OKBTN.Size = New System.Drawing.Size(75, 23)
        Me.OKBTN.TabIndex = 8
        Me.OKBTN.Text = "&OK"
        Me.OKBTN.UseVisualStyleBackColor = True
        '
        'CancelBTN
        '
        Me.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBTN.Location = New System.Drawing.Point(175, 100)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 23)
        Me.CancelBTN.TabIndex = 9
        Me.CancelBTN.Text = "&Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'CreateClientPortal
        '
        Me.AcceptButton = Me.OKBTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(265, 138)
        Me.Controls.Add(Me.CancelBTN)
        Me.Controls.Add(Me.OKBTN)
        Me.Controls.Add(Me.SSNTXT)
        Me.Controls.Add(Me.EmailTXT)
        Me.Controls.Add(Me.LastTXT)
        Me.Controls.Add(Me.FirstTXT)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CreateClientPortal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create Client Portal"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents FirstTXT As System.Windows.Forms.TextBox
    Friend WithEvents LastTXT As System.Windows.Forms.TextBox
    Friend WithEvents EmailTXT As System.Windows.Forms.TextBox
    Friend WithEvents SSNTXT As System.Windows.Forms.TextBox
    Friend WithEvents OKBTN As System.Windows.Forms.Button
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
End Class
