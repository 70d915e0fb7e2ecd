Imports System.IO

''' <summary>
''' The Archive Cabinet run as a program (mono MIRONIX.exe) from a Cabinet's program folder, with a
''' home (and so a registry) of its own, under the tests' X display.
''' </summary>
Public Class Program
    Implements IDisposable

    Public ReadOnly Proc As Process
    Public ReadOnly Window As String
    Public ReadOnly Errors As New Text.StringBuilder

    Public Sub New(cab As Cabinet, ParamArray args As String())
        For Each f In {"MIRONIX.exe", "MIRONIX.exe.config"}
            If Not File.Exists(Path.Combine(cab.Prog, f)) Then File.Copy(Path.Combine(Cabinet.Out, f), Path.Combine(cab.Prog, f))
        Next
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(cab.Prog, "MIRONIX.exe") & """" & String.Concat(args.Select(Function(a) " """ & a & """"))) With {.UseShellExecute = False}
        If Environment.GetEnvironmentVariable("XAUTHORITY") Is Nothing Then psi.EnvironmentVariables("XAUTHORITY") = Path.Combine(Environment.GetEnvironmentVariable("HOME"), ".Xauthority")
        psi.EnvironmentVariables("HOME") = Home(cab)
        psi.EnvironmentVariables("MONO_PATH") = Cabinet.Out
        psi.EnvironmentVariables("LD_LIBRARY_PATH") = Cabinet.Out
        psi.RedirectStandardError = True
        ' Mono's windows carry no pid: the program's window is the one that was not there before the start.
        Dim before = XDoTool("search --onlyvisible --name ""Archive Cabinet$""").Split(ControlChars.Lf)
        Proc = Process.Start(psi)
        AddHandler Proc.ErrorDataReceived, Sub(o, e)
                                               SyncLock Errors
                                                   Errors.AppendLine(e.Data)
                                               End SyncLock
                                           End Sub
        Proc.BeginErrorReadLine()
        For i = 1 To 60
            Threading.Thread.Sleep(500)
            Window = XDoTool("search --onlyvisible --name ""Archive Cabinet$""").Trim().Split(ControlChars.Lf).Except(before).LastOrDefault()
            If Window Is Nothing Then Window = ""
            If Window <> "" OrElse Proc.HasExited Then Exit For
        Next
        Threading.Thread.Sleep(1500)
    End Sub

    Public Shared Function Home(cab As Cabinet) As String
        Return Directory.CreateDirectory(Path.Combine(cab.Root, "home")).FullName
    End Function

    ''' <summary>A value the program keeps in HKCU\SOFTWARE\Belritec Software\DDM (Mono keeps it in the home).</summary>
    Public Shared Function Setting(cab As Cabinet, name As String) As String
        Dim file = Directory.GetFiles(Path.Combine(Home(cab), ".mono"), "values.xml", SearchOption.AllDirectories).Single(Function(f) f.ToLower.EndsWith(Path.Combine("belritec software", "ddm", "values.xml")))
        Return XElement.Load(file).Elements("value").Single(Function(v) v.@name = name).Value
    End Function

    ''' <summary>File > Exit, and the program ends.</summary>
    Public Sub ExitByMenu()
        ' A busy machine may draw the menu late: the clicks are tried again until the program ends.
        For i = 1 To 6
            ' Windows that in-process tests left behind may lie over the program's: raise it first.
            XDoTool("windowraise " & Window)
            XDoTool("mousemove --window " & Window & " 30 14 click 1")
            Threading.Thread.Sleep(1000 * i)
            XDoTool("mousemove --window " & Window & " 40 38 click 1")
            If Proc.WaitForExit(3000 * i) Then Exit For
            XDoTool("key Escape")
        Next
        Assert.True(Proc.HasExited, "the Archive Cabinet did not close")
        Assert.True(Proc.ExitCode = 0, Errors.ToString())
    End Sub

    Public Shared Function XDoTool(args As String) As String
        Using p = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim s = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return s
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Proc.HasExited Then Proc.Kill()
        Proc.Dispose()
    End Sub
End Class
