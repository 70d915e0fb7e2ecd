Partial Class DDMListView
    Inherits System.Windows.Forms.ListView

    Friend WithEvents DragDropMenu As System.Windows.Forms.ContextMenuStrip
    Private components As System.ComponentModel.IContainer
    Friend WithEvents CopyDragItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MoveDragItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CancelDragItem As System.Windows.Forms.ToolStripMenuItem

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.DragDropMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyDragItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveDragItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CancelDragItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.DragDropMenu.SuspendLayout()
        Me.SuspendLayout()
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
        'CancelDragItem
        '
        Me.CancelDragItem.Name = "CancelDragItem"
        Me.CancelDragItem.Size = New System.Drawing.Size(132, 22)
        Me.CancelDragItem.Text = "Cancel"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(129, 6)
        '
        'DDMListView
        '
        Me.DragDropMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
