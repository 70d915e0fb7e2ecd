Imports System.IO
Imports DorteMex

' What the main window hands on: a listed file, a returned diagnostics sheet and the video link to
' the desktop (xdg-open), and "Load DDM" to the cabinet program beside it.
Public Class ShellTests
    Implements IDisposable
    Private ReadOnly host As New Host

    ' Mono keeps the first xdg-open it finds, so one stand-in serves the whole run: first on PATH,
    ' it writes down what it was given.
    Private Shared ReadOnly OpenLog As String = Path.Combine(Host.Data, "opened.txt")
    Shared Sub New()
        Dim bin = Directory.CreateDirectory(Path.Combine(Host.Data, "bin")).FullName
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> '" & OpenLog & "'" & vbLf)
        Process.Start(New ProcessStartInfo("chmod", "+x """ & Path.Combine(bin, "xdg-open") & """") With {.UseShellExecute = False}).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", bin & ":" & Environment.GetEnvironmentVariable("PATH"))
    End Sub

    Private Shared Function Opened(action As Action) As String
        File.Delete(OpenLog)
        action()
        Host.WaitFor(Function() File.Exists(OpenLog), 10)
        Return File.ReadAllText(OpenLog).Trim()
    End Function

    <Fact>
    Public Sub DoubleClickingAListedFileOpensIt()
        Dim f = host.Start()
        f.WhichClientCMB.SelectedIndex = 0
        Dim w2 = host.Pdf(123456789, "w2.pdf")
        SubmitTabTests.AddFile(f, w2)
        f.FilestosubmitLBX.SelectedIndex = 0
        Assert.Equal(w2, Opened(Sub() f.FilestosubmitLBX.GetType().GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.FilestosubmitLBX, {EventArgs.Empty})))
    End Sub

    ' A result that carries a Diagnostics.xls (here added to the stand-in's finished bundle) is
    ' opened once it is downloaded.
    <Fact>
    Public Sub DownloadOpensAReturnedDiagnosticsSheet()
        host.BuyTokens(1)
        Dim f = host.Start()
        SubmitTabTests.SubmitJob(host, f)
        f.TabControl1.SelectedTab = f.StatusPAGE
        StatusTabTests.Refresh(f)
        Using z = Ionic.Zip.ZipFile.Read(Path.Combine(Host.Data, "PrimaryServices", host.Login, "jobs", "1001", "result.zip"))
            z.AddEntry("Diagnostics.xls", "diagnostics")
            z.Save()
        End Using
        f.JobsLVW.Items(0).Checked = True
        Assert.Equal(Path.Combine(host.ClientFolder(123456789), "DorteMex", "Diagnostics.xls"),
                     Opened(Sub() StatusTabTests.Download(f, Sub() f.DownloadBTN.PerformClick())))
    End Sub

    <Fact>
    Public Sub TheVideoButtonOpensTheVideo()
        Dim f = host.Start()
        Assert.Equal("https://vimeo.com/87804983", Opened(Sub() f.VideoBTN.PerformClick()))
    End Sub

    ' With the tax program's external document manager (Config.14), Load DDM starts the Working
    ' Cabinet beside DorteMex, which reads the same Config.14 and shows its window.
    <Fact>
    Public Sub LoadDDMStartsTheCabinet()
        Dim config = Path.Combine(host.Root, "cf", "Config.14")
        Dim text = File.ReadAllText(config).ToCharArray()
        text(3846) = "1"c
        File.WriteAllText(config, New String(text))
        Dim f = host.Start()
        DortemexStatus.exeDir = Path.GetDirectoryName(GetType(DortemexStatus).Assembly.Location)
        ' A temporary folder of its own: no cabinet already running takes this start.
        Dim tmp = Environment.GetEnvironmentVariable("TMPDIR")
        Environment.SetEnvironmentVariable("TMPDIR", Directory.CreateDirectory(Path.Combine(host.Root, "tmp")).FullName)
        Try
            f.ADDMBTN.PerformClick()
        Finally
            Environment.SetEnvironmentVariable("TMPDIR", tmp)
        End Try
        Dim cabinet As Process = Nothing
        Try
            Host.WaitFor(Function()
                             cabinet = Child("drkdms.exe")
                             Return cabinet IsNot Nothing
                         End Function, 10)
            Dim window = ""
            Host.WaitFor(Function()
                             window = XDo("search --onlyvisible --pid " & cabinet.Id & " --name ""Working Cabinet""")
                             Return window <> "" OrElse cabinet.HasExited
                         End Function, 60)
            Assert.NotEqual("", window)
        Finally
            If cabinet IsNot Nothing AndAlso Not cabinet.HasExited Then cabinet.Kill()
        End Try
    End Sub

    ' An account login that GWAuthorize refuses shows its message and ends DorteMex.exe (here a
    ' copy whose .config names this project's stand-in).
    <Fact>
    Public Sub ARefusedLoginEndsTheProgram()
        Dim config = Path.Combine(host.Root, "cf", "Config.14")
        Dim text = File.ReadAllText(config).ToCharArray()
        Call "wrong!".CopyTo(0, text, 4239, 6)
        File.WriteAllText(config, New String(text))
        Dim out = Path.GetDirectoryName(GetType(DortemexStatus).Assembly.Location)
        Dim exe = Path.Combine(Directory.CreateDirectory(Path.Combine(host.Root, "prog")).FullName, "DorteMex.exe")
        File.Copy(Path.Combine(out, "DorteMex.exe"), exe)
        File.WriteAllText(exe & ".config", File.ReadAllText(Path.Combine(out, "DorteMex.exe.config")).Replace("127.0.0.1:8731", "127.0.0.1:" & Host.Port))
        Dim psi As New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False, .WorkingDirectory = Path.Combine(host.Root, "BELRITEC14")}
        psi.EnvironmentVariables("MONO_PATH") = out
        psi.EnvironmentVariables("LD_LIBRARY_PATH") = out
        Using p = Process.Start(psi)
            Try
                Dim box = ""
                Host.WaitFor(Function()
                                 box = XDo("search --onlyvisible --pid " & p.Id & " --name ""^Login Error$""")
                                 Return box <> ""
                             End Function, 60)
                XDo("key --window " & box.Split(ControlChars.Lf)(0) & " Return")
                Assert.True(p.WaitForExit(20000), "DorteMex.exe did not end")
            Finally
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
    End Sub

    ' In the tax program's internal mode (the sample Config.14), Load DDM starts ddmcur.exe beside DorteMex.
    <Fact>
    Public Sub LoadDDMStartsTheInternalManager()
        Dim f = host.Start()
        DortemexStatus.exeDir = Path.GetDirectoryName(GetType(DortemexStatus).Assembly.Location)
        Dim log = Path.Combine(DortemexStatus.exeDir, "ddmcur.log")
        Dim had = If(File.Exists(log), File.ReadAllLines(log).Length, 0)
        f.ADDMBTN.PerformClick()
        Host.WaitFor(Function() File.Exists(log) AndAlso File.ReadAllLines(log).Length > had, 20)
    End Sub

    ''' <summary>The process this test process started with the given program on its command line.</summary>
    Private Shared Function Child(program As String) As Process
        Dim self = Process.GetCurrentProcess().Id.ToString
        For Each proc In Directory.GetDirectories("/proc")
            Try
                If File.ReadAllText(Path.Combine(proc, "cmdline")).Contains(program) AndAlso
                   File.ReadAllText(Path.Combine(proc, "stat")).Split(")"c).Last().Split(" "c)(2) = self Then
                    Return Process.GetProcessById(CInt(Path.GetFileName(proc)))
                End If
            Catch ex As Exception
            End Try
        Next
        Return Nothing
    End Function

    Private Shared Function XDo(args As String) As String
        Using p = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim s = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return s.Trim()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Dispose()
    End Sub
End Class
