<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSelectTimes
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
        Me.CancelBTN = New System.Windows.Forms.Button()
        Me.OkBTN = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbStartTime = New System.Windows.Forms.ComboBox()
        Me.cbEndTime = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'CancelBTN
        '
        Me.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBTN.Location = New System.Drawing.Point(145, 140)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 26)
        Me.CancelBTN.TabIndex = 50
        Me.CancelBTN.Text = "&Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'OkBTN
        '
        Me.OkBTN.Location = New System.Drawing.Point(64, 140)
        Me.OkBTN.Name = "OkBTN"
        Me.OkBTN.Size = New System.Drawing.Size(75, 26)
        Me.OkBTN.TabIndex = 49
        Me.OkBTN.Text = "OK"
        Me.OkBTN.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(33, 68)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(69, 13)
        Me.Label5.TabIndex = 48
        Me.Label5.Text = "Ending Time:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(33, 33)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 13)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = "Starting Time:"
        '
        'cbStartTime
        '
        Me.cbStartTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbStartTime.FormattingEnabled = True
        Me.cbStartTime.Location = New System.Drawing.Point(120, 30)
        Me.cbStartTime.Name = "cbStartTime"
        Me.cbStartTime.Size = New System.Drawing.Size(100, 21)
        Me.cbStartTime.TabIndex = 51
        '
        'cbEndTime
        '
        Me.cbEndTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbEndTime.FormattingEnabled = True
        Me.cbEndTime.Location = New System.Drawing.Point(120, 65)
        Me.cbEndTime.Name = "cbEndTime"
        Me.cbEndTime.Size = New System.Drawing.Size(100, 21)
        Me.cbEndTime.TabIndex = 52
        '
        'FrmSelectTimes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(260, 178)
        Me.Controls.Add(Me.cbEndTime)
        Me.Controls.Add(Me.cbStartTime)
        Me.Controls.Add(Me.CancelBTN)
        Me.Controls.Add(Me.OkBTN)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSelectTimes"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Specify Desired Time Range"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
    Friend WithEvents OkBTN As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbStartTime As System.Windows.Forms.ComboBox
    Friend WithEvents cbEndTime As System.Windows.Forms.ComboBox

End Class
