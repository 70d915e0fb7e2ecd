<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateManager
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UpdateManager))
        Me.Label1 = New System.Windows.Forms.Label
        Me.UpdateNotes = New System.Windows.Forms.ListView
        Me.Description = New System.Windows.Forms.ColumnHeader
        Me.DateColumn = New System.Windows.Forms.ColumnHeader
        Me.FileNameColumn = New System.Windows.Forms.ColumnHeader
        Me.UpdateButton = New System.Windows.Forms.Button
        Me.ExitButton = New System.Windows.Forms.Button
        Me.Automatic = New System.Windows.Forms.Button
        Me.HelpBtn = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Update Notes"
        '
        'UpdateNotes
        '
        Me.UpdateNotes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Description, Me.DateColumn, Me.FileNameColumn})
        Me.UpdateNotes.FullRowSelect = True
        Me.UpdateNotes.GridLines = True
        Me.UpdateNotes.Location = New System.Drawing.Point(10, 25)
        Me.UpdateNotes.MultiSelect = False
        Me.UpdateNotes.Name = "UpdateNotes"
        Me.UpdateNotes.Size = New System.Drawing.Size(342, 176)
        Me.UpdateNotes.TabIndex = 1
        Me.UpdateNotes.UseCompatibleStateImageBehavior = False
        Me.UpdateNotes.View = System.Windows.Forms.View.Details
        '
        'Description
        '
        Me.Description.Text = "Description"
        Me.Description.Width = 263
        '
        'DateColumn
        '
        Me.DateColumn.Text = "Date"
        Me.DateColumn.Width = 73
        '
        'FileNameColumn
        '
        Me.FileNameColumn.Text = ""
        Me.FileNameColumn.Width = 0
        '
        'UpdateButton
        '
        Me.UpdateButton.Location = New System.Drawing.Point(196, 207)
        Me.UpdateButton.Name = "UpdateButton"
        Me.UpdateButton.Size = New System.Drawing.Size(75, 23)
        Me.UpdateButton.TabIndex = 2
        Me.UpdateButton.Text = "Update"
        Me.UpdateButton.UseVisualStyleBackColor = True
        '
        'ExitButton
        '
        Me.ExitButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ExitButton.Location = New System.Drawing.Point(277, 207)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(75, 23)
        Me.ExitButton.TabIndex = 3
        Me.ExitButton.Text = "Exit"
        Me.ExitButton.UseVisualStyleBackColor = True
        '
        'Automatic
        '
        Me.Automatic.Location = New System.Drawing.Point(91, 207)
        Me.Automatic.Name = "Automatic"
        Me.Automatic.Size = New System.Drawing.Size(75, 23)
        Me.Automatic.TabIndex = 4
        Me.Automatic.Text = "Automatic"
        Me.Automatic.UseVisualStyleBackColor = True
        '
        'HelpBtn
        '
        Me.HelpBtn.Location = New System.Drawing.Point(10, 207)
        Me.HelpBtn.Name = "HelpBtn"
        Me.HelpBtn.Size = New System.Drawing.Size(75, 23)
        Me.HelpBtn.TabIndex = 5
        Me.HelpBtn.Text = "Help"
        Me.HelpBtn.UseVisualStyleBackColor = True
        '
        'UpdateManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ExitButton
        Me.ClientSize = New System.Drawing.Size(364, 242)
        Me.Controls.Add(Me.HelpBtn)
        Me.Controls.Add(Me.Automatic)
        Me.Controls.Add(Me.ExitButton)
        Me.Controls.Add(Me.UpdateButton)
        Me.Controls.Add(Me.UpdateNotes)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(370, 280)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(370, 210)
        Me.Name = "UpdateManager"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DDM - Update Manager"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UpdateNotes As System.Windows.Forms.ListView
    Friend WithEvents Description As System.Windows.Forms.ColumnHeader
    Friend WithEvents DateColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents UpdateButton As System.Windows.Forms.Button
    Friend WithEvents ExitButton As System.Windows.Forms.Button
    Friend WithEvents Automatic As System.Windows.Forms.Button
    Friend WithEvents HelpBtn As System.Windows.Forms.Button
    Friend WithEvents FileNameColumn As System.Windows.Forms.ColumnHeader
End Class
