<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FENMEDEX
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FENMEDEX))
        Me.SelAllBTN = New System.Windows.Forms.Button
        Me.UnselAllBTN = New System.Windows.Forms.Button
        Me.OKBTN = New System.Windows.Forms.Button
        Me.CLOSEBTN = New System.Windows.Forms.Button
        Me.HLPBTN = New System.Windows.Forms.Button
        Me.ClientTVW = New System.Windows.Forms.TreeView
        Me.ProgressLBL = New System.Windows.Forms.Label
        Me.bkWorker = New System.ComponentModel.BackgroundWorker
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SelAllBTN
        '
        Me.SelAllBTN.Location = New System.Drawing.Point(300, 121)
        Me.SelAllBTN.Name = "SelAllBTN"
        Me.SelAllBTN.Size = New System.Drawing.Size(75, 23)
        Me.SelAllBTN.TabIndex = 0
        Me.SelAllBTN.Text = "&Select All"
        Me.SelAllBTN.UseVisualStyleBackColor = True
        '
        'UnselAllBTN
        '
        Me.UnselAllBTN.Location = New System.Drawing.Point(300, 150)
        Me.UnselAllBTN.Name = "UnselAllBTN"
        Me.UnselAllBTN.Size = New System.Drawing.Size(75, 23)
        Me.UnselAllBTN.TabIndex = 1
        Me.UnselAllBTN.Text = "&Unselect All"
        Me.UnselAllBTN.UseVisualStyleBackColor = True
        '
        'OKBTN
        '
        Me.OKBTN.Location = New System.Drawing.Point(300, 376)
        Me.OKBTN.Name = "OKBTN"
        Me.OKBTN.Size = New System.Drawing.Size(75, 23)
        Me.OKBTN.TabIndex = 2
        Me.OKBTN.Text = "&OK"
        Me.OKBTN.UseVisualStyleBackColor = True
        '
        'CLOSEBTN
        '
        Me.CLOSEBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CLOSEBTN.Location = New System.Drawing.Point(381, 376)
        Me.CLOSEBTN.Name = "CLOSEBTN"
        Me.CLOSEBTN.Size = New System.Drawing.Size(75, 23)
        Me.CLOSEBTN.TabIndex = 3
        Me.CLOSEBTN.Text = "&Close"
        Me.CLOSEBTN.UseVisualStyleBackColor = True
        '
        'HLPBTN
        '
        Me.HLPBTN.Location = New System.Drawing.Point(12, 376)
        Me.HLPBTN.Name = "HLPBTN"
        Me.HLPBTN.Size = New System.Drawing.Size(75, 23)
        Me.HLPBTN.TabIndex = 4
        Me.HLPBTN.Text = "&Help"
        Me.HLPBTN.UseVisualStyleBackColor = True
        '
        'ClientTVW
        '
        Me.ClientTVW.CheckBoxes = True
        Me.ClientTVW.FullRowSelect = True
        Me.ClientTVW.Location = New System.Drawing.Point(12, 71)
        Me.ClientTVW.Name = "ClientTVW"
        Me.ClientTVW.Size = New System.Drawing.Size(282, 299)
        Me.ClientTVW.TabIndex = 6
        '
        'ProgressLBL
        '
        Me.ProgressLBL.Location = New System.Drawing.Point(300, 213)
        Me.ProgressLBL.Name = "ProgressLBL"
        Me.ProgressLBL.Size = New System.Drawing.Size(156, 157)
        Me.ProgressLBL.TabIndex = 7
        '
        'bkWorker
        '
        Me.bkWorker.WorkerReportsProgress = True
        Me.bkWorker.WorkerSupportsCancellation = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(300, 71)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(156, 47)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "You may minimize this screen and continue working in the DDM."
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Location = New System.Drawing.Point(-5, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(469, 65)
        Me.Panel1.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(13, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(439, 55)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'FENMEDEX
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CLOSEBTN
        Me.ClientSize = New System.Drawing.Size(463, 411)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ProgressLBL)
        Me.Controls.Add(Me.ClientTVW)
        Me.Controls.Add(Me.HLPBTN)
        Me.Controls.Add(Me.CLOSEBTN)
        Me.Controls.Add(Me.OKBTN)
        Me.Controls.Add(Me.UnselAllBTN)
        Me.Controls.Add(Me.SelAllBTN)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FENMEDEX"
        Me.Text = "DDM Archive Utility"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SelAllBTN As System.Windows.Forms.Button
    Friend WithEvents UnselAllBTN As System.Windows.Forms.Button
    Friend WithEvents OKBTN As System.Windows.Forms.Button
    Friend WithEvents CLOSEBTN As System.Windows.Forms.Button
    Friend WithEvents HLPBTN As System.Windows.Forms.Button
    Friend WithEvents ClientTVW As System.Windows.Forms.TreeView
    Friend WithEvents ProgressLBL As System.Windows.Forms.Label
    Friend WithEvents bkWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
