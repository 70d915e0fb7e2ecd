<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PullAppts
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
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.NameHDR = New System.Windows.Forms.ColumnHeader()
        Me.DateHDR = New System.Windows.Forms.ColumnHeader()
        Me.TimeHDR = New System.Windows.Forms.ColumnHeader()
        Me.ReturnHDR = New System.Windows.Forms.ColumnHeader()
        Me.SelectAllBTN = New System.Windows.Forms.Button()
        Me.UnselectAllBTN = New System.Windows.Forms.Button()
        Me.ImportBTN = New System.Windows.Forms.Button()
        Me.CancelBTN = New System.Windows.Forms.Button()
        Me.ProgressLBL = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.CheckBoxes = True
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.NameHDR, Me.DateHDR, Me.TimeHDR, Me.ReturnHDR})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.Location = New System.Drawing.Point(12, 12)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(334, 209)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'NameHDR
        '
        Me.NameHDR.Text = "Name"
        Me.NameHDR.Width = 150
        '
        'DateHDR
        '
        Me.DateHDR.Text = "Date"
        Me.DateHDR.Width = 80
        '
        'TimeHDR
        '
        Me.TimeHDR.Text = "Time"
        Me.TimeHDR.Width = 80
        '
        'ReturnHDR
        '
        Me.ReturnHDR.Text = ""
        Me.ReturnHDR.Width = 0
        '
        'SelectAllBTN
        '
        Me.SelectAllBTN.Location = New System.Drawing.Point(12, 227)
        Me.SelectAllBTN.Name = "SelectAllBTN"
        Me.SelectAllBTN.Size = New System.Drawing.Size(75, 23)
        Me.SelectAllBTN.TabIndex = 1
        Me.SelectAllBTN.Text = "&Select All"
        Me.SelectAllBTN.UseVisualStyleBackColor = True
        '
        'UnselectAllBTN
        '
        Me.UnselectAllBTN.Location = New System.Drawing.Point(93, 227)
        Me.UnselectAllBTN.Name = "UnselectAllBTN"
        Me.UnselectAllBTN.Size = New System.Drawing.Size(75, 23)
        Me.UnselectAllBTN.TabIndex = 2
        Me.UnselectAllBTN.Text = "&Unselect All"
        Me.UnselectAllBTN.UseVisualStyleBackColor = True
        '
        'ImportBTN
        '
        Me.ImportBTN.Location = New System.Drawing.Point(190, 227)
        Me.ImportBTN.Name = "ImportBTN"
        Me.ImportBTN.Size = New System.Drawing.Size(75, 23)
        Me.ImportBTN.TabIndex = 3
        Me.ImportBTN.Text = "&Import"
        Me.ImportBTN.UseVisualStyleBackColor = True
        '
        'CancelBTN
        '
        Me.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBTN.Location = New System.Drawing.Point(271, 227)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 23)
        Me.CancelBTN.TabIndex = 4
        Me.CancelBTN.Text = "&Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'ProgressLBL
        '
        Me.ProgressLBL.Location = New System.Drawing.Point(12, 12)
        Me.ProgressLBL.Name = "ProgressLBL"
        Me.ProgressLBL.Size = New System.Drawing.Size(334, 209)
        Me.ProgressLBL.TabIndex = 5
        Me.ProgressLBL.Text = "Reading appointments..."
        Me.ProgressLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PullAppts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(358, 262)
        Me.Controls.Add(Me.ProgressLBL)
        Me.Controls.Add(Me.CancelBTN)
        Me.Controls.Add(Me.ImportBTN)
        Me.Controls.Add(Me.UnselectAllBTN)
        Me.Controls.Add(Me.SelectAllBTN)
        Me.Controls.Add(Me.ListView1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PullAppts"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Pull Appointments"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents SelectAllBTN As System.Windows.Forms.Button
    Friend WithEvents UnselectAllBTN As System.Windows.Forms.Button
    Friend WithEvents ImportBTN As System.Windows.Forms.Button
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
    Friend WithEvents NameHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents DateHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents TimeHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents ReturnHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents ProgressLBL As System.Windows.Forms.Label
End Class
