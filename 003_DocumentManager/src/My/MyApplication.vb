' Handles two application-framework events: an unhandled exception is appended to a log file, and
' a later launch of the program is passed to the already open DDM form.
Namespace My
    Partial Class MyApplication
        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            ' The relative file name resolves against the current working directory, and True
            ' appends, so entries from earlier crashes are kept.
            Using WriteText As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter("mironix.log", True)
                WriteText.WriteLine(Now.ToString)
                WriteText.WriteLine("Message: " & e.Exception.Message.ToString)
                WriteText.WriteLine()
                WriteText.WriteLine()
                ' The inner exception is written with ToString, which includes its stack trace; it
                ' is left empty when there is none.
                WriteText.WriteLine("InnerException: " & If(e.Exception.InnerException Is Nothing, "", e.Exception.InnerException.ToString))
                WriteText.WriteLine()
                WriteText.WriteLine()
                WriteText.Close()
            End Using

        End Sub

        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            Dim form As Form
            ' Only the first open DDM form gets the new launch's arguments; if none is open, they
            ' are ignored.
            For Each form In My.Application.OpenForms
                If TypeOf form Is Global.DocumentManager.DDM Then
                    Dim ddm As Global.DocumentManager.DDM = CType(form, Global.DocumentManager.DDM)
                    ddm.StartupNextInstance(e)
                    Exit For
                End If
            Next
        End Sub
    End Class
End Namespace
