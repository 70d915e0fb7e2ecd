Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports FileHelpers
Imports MibeRex

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tax program's folders (a copy of stubs/TaxData: cf\Config.14, BELRITEC14\CF\TAXPREP with
''' the preparers pat, lee, admin and temp (no scheduler access), SCHEDULE with pat.dsh and
''' lee.dsh) with the working directory in BELRITEC14, and an appts.sch made for this week.
''' </summary>
Public Class Sched
    Public Shared ReadOnly Out As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Root As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Public ReadOnly Folder As String
    Public ReadOnly Appts As String
    ' Monday of this week; the appointments are placed from it.
    Public Shared ReadOnly Monday As Date = Today.AddDays(-((CInt(Today.DayOfWeek) + 6) Mod 7))

    Public Sub New()
        Dim sample = Path.GetFullPath(Path.Combine(Out, "..", "stubs", "TaxData"))
        For Each f In Directory.GetFiles(sample, "*", SearchOption.AllDirectories)
            Dim target = Root & f.Substring(sample.Length)
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(f, target)
        Next
        Environment.CurrentDirectory = Path.Combine(Root, "BELRITEC14")
        ' What the scheduler remembers (My.Settings) starts blank.
        MibeRex.My.Settings.LastPrepList = ""
        MibeRex.My.Settings.InitialLocation = ""
        MibeRex.My.Settings.LastLoggedUser = ""
        Folder = Path.Combine(Root, "BELRITEC14", "SCHEDULE")
        Appts = Path.Combine(Folder, "appts.sch")
        Write(Record("pat", "ANN", "ADAMS", Monday.AddHours(9), 60),
              Record("pat", "BOB", "BAKER", Monday.AddDays(2).AddHours(10.5), 45),
              Record("lee", "CAROL", "CHEN", Monday.AddHours(11), 60),
              Record("pat", "DAVE", "DIAZ", Monday.AddDays(9).AddHours(14), 30))
    End Sub

    Public Shared Function Record(prep As String, first As String, last As String, start As Date, minutes As Integer) As Appointment
        Return New Appointment With {.preparer = prep, .firstName = first, .lastName = last, .companyName = "", .start = start,
            .end = start.AddMinutes(minutes), .apptType = "I", .clientStat = "X", .ssn = "", .phoneDay = "", .extDay = "",
            .phoneEve = "", .extEve = "", .phoneCell = "", .comment = "", .street = "", .city = "", .st = "", .zip = "",
            .email = "", .groupGUID = "", .recurrenceGUID = "", .recurrenceType = "", .showedUp = "", .recurrenceEnd = start}
    End Function

    ''' <summary>Writes appts.sch as the scheduler does: fixed-width ASCII records with CRLF ends.</summary>
    Public Sub Write(ParamArray records() As Appointment)
        For i = 0 To records.Length - 1
            records(i).recordNumber = i
        Next
        Dim engine As New FileHelperEngine(Of Appointment) With {.Encoding = Text.Encoding.ASCII}
        engine.NewLineForWrite = vbCrLf
        engine.WriteFile(Appts, records)
    End Sub

    <DllImport("__Internal")>
    Private Shared Function mono_runtime_set_main_args(argc As Integer, argv As String()) As Integer
    End Function

    ''' <summary>
    ''' The main form as My.Application creates it (its default instance), started with this
    ''' command line (Form1_Load reads Environment.GetCommandLineArgs) and shown; each window it
    ''' opens is answered by answer (closed when none) and its title kept in Seen.
    ''' </summary>
    Public Seen As New List(Of String)
    Public Function Open(args As String(), Optional answer As Action(Of Form) = Nothing) As Form1
        Dim all = {Path.Combine(Out, "MibeRex.exe")}.Concat(args).ToArray()
        mono_runtime_set_main_args(all.Length, all)
        Dim f = MibeRex.My.MyProject.Forms.Form1
        Seen.AddRange(Answering(Sub()
                                    f.Show()
                                    Application.DoEvents()
                                End Sub, If(answer, Sub(d) d.Close())))
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Like Dialogs.WhileShowing, but answers every new window, also one shown again with the same title.</summary>
    Public Shared Function Answering(action As Action, answer As Action(Of Form)) As List(Of String)
        Dim seen As New List(Of String)
        Dim done As New HashSet(Of Form)
        Dim before = Application.OpenForms.Cast(Of Form)().ToList()
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               Dim open = Application.OpenForms.Cast(Of Form)().Except(before).ToList()
                               done.RemoveWhere(Function(d) Not open.Contains(d) OrElse Not d.Visible)
                               For Each d In open
                                   If d.Visible AndAlso Not TypeOf d Is Form1 AndAlso done.Add(d) Then
                                       seen.Add(d.Text & ": " & Message(d))
                                       d.BeginInvoke(answer, d)   ' from the message loop, so what the answer opens is answered too
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>A message box's text (Mono's MessageBoxForm keeps it in msgbox_text), else the labels'.</summary>
    Public Shared Function Message(d As Form) As String
        Dim field = d.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If field IsNot Nothing Then Return CStr(field.GetValue(d))
        Return String.Join(" ", All(d).OfType(Of Label).Select(Function(l) l.Text))
    End Function

    ''' <summary>The names on the items the calendar shows.</summary>
    Public Shared Function Shown(f As Form1) As String()
        Return f.Calendar1.Items.Select(Function(i) i.firstName.Trim).OrderBy(Function(n) n).ToArray()
    End Function

    ''' <summary>Presses the window's button with this text.</summary>
    Public Shared Sub Press(d As Form, text As String)
        All(d).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = text).PerformClick()
    End Sub

    ''' <summary>Answers No where the window has that button, else closes it.</summary>
    Public Shared Sub No(d As Form)
        Dim b = All(d).OfType(Of Button)().FirstOrDefault(Function(x) x.Text.Replace("&", "") = "No")
        If b Is Nothing Then d.Close() Else b.PerformClick()
    End Sub

    Public Shared Sub Check(f As Form1, prep As String, Optional value As Boolean = True)
        f.PrepsLB.SetItemChecked(f.PrepsLB.Items.IndexOf(prep), value)
    End Sub

    Public Shared Sub Close(f As Form1)
        f.Close()
        f.Dispose()
        Application.DoEvents()
    End Sub
End Class
