Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Microsoft.VisualBasic.ApplicationServices

''' <summary>
''' Keeps the program to one running copy a user: the first start listens on a loopback port that it
''' notes in a file in the temporary folder; a later start of the program hands its command line to
''' that copy and ends. The running copy raises StartUpNextInstance with those arguments on the
''' thread of its open window.
''' </summary>
Public Class SingleInstanceListener
    Public Event StartUpNextInstance(ByVal sender As Object, ByVal e As StartupEventArgs)

    Private ReadOnly portFile As String = Path.Combine(Path.GetTempPath(),
        GetType(SingleInstanceListener).Assembly.GetName().Name & "-" & Environment.UserName & ".port")
    Private listener As TcpListener

    Public Sub New()
        ' Only the program itself hands its arguments on and ends; a host that loads the assembly listens.
        If Reflection.Assembly.GetEntryAssembly() Is GetType(SingleInstanceListener).Assembly AndAlso HandOn() Then
            Environment.Exit(0)
        End If
        listener = New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        File.WriteAllText(portFile, CType(listener.LocalEndpoint, IPEndPoint).Port.ToString())
        Dim t As New Threading.Thread(AddressOf Listen)
        t.IsBackground = True
        t.Start()
    End Sub

    ''' <summary>Sends this start's arguments to a running copy; False when none answers.</summary>
    Private Function HandOn() As Boolean
        Dim port As Integer
        If Not File.Exists(portFile) OrElse Not Integer.TryParse(File.ReadAllText(portFile), port) Then Return False
        Try
            Using client As New TcpClient()
                client.Connect(IPAddress.Loopback, port)
                Using w As New BinaryWriter(client.GetStream())
                    Dim args = Environment.GetCommandLineArgs()
                    w.Write(args.Length - 1)
                    For i = 1 To args.Length - 1
                        w.Write(args(i))
                    Next
                End Using
            End Using
            Return True
        Catch ex As SocketException
            Return False
        End Try
    End Function

    Private Sub Listen()
        Do
            Dim args As New List(Of String)
            Try
                Using client = listener.AcceptTcpClient()
                    Using r As New BinaryReader(client.GetStream())
                        For i = 1 To r.ReadInt32()
                            args.Add(r.ReadString())
                        Next
                    End Using
                End Using
            Catch ex As IOException
                Continue Do
            End Try
            ' The handler works on the open window, so it runs on that window's thread.
            Dim window As Form = Nothing
            Do While window Is Nothing
                If Application.OpenForms.Count > 0 Then window = Application.OpenForms(0) Else Threading.Thread.Sleep(100)
            Loop
            Dim e As New StartupEventArgs(New ReadOnlyCollection(Of String)(args))
            window.BeginInvoke(Sub() RaiseEvent StartUpNextInstance(Me, e))
        Loop
    End Sub
End Class
