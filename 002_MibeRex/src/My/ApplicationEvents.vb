Namespace My
    Partial Friend Class MyApplication
        ' The tax program starts the scheduler again with new arguments: the running one takes them.
        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            Global.MibeRex.Form1.StartupNextInstance(e)
        End Sub
    End Class
End Namespace
