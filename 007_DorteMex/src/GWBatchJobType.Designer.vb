<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class GWBatchJobType
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GWBatchJobType))
        Me.OrgCHK = New System.Windows.Forms.CheckBox()
        Me.PopCHK = New System.Windows.Forms.CheckBox()
        Me.TradesCHK = New System.Windows.Forms.CheckBox()
        Me.OKBTN = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'OrgCHK
        '
        Me.OrgCHK.AutoSize = True
        Me.OrgCHK.Checked = True
        Me.OrgCHK.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OrgCHK.Enabled = False
        Me.OrgCHK.Location = New System.Drawing.Point(12, 12)
        Me.OrgCHK.Name = "OrgCHK"
        Me.OrgCHK.Size = New System.Drawing.Size(68, 17)
        Me.OrgCHK.TabIndex = 0
        Me.OrgCHK.Text = "Organize" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.OrgCHK.UseVisualStyleBackColor = True
        '
        'PopCHK
        '
        Me.PopCHK.AutoSize = True
        Me.PopCHK.Location = New System.Drawing.Point(12, 35)
        Me.PopCHK.Name = "PopCHK"
        Me.PopCHK.Size = New System.Drawing.Size(90, 17)
        Me.PopCHK.TabIndex = 1
        Me.PopCHK.Text = "Add Populate"
        Me.PopCHK.UseVisualStyleBackColor = True
        '
        'TradesCHK
        '
        Me.TradesCHK.AutoSize = True
        Me.TradesCHK.Location = New System.Drawing.Point(12, 58)
        Me.TradesCHK.Name = "TradesCHK"
        Me.TradesCHK.Size = New System.Drawing.Size(81, 17)
        Me.TradesCHK.TabIndex = 2
        Me.TradesCHK.Text = "Add Trades"
        Me.TradesCHK.UseVisualStyleBackColor = True
        '
        'OKBTN
        '
        Me.OKBTN.Location = New System.Drawing.Point(56, 81)
        Me.OKBTN.Name = "OKBTN"
        Me.OKBTN.Size = New System.Drawing.Size(75, 23)
        Me.OKBTN.TabIndex = 3
        Me.OKBTN.Text = "&OK"
        Me.OKBTN.UseVisualStyleBackColor = True
        '
        'GWBatchJobType
        '
        Me.AcceptButton = Me.OKBTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(176, 111)
        Me.Controls.Add(Me.OKBTN)
        Me.Controls.Add(Me.TradesCHK)
        Me.Controls.Add(Me.PopCHK)
        Me.Controls.Add(Me.OrgCHK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GWBatchJobType"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DorteMex Job Type"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents OrgCHK As CheckBox
    Friend WithEvents PopCHK As CheckBox
    Friend WithEvents TradesCHK As CheckBox
    Friend WithEvents OKBTN As Button
End Class
