' Handles the command line passed by a later launch of the program and applies it to the
' already-open main form DDM. When the listener raises its next-instance event, the window is
' restored and arguments 1 to 5 set the data path, database path and preparer name, load a client
' and may press a toolbar button. The constructor turns off the framework's own single-instance
' mode, so this listener is the only route for later launches.
Imports System.IO

Namespace My
    Partial Class MyApplication

        Private WithEvents singleInst As New SingleInstanceListener

        Private Sub singleInst_StartUpNextInstance(ByVal sender As Object, ByVal ev As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles singleInst.StartUpNextInstance

            ' Minimizing and then restoring forces a state change, so the window comes up in
            ' Normal state even if it was already minimized.
            DDM.WindowState = FormWindowState.Minimized
            DDM.WindowState = FormWindowState.Normal

            If ev.CommandLine.Count = 0 Then
            Else
                If ev.CommandLine.Count > 1 Then
                    DDM.dataPath = ev.CommandLine.Item(1)
                    ' Leaves exactly one trailing separator: "C:\data\\" becomes "C:\data\".
                    DDM.dataPath = DDM.dataPath.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
                    ' A '#' marks a path that must not end in a separator. "C:\data#" becomes
                    ' "C:\data#\" and then "C:\data".
                    If DDM.dataPath.Contains("#") Then
                        DDM.dataPath = DDM.dataPath.TrimEnd(Path.DirectorySeparatorChar)
                        DDM.dataPath = DDM.dataPath.TrimEnd("#")
                    End If
                    ' A path starting with a backslash is taken as relative to the drive root.
                    ' With exeDir "D:\app\", "\data\" becomes "D:\data\".
                    If DDM.dataPath.StartsWith("\") Then
                        DDM.dataPath = Path.GetPathRoot(DDM.exeDir).TrimEnd("\") & DDM.dataPath
                    End If
                    DDM.DataPathStatusBar.Text = DDM.dataPath.ToUpper
                    If ev.CommandLine.Count > 2 Then
                        DDM.dbfPath = ev.CommandLine.Item(2)
                        If ev.CommandLine.Count > 3 Then 'stacking
                            DDM.preparerName = ev.CommandLine.Item(3)
                            If ev.CommandLine.Count > 4 Then
                                If ev.CommandLine.Item(0) <> "" And ev.CommandLine.Item(4) <> "" Then 'don't call close when its the first call
                                    'close existing client
                                    DDM.DdmTree1.loadSingleClient(ev.CommandLine.Item(0), ev.CommandLine.Item(4))
                                    DDM.ShowHideBTN.Text = "Show"
                                    ' Arguments 0 and 4 are only used to load a client, so
                                    ' argument 5 is checked in both branches.
                                    If ev.CommandLine.Count > 5 Then
                                        If ev.CommandLine.Item(5) = "GW" Then
                                            DDM.TSB_DorteMex.PerformClick()
                                        End If
                                    End If
                                Else
                                    If ev.CommandLine.Count > 5 Then
                                        If ev.CommandLine.Item(5) = "GW" Then
                                            DDM.TSB_DorteMex.PerformClick()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        End Sub

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            ' Kept off so the framework does not handle later launches, which would bypass
            ' singleInst.
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterAllFormsClose
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.DocumentManager.DDM
        End Sub
    End Class
End Namespace
