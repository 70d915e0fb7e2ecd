Imports System.IO
Imports System.Net.Sockets
Imports DorteMex

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A tax program's folders as DorteMex finds them (working directory BELRITEC14, ..\cf\Config.14,
''' BELRITEC14\DBF with name14.ndx, client folders under BELRITEC14\DT) and an account of its own,
''' with no tokens, at the service stand-in on the port of this project's app.config (one stand-in
''' for the test run: a client keeps its connections to it).
''' </summary>
Public Class Host
    Implements IDisposable

    Public Const Port As Integer = 8741
    Public ReadOnly Acct As Integer = New Random().Next(10000, 99999)
    Public Shared ReadOnly Clients As (Name As String, Ssn As Integer)() = {("ADAMS, ANN", 123456789), ("BAKER, BOB", 222334444)}
    Public ReadOnly Root As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Public Shared ReadOnly Data As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "GWAuthorize")).Parent.FullName
    Public ReadOnly Dbf As String
    Private Shared service As Process
    Private ReadOnly cwd As String = Environment.CurrentDirectory

    Public Sub New()
        Dim prog = Directory.CreateDirectory(Path.Combine(Root, "BELRITEC14")).FullName
        Dbf = Directory.CreateDirectory(Path.Combine(prog, "DBF", "DorteMex")).Parent.FullName
        Directory.CreateDirectory(Path.Combine(Root, "cf"))
        Dim cfg = New String(" "c, 4412).ToCharArray()
        Dim put = Sub(off As Integer, value As String) value.CopyTo(0, cfg, off, value.Length)
        put(0, Path.Combine(prog, "DT") & "/")
        put(1224, "..") ' the Working Cabinet's drive of BELRITEC14\DBF (Load DDM)
        put(1226, Acct.ToString)
        put(3846, "0")
        put(4239, "pass42")
        put(4410, "..")
        File.WriteAllText(Path.Combine(Root, "cf", "Config.14"), New String(cfg))
        Using w As New BinaryWriter(File.Create(Path.Combine(Dbf, "name14.ndx")))
            For Each c In Clients
                w.Write(Text.Encoding.ASCII.GetBytes(c.Name.PadRight(50) & " "))
                w.Write(CUInt(c.Ssn))
                w.Write(Text.Encoding.ASCII.GetBytes(c.Name.PadRight(50) & Space(22)))
            Next
        End Using
        Environment.CurrentDirectory = prog
        File.AppendAllText(Path.Combine(Data, "GWAuthorize", "accounts.txt"), Acct & "|pass42|" & Login & "|svc" & Acct & "|0" & vbLf)
        If service IsNot Nothing Then Return
        Dim exe = Path.Combine(Path.GetDirectoryName(GetType(DortemexStatus).Assembly.Location), "ServiceStandIn.exe")
        ' A stand-in of an earlier test run ends with its process: wait for the port, then start
        ' this run's, which ends with this test process.
        WaitForPort(False)
        Dim watch = "mono '" & exe & "' " & Port & " '" & Data & "' >'" & Data & "/standin.log' 2>&1 & s=$!; while kill -0 " & Process.GetCurrentProcess().Id & " 2>/dev/null; do sleep 1; done; kill $s"
        service = Process.Start(New ProcessStartInfo("sh", "-c """ & watch & """") With {.UseShellExecute = False})
        WaitForPort(True)
    End Sub

    Private Shared Sub WaitForPort(open As Boolean)
        For i = 1 To 150
            Try
                Using New TcpClient("127.0.0.1", Port)
                End Using
                If open Then Return
            Catch ex As SocketException
                If Not open Then Return
            End Try
            Threading.Thread.Sleep(100)
        Next
    End Sub

    ''' <summary>The client's documents folder, as DorteMex builds it from name14.ndx.</summary>
    Public Function ClientFolder(ssn As Integer) As String
        Return Directory.CreateDirectory(Path.Combine(Root, "BELRITEC14", "DT", ssn.ToString("000000000").Last, GWDownload.encryptSSN(ssn.ToString), "documents")).FullName
    End Function

    ''' <summary>A one-page PDF in the client's folder; a user password when one is given.</summary>
    Public Function Pdf(ssn As Integer, name As String, Optional password As String = Nothing) As String
        Dim file = Path.Combine(ClientFolder(ssn), name)
        Using doc As New PdfSharp.Pdf.PdfDocument()
            doc.AddPage()
            If password IsNot Nothing Then doc.SecuritySettings.UserPassword = password
            doc.Save(file)
        End Using
        Return file
    End Function

    ''' <summary>The account buys tokens: the stand-in's own record of them.</summary>
    Public Sub BuyTokens(count As Integer)
        File.WriteAllText(Path.Combine(Directory.CreateDirectory(Path.Combine(Data, "PrimaryServices", Login)).FullName, "tokens"), count.ToString)
    End Sub

    Public ReadOnly Property GWCfg As String
        Get
            Return Path.Combine(Dbf, "GW.CFG")
        End Get
    End Property

    ''' <summary>Starts DorteMex's main window and waits for its client list and first refresh.</summary>
    Public Function Start() As DortemexStatus
        Dim f As New DortemexStatus
        NoMessage(Sub()
                      f.Show()
                      WaitFor(Function() f.WhichClientCMB.Items.Count = Clients.Length AndAlso Not f.BackgroundWorker1.IsBusy AndAlso Not f.BackgroundWorker2.IsBusy)
                  End Sub)
        Return f
    End Function

    ''' <summary>Runs the action and fails with the text of any message box it shows.</summary>
    Public Shared Sub NoMessage(action As Action)
        Dim texts As New List(Of String)
        Dialogs.WhileShowing(action, Sub(d)
                                         If TypeOf d Is DortemexStatus Then Return
                                         texts.Add(d.Text & ": " & String.Join(" ", d.Controls.Cast(Of Control).Select(Function(c) c.Text)))
                                         Press(d, "OK")
                                     End Sub)
        Assert.Empty(texts)
    End Sub

    Public Shared Sub WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 30)
        Dim until = Date.Now.AddSeconds(seconds)
        While Not condition() AndAlso Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.True(condition(), "timed out")
    End Sub

    ''' <summary>Answers a modal window once the button shows the given text (a finished worker).</summary>
    Public Shared Sub ClickWhen(button As Button, text As String)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               If button.Text = text Then
                                   t.Stop()
                                   button.PerformClick()
                               End If
                           End Sub
        t.Start()
    End Sub

    Public Shared Sub Press(d As Form, text As String)
        d.Controls.OfType(Of Button)().Concat(d.Controls.OfType(Of Control).SelectMany(Function(c) c.Controls.OfType(Of Button)())).
            First(Function(b) b.Text.Replace("&", "") = text).PerformClick()
    End Sub

    Public ReadOnly Property Login As String
        Get
            Return "firm" & Acct
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        Environment.CurrentDirectory = cwd
    End Sub
End Class
