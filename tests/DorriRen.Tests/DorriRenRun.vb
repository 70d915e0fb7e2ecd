Imports System.IO
Imports FileHelpers

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One start of DorriRen.exe as MibeRex makes it: the tax program's folders (cf\Config.14 from
''' stubs/TaxData, appts.sch under BELRITEC14\SCHEDULE) with the working directory in BELRITEC14, and
''' the Outlook.com stand-in's folder with the account pat@outlook.com. The windows it opens are
''' answered in order by xdotool.
''' </summary>
Public Class DorriRenRun
    Implements IDisposable

    Public Shared ReadOnly Out As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Root As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "dorriren-" & Path.GetRandomFileName())).FullName
    Public ReadOnly Seen As New List(Of String)

    Public Sub New(ParamArray appts() As Appointment)
        Directory.CreateDirectory(Path.Combine(Root, "cf"))
        File.Copy(Path.Combine(Out, "..", "stubs", "TaxData", "cf", "Config.14"), Path.Combine(Root, "cf", "Config.14"))
        Directory.CreateDirectory(Path.Combine(Root, "BELRITEC14", "SCHEDULE"))
        Directory.CreateDirectory(Events)
        File.WriteAllText(Path.Combine(Root, "live", "accounts.txt"), "pat@outlook.com|secret" & vbLf)
        For i = 0 To appts.Length - 1
            appts(i).recordNumber = i
        Next
        Dim engine As New FileHelperEngine(Of Appointment) With {.NewLineForWrite = vbCrLf, .Encoding = Text.Encoding.ASCII}
        engine.WriteFile(ApptsFile, appts)
    End Sub

    Public ReadOnly Property ApptsFile As String
        Get
            Return Path.Combine(Root, "BELRITEC14", "SCHEDULE", "appts.sch")
        End Get
    End Property

    Public ReadOnly Property Events As String
        Get
            Return Path.Combine(Root, "live", "pat@outlook.com", "events")
        End Get
    End Property

    Public Shared Function Appt(preparer As String, name As String, start As Date, Optional exported As Boolean = False) As Appointment
        Return New Appointment With {.preparer = preparer, .apptType = "I", .firstName = name, .clientStat = "X",
                                     .start = start, .end = start.AddHours(1), .recurrenceEnd = start, .exported = exported}
    End Function

    Public Function Appts() As Appointment()
        Return New FileHelperEngine(Of Appointment)().ReadFile(ApptsFile)
    End Function

    ''' <summary>An event put into the account's calendar (times in UTC, as the service keeps them).</summary>
    Public Sub PutEvent(id As String, name As String, start As Date, Optional description As String = "", Optional location As String = "")
        Dim x = <event><name><%= name %></name><description><%= description %></description><location><%= location %></location>
                    <start_time><%= start.ToUniversalTime().ToString("yyyy-MM-ddTHH:mm:ss+00:00") %></start_time>
                    <end_time><%= start.AddHours(1).ToUniversalTime().ToString("yyyy-MM-ddTHH:mm:ss+00:00") %></end_time></event>
        x.Save(Path.Combine(Events, id & ".xml"))
    End Sub

    ''' <summary>The events in the account's calendar: name and start.</summary>
    Public Function EventList() As List(Of Tuple(Of String, DateTimeOffset))
        Return Directory.GetFiles(Events, "*.xml").Select(Function(f) XElement.Load(f)).
            Select(Function(x) Tuple.Create(x.<name>.Value, DateTimeOffset.Parse(x.<start_time>.Value))).OrderBy(Function(t) t.Item2).ToList()
    End Function

    ''' <summary>The sign-in window's answer: account, password, Return.</summary>
    Public Shared Function SignIn(Optional password As String = "secret") As Tuple(Of String, String())
        Return Answer("Sign in to Outlook.com", "type pat@outlook.com", "key Tab", "type " & password, "key Return")
    End Function

    Public Shared Function Answer(title As String, ParamArray commands() As String) As Tuple(Of String, String())
        Return Tuple.Create(title, commands)
    End Function

    ''' <summary>
    ''' Runs DorriRen.exe with args; each step waits for a window of that title and sends it its
    ''' xdotool commands. Returns the exit code (an error exit throws with what it wrote); the titles
    ''' answered are in Seen.
    ''' </summary>
    Public Function Run(args As String, ParamArray steps() As Tuple(Of String, String())) As Integer
        Return Run(args, steps, 1)
    End Function

    Private Function Run(args As String, steps() As Tuple(Of String, String()), tries As Integer) As Integer
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(Out, "DorriRen.exe") & """ " & args) With {
            .UseShellExecute = False, .RedirectStandardError = True, .WorkingDirectory = Path.Combine(Root, "BELRITEC14")}
        psi.EnvironmentVariables("LIVE_STANDIN_FOLDER") = Path.Combine(Root, "live")
        Dim errors As New Text.StringBuilder
        Using p = Process.Start(psi)
            AddHandler p.ErrorDataReceived, Sub(o, e) errors.AppendLine(e.Data)
            p.BeginErrorReadLine()
            Dim until = Date.Now.AddSeconds(90)
            Dim n = 0
            While Not p.WaitForExit(300)
                If Date.Now > until Then p.Kill() : Throw New TimeoutException("DorriRen.exe did not end; answered: " & String.Join(", ", Seen))
                If n >= steps.Length Then Continue While
                Dim w = XDoTool("search --onlyvisible --pid " & p.Id & " --name ""^" & steps(n).Item1 & "$""").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault()
                If w Is Nothing Then Continue While
                Threading.Thread.Sleep(700)
                XDoTool("windowraise " & w & " windowfocus --sync " & w)
                For Each c In steps(n).Item2
                    XDoTool(c)
                    Threading.Thread.Sleep(200)
                Next
                Seen.Add(steps(n).Item1)
                n += 1
            End While
            p.WaitForExit()
            ' Under load Mono's X11 driver now and then fails to open the display it was given: start again.
            If p.ExitCode <> 0 AndAlso n = 0 AndAlso errors.ToString().Contains("Could not open display") AndAlso tries < 3 Then Return Run(args, steps, tries + 1)
            If p.ExitCode <> 0 Then Throw New Exception("DorriRen.exe ended with " & p.ExitCode & ": " & errors.ToString())
            Return p.ExitCode
        End Using
    End Function

    Private Shared Function XDoTool(args As String) As String
        Using x = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim output = x.StandardOutput.ReadToEnd()
            x.WaitForExit()
            Return output
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(Root, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
