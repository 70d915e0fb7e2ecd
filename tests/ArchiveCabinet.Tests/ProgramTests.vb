Imports System.IO

Public Class ProgramTests
    Private ReadOnly cab As New Cabinet()
    Private Const Folder As String = "OFFICE\Policies\2014"

    ' Mono's windows carry no _NET_WM_PID, so xdotool's "search --pid --name" (any condition)
    ' finds every window with the program's title: also a main window that an in-process test of
    ' this run left on the screen, which Program would then take for the program's and click. No
    ' program runs here yet, so each such window is one of those: it is taken off the screen.
    Public Sub New()
        For Each w In Program.XDoTool("search --onlyvisible --name ""Archive Cabinet$""").Split(ControlChars.Lf).Where(Function(x) x.Trim() <> "")
            Program.XDoTool("windowunmap " & w.Trim())
        Next
    End Sub

    Private Function Ini() As String
        Return File.ReadAllText(Path.Combine(cab.Prog, "DMSSetup.INI"))
    End Function

    ' The command line names a folder to select; on Exit the window's size, state and the folder
    ' are kept, and the next start without arguments restores them. (Without a window manager
    ' the window cannot be maximized here, so the state kept is "not maximized".)
    <Fact>
    Public Sub ExitKeepsSizeStateAndFolderForTheNextStart()
        Using p As New Program(cab, Path.Combine(cab.Data, "OFFICE", "Policies", "2014"), "")
            Program.XDoTool("windowsize " & p.Window & " 900 650")
            Threading.Thread.Sleep(800)
            p.ExitByMenu()
        End Using
        ' The form's size is the window's with its borders.
        Dim width = Program.Setting(cab, "Width"), height = Program.Setting(cab, "Height")
        Assert.Equal(Folder, Program.Setting(cab, "SearchFolder"))
        Assert.InRange(CInt(width), 900, 920)
        Assert.InRange(CInt(height), 650, 690)
        Assert.Contains("Maximized=0", Ini())

        Using p As New Program(cab)
            p.ExitByMenu()
        End Using
        Assert.Equal(Folder, Program.Setting(cab, "SearchFolder"))
        Assert.Equal(width, Program.Setting(cab, "Width"))
        Assert.Equal(height, Program.Setting(cab, "Height"))
    End Sub

    ' A second start hands its folder to the one already running, and ends.
    <Fact>
    Public Sub SecondStartHandsItsFolderToTheFirst()
        Using first As New Program(cab)
            Using second As New Program(cab, Path.Combine(cab.Data, "OFFICE", "Policies", "2014"), "")
                Assert.True(second.Proc.WaitForExit(20000), "the second start did not end")
            End Using
            Threading.Thread.Sleep(1000)
            first.ExitByMenu()
        End Using
        Assert.Equal(Folder, Program.Setting(cab, "SearchFolder"))
    End Sub
End Class
