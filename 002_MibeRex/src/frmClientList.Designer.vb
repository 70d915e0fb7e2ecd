<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmClientList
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
        Me.DriveCMB = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblTitle = New System.Windows.Forms.Label
        Me.CancelBTN = New System.Windows.Forms.Button
        Me.OkBTN = New System.Windows.Forms.Button
        Me.txtFind = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lvwItemsFound = New System.Windows.Forms.ListView
        Me.SuspendLayout()
        '
        'DriveCMB
        '
        Me.DriveCMB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DriveCMB.FormattingEnabled = True
        Me.DriveCMB.Location = New System.Drawing.Point(15, 78)
        Me.DriveCMB.Name = "DriveCMB"
        Me.DriveCMB.Size = New System.Drawing.Size(473, 21)
        Me.DriveCMB.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 62)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(155, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Select clients from this location:"
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(-3, 2)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(500, 50)
        Me.lblTitle.TabIndex = 8
        Me.lblTitle.Text = "Select from the list below. Information will be copied to the Appointment Detail " & _
            "screen. For the most current information, repair index files (Tools>Repair Index" & _
            " Files)." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'CancelBTN
        '
        Me.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBTN.Location = New System.Drawing.Point(413, 432)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 23)
        Me.CancelBTN.TabIndex = 4
        Me.CancelBTN.Text = "&Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'OkBTN
        '
        Me.OkBTN.Location = New System.Drawing.Point(332, 432)
        Me.OkBTN.Name = "OkBTN"
        Me.OkBTN.Size = New System.Drawing.Size(75, 23)
        Me.OkBTN.TabIndex = 3
        Me.OkBTN.Text = "&OK"
        Me.OkBTN.UseVisualStyleBackColor = True
        '
        'txtFind
        '
        Me.txtFind.Location = New System.Drawing.Point(108, 114)
        Me.txtFind.Name = "txtFind"
        Me.txtFind.Size = New System.Drawing.Size(305, 20)
        Me.txtFind.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 117)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 13)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Enter search text:"
        '
        'lvwItemsFound
        '
        Me.lvwItemsFound.AllowColumnReorder = True
        Me.lvwItemsFound.FullRowSelect = True
        Me.lvwItemsFound.GridLines = True
        Me.lvwItemsFound.LabelEdit = True
        Me.lvwItemsFound.Location = New System.Drawing.Point(4, 145)
        Me.lvwItemsFound.MultiSelect = False
        Me.lvwItemsFound.Name = "lvwItemsFound"
        Me.lvwItemsFound.Size = New System.Drawing.Size(493, 281)
        Me.lvwItemsFound.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwItemsFound.TabIndex = 2
        Me.lvwItemsFound.UseCompatibleStateImageBehavior = False
        Me.lvwItemsFound.View = System.Windows.Forms.View.Details
        '
        'FrmClientList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(497, 461)
        Me.Controls.Add(Me.lvwItemsFound)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtFind)
        Me.Controls.Add(Me.CancelBTN)
        Me.Controls.Add(Me.OkBTN)
        Me.Controls.Add(Me.DriveCMB)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmClientList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MibeRex - Lookup Client List"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DriveCMB As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
    Friend WithEvents OkBTN As System.Windows.Forms.Button
    Friend WithEvents txtFind As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lvwItemsFound As System.Windows.Forms.ListView

End Class
