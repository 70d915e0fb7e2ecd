Imports System.IO
Imports DocumentManager

Public Class FolderTests
    ' Find selects the first folder whose name holds the text, searched in the background.
    <Fact>
    Public Sub FindFolderByName()
        Dim tax As New Tax()
        Using f = tax.Open()
            f.TextBox1.Text = "correspond"
            f.Button1.PerformClick()
            Pump(Function() f.DdmTree1.SelectedNode.Text = "Correspondence")
            Assert.Equal("ADAMS, ANN (6789)\Correspondence", f.DdmTree1.SelectedNode.FullPath)
        End Using
    End Sub

    ' A new folder under the selected one, renamed, then deleted once empty; a folder with
    ' contents is not deleted.
    <Fact>
    Public Sub NewRenameDeleteFolder()
        Dim tax As New Tax()
        Dim docs = tax.Docs(Tax.Adams)
        Using f = tax.Open()
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(1)
            Dialogs.WhileShowing(Sub() f.TSB_New_Folder.PerformClick(), Typing("Letters"))
            Assert.True(Directory.Exists(Path.Combine(docs, "Letters")))
            Assert.Equal("Letters", f.DdmTree1.SelectedNode.Text)
            Dialogs.WhileShowing(Sub() f.RenameToolStripMenuItem1.PerformClick(), Typing("Mail"))
            Assert.True(Directory.Exists(Path.Combine(docs, "Mail")))
            Assert.False(Directory.Exists(Path.Combine(docs, "Letters")))
            Assert.Equal(Path.Combine(docs, "Mail"), f.DdmTree1.SelectedNode.Tag)
            f.DeleteToolStripMenuItem1.PerformClick()
            Assert.False(Directory.Exists(Path.Combine(docs, "Mail")))

            ' A folder whose name also stands in the path above it ("documents").
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes.Cast(Of TreeNode).First(Function(n) CStr(n.Tag) = docs)
            Dialogs.WhileShowing(Sub() f.TSB_New_Folder.PerformClick(), Typing("doc"))
            Dialogs.WhileShowing(Sub() f.RenameToolStripMenuItem1.PerformClick(), Typing("Memo"))
            Assert.Equal(Path.Combine(docs, "Memo"), f.DdmTree1.SelectedNode.Tag)

            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(1)
            Dim seen = Dialogs.WhileShowing(Sub() f.DeleteToolStripMenuItem1.PerformClick(), Sub(d) d.Close())
            Assert.Equal({"Delete Is Not Allowed"}, seen)
            Assert.True(Directory.Exists(docs))
        End Using
    End Sub
End Class
