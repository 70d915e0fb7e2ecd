<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DorteMexJob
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DorteMexJob))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TokensNeededLBL = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TokensAvailableLBL = New System.Windows.Forms.Label()
        Me.TokensUsedLBL = New System.Windows.Forms.Label()
        Me.TokensBoughtLBL = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PopulateCHK = New System.Windows.Forms.CheckBox()
        Me.HelpLink = New System.Windows.Forms.LinkLabel()
        Me.TradesCHK = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.FilestosubmitLBX = New System.Windows.Forms.ListBox()
        Me.SubmitBTN = New System.Windows.Forms.Button()
        Me.ExitBTN = New System.Windows.Forms.Button()
        Me.AddFilesBTN = New System.Windows.Forms.Button()
        Me.AddFilesDLG = New System.Windows.Forms.OpenFileDialog()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.RemoveFilesBTN = New System.Windows.Forms.Button()
        Me.EmailCHK = New System.Windows.Forms.CheckBox()
        Me.EmailTXT = New System.Windows.Forms.TextBox()
        Me.ScanBTN = New System.Windows.Forms.Button()
        Me.DuplexCHK = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TokensNeededLBL)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.TokensAvailableLBL)
        Me.GroupBox1.Controls.Add(Me.TokensUsedLBL)
        Me.GroupBox1.Controls.Add(Me.TokensBoughtLBL)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(312, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(145, 122)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Token Information"
        '
        'TokensNeededLBL
        '
        Me.TokensNeededLBL.AutoSize = True
        Me.TokensNeededLBL.Location = New System.Drawing.Point(109, 101)
        Me.TokensNeededLBL.Name = "TokensNeededLBL"
        Me.TokensNeededLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensNeededLBL.TabIndex = 8
        Me.TokensNeededLBL.Text = "1"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 101)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(87, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Tokens Needed:"
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Location = New System.Drawing.Point(10, 90)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 1)
        Me.Label4.TabIndex = 6
        '
        'TokensAvailableLBL
        '
        Me.TokensAvailableLBL.AutoSize = True
        Me.TokensAvailableLBL.Location = New System.Drawing.Point(109, 65)
        Me.TokensAvailableLBL.Name = "TokensAvailableLBL"
        Me.TokensAvailableLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensAvailableLBL.TabIndex = 5
        Me.TokensAvailableLBL.Text = "0"
        '
        'TokensUsedLBL
        '
        Me.TokensUsedLBL.AutoSize = True
        Me.TokensUsedLBL.Location = New System.Drawing.Point(109, 40)
        Me.TokensUsedLBL.Name = "TokensUsedLBL"
        Me.TokensUsedLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensUsedLBL.TabIndex = 4
        Me.TokensUsedLBL.Text = "0"
        '
        'TokensBoughtLBL
        '
        Me.TokensBoughtLBL.AutoSize = True
        Me.TokensBoughtLBL.Location = New System.Drawing.Point(109, 15)
        Me.TokensBoughtLBL.Name = "TokensBoughtLBL"
        Me.TokensBoughtLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensBoughtLBL.TabIndex = 3
        Me.TokensBoughtLBL.Text = "0"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(5, 65)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(91, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Tokens available:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Tokens used:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Tokens purchased:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PopulateCHK)
        Me.GroupBox2.Controls.Add(Me.HelpLink)
        Me.GroupBox2.Controls.Add(Me.TradesCHK)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 37)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(299, 97)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Additional Options"
        '
        'PopulateCHK
        '
        Me.PopulateCHK.AutoSize = True
        Me.PopulateCHK.Location = New System.Drawing.Point(6, 19)
        Me.PopulateCHK.Name = "PopulateCHK"
        Me.PopulateCHK.Size = New System.Drawing.Size(281, 17)
        Me.PopulateCHK.TabIndex = 1
        Me.PopulateCHK.Text = "Populate (includes tax data import) (1 additional token)"
        Me.PopulateCHK.UseVisualStyleBackColor = True
        '
        'HelpLink
        '
        Me.HelpLink.AutoSize = True
        Me.HelpLink.Location = New System.Drawing.Point(208, 76)
        Me.HelpLink.Name = "HelpLink"
        Me.HelpLink.Size = New System.Drawing.Size(86, 13)
        Me.HelpLink.TabIndex = 10
        Me.HelpLink.TabStop = True
        Me.HelpLink.Text = "Help Me Choose"
        '
        'TradesCHK
        '
        Me.TradesCHK.Location = New System.Drawing.Point(6, 40)
        Me.TradesCHK.Name = "TradesCHK"
        Me.TradesCHK.Size = New System.Drawing.Size(287, 40)
        Me.TradesCHK.TabIndex = 2
        Me.TradesCHK.Text = "Trades (includes Sch. D import file) (1 additional token per 50 trades)"
        Me.TradesCHK.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(9, 159)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(115, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Files to submit with job:"
        '
        'FilestosubmitLBX
        '
        Me.FilestosubmitLBX.FormattingEnabled = True
        Me.FilestosubmitLBX.Items.AddRange(New Object() {" "})
        Me.FilestosubmitLBX.Location = New System.Drawing.Point(12, 175)
        Me.FilestosubmitLBX.Name = "FilestosubmitLBX"
        Me.FilestosubmitLBX.Size = New System.Drawing.Size(445, 134)
        Me.FilestosubmitLBX.TabIndex = 5
        '
        'SubmitBTN
        '
        Me.SubmitBTN.Location = New System.Drawing.Point(463, 17)
        Me.SubmitBTN.Name = "SubmitBTN"
        Me.SubmitBTN.Size = New System.Drawing.Size(75, 23)
        Me.SubmitBTN.TabIndex = 9
        Me.SubmitBTN.Text = "&Submit"
        Me.SubmitBTN.UseVisualStyleBackColor = True
        '
        'ExitBTN
        '
        Me.ExitBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ExitBTN.Location = New System.Drawing.Point(463, 42)
        Me.ExitBTN.Name = "ExitBTN"
        Me.ExitBTN.Size = New System.Drawing.Size(75, 23)
        Me.ExitBTN.TabIndex = 10
        Me.ExitBTN.Text = "E&xit"
        Me.ExitBTN.UseVisualStyleBackColor = True
        '
        'AddFilesBTN
        '
        Me.AddFilesBTN.Location = New System.Drawing.Point(463, 175)
        Me.AddFilesBTN.Name = "AddFilesBTN"
        Me.AddFilesBTN.Size = New System.Drawing.Size(75, 23)
        Me.AddFilesBTN.TabIndex = 6
        Me.AddFilesBTN.Text = "&Add Files"
        Me.AddFilesBTN.UseVisualStyleBackColor = True
        '
        'AddFilesDLG
        '
        Me.AddFilesDLG.Filter = "PDF files|*.pdf"
        Me.AddFilesDLG.Multiselect = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(15, 12)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(240, 13)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "This will create a DorteMex Organize Document."
        '
        'RemoveFilesBTN
        '
        Me.RemoveFilesBTN.Location = New System.Drawing.Point(463, 252)
        Me.RemoveFilesBTN.Name = "RemoveFilesBTN"
        Me.RemoveFilesBTN.Size = New System.Drawing.Size(75, 23)
        Me.RemoveFilesBTN.TabIndex = 8
        Me.RemoveFilesBTN.Text = "&Remove"
        Me.RemoveFilesBTN.UseVisualStyleBackColor = True
        '
        'EmailCHK
        '
        Me.EmailCHK.AutoSize = True
        Me.EmailCHK.Location = New System.Drawing.Point(18, 139)
        Me.EmailCHK.Name = "EmailCHK"
        Me.EmailCHK.Size = New System.Drawing.Size(179, 17)
        Me.EmailCHK.TabIndex = 4
        Me.EmailCHK.Text = "Send e-mail when job is done to:"
        Me.EmailCHK.UseVisualStyleBackColor = True
        '
        'EmailTXT
        '
        Me.EmailTXT.Location = New System.Drawing.Point(194, 139)
        Me.EmailTXT.Name = "EmailTXT"
        Me.EmailTXT.Size = New System.Drawing.Size(263, 20)
        Me.EmailTXT.TabIndex = 5
        '
        'ScanBTN
        '
        Me.ScanBTN.Location = New System.Drawing.Point(463, 223)
        Me.ScanBTN.Name = "ScanBTN"
        Me.ScanBTN.Size = New System.Drawing.Size(75, 23)
        Me.ScanBTN.TabIndex = 7
        Me.ScanBTN.Text = "S&can"
        Me.ScanBTN.UseVisualStyleBackColor = True
        '
        'DuplexCHK
        '
        Me.DuplexCHK.AutoSize = True
        Me.DuplexCHK.Location = New System.Drawing.Point(463, 204)
        Me.DuplexCHK.Name = "DuplexCHK"
        Me.DuplexCHK.Size = New System.Drawing.Size(59, 17)
        Me.DuplexCHK.TabIndex = 7
        Me.DuplexCHK.Text = "Duplex"
        Me.DuplexCHK.UseVisualStyleBackColor = True
        '
        'DorteMexJob
        '
        Me.AcceptButton = Me.SubmitBTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ExitBTN
        Me.ClientSize = New System.Drawing.Size(542, 321)
        Me.Controls.Add(Me.DuplexCHK)
        Me.Controls.Add(Me.ScanBTN)
        Me.Controls.Add(Me.EmailTXT)
        Me.Controls.Add(Me.EmailCHK)
        Me.Controls.Add(Me.RemoveFilesBTN)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.AddFilesBTN)
        Me.Controls.Add(Me.ExitBTN)
        Me.Controls.Add(Me.SubmitBTN)
        Me.Controls.Add(Me.FilestosubmitLBX)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DorteMexJob"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DorteMex Job"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TokensAvailableLBL As System.Windows.Forms.Label
    Friend WithEvents TokensUsedLBL As System.Windows.Forms.Label
    Friend WithEvents TokensBoughtLBL As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TradesCHK As System.Windows.Forms.CheckBox
    Friend WithEvents TokensNeededLBL As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents FilestosubmitLBX As System.Windows.Forms.ListBox
    Friend WithEvents SubmitBTN As System.Windows.Forms.Button
    Friend WithEvents ExitBTN As System.Windows.Forms.Button
    Friend WithEvents AddFilesBTN As System.Windows.Forms.Button
    Friend WithEvents AddFilesDLG As System.Windows.Forms.OpenFileDialog
    Friend WithEvents HelpLink As System.Windows.Forms.LinkLabel
    Friend WithEvents PopulateCHK As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents RemoveFilesBTN As System.Windows.Forms.Button
    Friend WithEvents EmailCHK As System.Windows.Forms.CheckBox
    Friend WithEvents EmailTXT As System.Windows.Forms.TextBox
    Friend WithEvents ScanBTN As System.Windows.Forms.Button
    Friend WithEvents DuplexCHK As System.Windows.Forms.CheckBox
End Class
