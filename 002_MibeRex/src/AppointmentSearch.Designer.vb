<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AppointmentSearch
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
        Me.AfterDTP = New System.Windows.Forms.DateTimePicker()
        Me.SearchTermTXT = New System.Windows.Forms.TextBox()
        Me.SearchBTN = New System.Windows.Forms.Button()
        Me.CancelBTN = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.OpenBTN = New System.Windows.Forms.Button()
        Me.lvwItemsFound = New System.Windows.Forms.ListView()
        Me.SuspendLayout()
        '
        'AfterDTP
        '
        Me.AfterDTP.CustomFormat = "MM/dd/yyyy"
        Me.AfterDTP.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.AfterDTP.Location = New System.Drawing.Point(378, 12)
        Me.AfterDTP.Name = "AfterDTP"
        Me.AfterDTP.Size = New System.Drawing.Size(100, 20)
        Me.AfterDTP.TabIndex = 1
        '
        'SearchTermTXT
        '
        Me.SearchTermTXT.Location = New System.Drawing.Point(83, 12)
        Me.SearchTermTXT.Name = "SearchTermTXT"
        Me.SearchTermTXT.Size = New System.Drawing.Size(238, 20)
        Me.SearchTermTXT.TabIndex = 0
        '
        'SearchBTN
        '
        Me.SearchBTN.Location = New System.Drawing.Point(327, 294)
        Me.SearchBTN.Name = "SearchBTN"
        Me.SearchBTN.Size = New System.Drawing.Size(75, 23)
        Me.SearchBTN.TabIndex = 4
        Me.SearchBTN.Text = "&Search"
        Me.SearchBTN.UseVisualStyleBackColor = True
        '
        'CancelBTN
        '
        Me.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBTN.Location = New System.Drawing.Point(408, 294)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 23)
        Me.CancelBTN.TabIndex = 5
        Me.CancelBTN.Text = "&Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(343, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "After"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Search text"
        '
        'OpenBTN
        '
        Me.OpenBTN.Location = New System.Drawing.Point(246, 294)
        Me.OpenBTN.Name = "OpenBTN"
        Me.OpenBTN.Size = New System.Drawing.Size(75, 23)
        Me.OpenBTN.TabIndex = 3
        Me.OpenBTN.Text = "&Open"
        Me.OpenBTN.UseVisualStyleBackColor = True
        '
        'lvwItemsFound
        '
        Me.lvwItemsFound.AllowColumnReorder = True
        Me.lvwItemsFound.FullRowSelect = True
        Me.lvwItemsFound.GridLines = True
        Me.lvwItemsFound.LabelEdit = True
        Me.lvwItemsFound.Location = New System.Drawing.Point(1, 38)
        Me.lvwItemsFound.MultiSelect = False
        Me.lvwItemsFound.Name = "lvwItemsFound"
        Me.lvwItemsFound.Size = New System.Drawing.Size(493, 250)
        Me.lvwItemsFound.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwItemsFound.TabIndex = 2
        Me.lvwItemsFound.UseCompatibleStateImageBehavior = False
        Me.lvwItemsFound.View = System.Windows.Forms.View.Details
        '
        'AppointmentSearch
        '
        Me.AcceptButton = Me.SearchBTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(495, 323)
        Me.Controls.Add(Me.lvwItemsFound)
        Me.Controls.Add(Me.OpenBTN)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SearchBTN)
        Me.Controls.Add(Me.SearchTermTXT)
        Me.Controls.Add(Me.AfterDTP)
        Me.Controls.Add(Me.CancelBTN)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AppointmentSearch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MibeRex - Search Appointments"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AfterDTP As System.Windows.Forms.DateTimePicker
    Friend WithEvents SearchTermTXT As System.Windows.Forms.TextBox
    Friend WithEvents SearchBTN As System.Windows.Forms.Button
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OpenBTN As System.Windows.Forms.Button
    Friend WithEvents lvwItemsFound As System.Windows.Forms.ListView
End Class
