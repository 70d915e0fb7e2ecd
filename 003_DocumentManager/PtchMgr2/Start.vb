Namespace My
    ' PTCHMGR2.EXE's start: the patch manager form (UnvPtchM) is its main form.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.DocumentManager.UnvPtchM
        End Sub
    End Class
End Namespace
