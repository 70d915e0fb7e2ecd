Partial Class DDMTree
    Inherits System.Windows.Forms.TreeView

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.DragDropMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyDragItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveDragItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CancelDragItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DragDropContext1 = New DragDropContext()
        Me.CopyDragMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveDragMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CancelDragMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DragDropMenu.SuspendLayout()
        Me.DragDropContext1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'DragDropMenu
        '
        Me.DragDropMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyDragItem, Me.MoveDragItem, Me.ToolStripSeparator1, Me.CancelDragItem})
        Me.DragDropMenu.Name = "DragDropMenu"
        Me.DragDropMenu.Size = New System.Drawing.Size(133, 76)
        '
        'CopyDragItem
        '
        Me.CopyDragItem.Name = "CopyDragItem"
        Me.CopyDragItem.Size = New System.Drawing.Size(132, 22)
        Me.CopyDragItem.Text = "Copy Here"
        '
        'MoveDragItem
        '
        Me.MoveDragItem.Name = "MoveDragItem"
        Me.MoveDragItem.Size = New System.Drawing.Size(132, 22)
        Me.MoveDragItem.Text = "Move Here"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(129, 6)
        '
        'CancelDragItem
        '
        Me.CancelDragItem.Name = "CancelDragItem"
        Me.CancelDragItem.Size = New System.Drawing.Size(132, 22)
        Me.CancelDragItem.Text = "Cancel"
        '
        'DragDropContext1
        '
        Me.DragDropContext1.destinationNode = Nothing
        Me.DragDropContext1.files = Nothing
        Me.DragDropContext1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyDragMenuItem, Me.MoveDragMenuItem, Me.ToolStripSeparator2, Me.CancelDragMenuItem})
        Me.DragDropContext1.Name = "DragDropContext1"
        Me.DragDropContext1.Size = New System.Drawing.Size(133, 76)
        '
        'CopyDragMenuItem
        '
        Me.CopyDragMenuItem.Name = "CopyDragMenuItem"
        Me.CopyDragMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.CopyDragMenuItem.Text = "Copy Here"
        '
        'MoveDragMenuItem
        '
        Me.MoveDragMenuItem.Name = "MoveDragMenuItem"
        Me.MoveDragMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.MoveDragMenuItem.Text = "Move Here"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(129, 6)
        '
        'CancelDragMenuItem
        '
        Me.CancelDragMenuItem.Name = "CancelDragMenuItem"
        Me.CancelDragMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.CancelDragMenuItem.Text = "Cancel"
        '
        'DDMTree
        '
        Me.LineColor = System.Drawing.Color.Black
        Me.DragDropMenu.ResumeLayout(False)
        Me.DragDropContext1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents DragDropMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyDragItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MoveDragItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CancelDragItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DragDropContext1 As DragDropContext
    Friend WithEvents CopyDragMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MoveDragMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CancelDragMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
