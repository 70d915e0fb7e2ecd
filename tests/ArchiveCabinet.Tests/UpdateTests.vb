Imports System.IO
Imports DocumentManager

''' <summary>
''' The update path: the Update Manager and the patch manager PTCHMGR2.EXE it starts
''' (UnvPtchM) against the update server of the service stand-in (stubs/Services) and the
''' RTPatch stand-in (stubs/RTPatch).
''' </summary>
Public Class UpdateTests
    Private Const Port As Integer = 8763
    Private ReadOnly cab As New Cabinet()

    ''' <summary>Copies the patch manager to name in the program folder (standing in there for a program of that name), with its native stand-ins.</summary>
    Private Function Copy(name As String) As String
        Dim f = Path.Combine(cab.Prog, name)
        For Each so In {"libkernel32ini.so", "libpatchw32.so"}
            If Not File.Exists(Path.Combine(cab.Prog, so)) Then File.Copy(Path.Combine(Cabinet.Out, so), Path.Combine(cab.Prog, so))
        Next
        File.Copy(Path.Combine(Cabinet.Out, "PTCHMGR2.EXE"), f)
        File.Copy(Path.Combine(Cabinet.Out, "PTCHMGR2.EXE.config"), f & ".config")
        Return f
    End Function

    ''' <summary>Whether a process (mono) runs exe with the arguments args within 40 s; it is ended.</summary>
    Private Shared Function Ran(exe As String, ParamArray args As String()) As Boolean
        For i = 1 To 40
            For Each d In Directory.GetDirectories("/proc").Where(Function(x) Path.GetFileName(x).All(AddressOf Char.IsDigit))
                Dim cmd = ""
                Try
                    cmd = File.ReadAllText(Path.Combine(d, "cmdline"))
                Catch ex As Exception
                End Try
                If cmd.Split(ChrW(0)).Skip(1).SequenceEqual({exe}.Concat(args).Concat({""})) Then
                    Process.GetProcessById(CInt(Path.GetFileName(d))).Kill()
                    Return True
                End If
            Next
            Pump(Function() False, 1)
        Next
        Return False
    End Function

    ' The notes of SERVPACK\NOTES are listed (name and release date); Automatic starts
    ' DDMAUUP.EXE SHOW. Without that folder (no service pack yet) the list is empty.
    <Fact>
    Public Sub UpdateManagerListsNotesAndStartsTheAutomaticUpdater()
        Dim auto = Copy("DDMAUUP.EXE")
        Using ddm = cab.Open(), m As New UpdateManager()
            m.Show() ' its buttons click only when shown
            Dim note = m.UpdateNotes.Items.Cast(Of ListViewItem)().Single()
            Assert.Equal({"DDM 2014.1", "01/15/2015"}, {note.Text, note.SubItems(1).Text})
            m.Automatic.PerformClick()
            Assert.True(Ran(auto, "SHOW"), "DDMAUUP.EXE SHOW was not started")
            Directory.Delete(Path.Combine(cab.Prog, "SERVPACK", "NOTES"), True)
            Using none As New UpdateManager()
                Assert.Empty(none.UpdateNotes.Items)
            End Using
        End Using
    End Sub

    ' As the patch manager starts it, MIRONIX.EXE UPDATE: the Update Manager opens, and its
    ' Update, clicked, starts PTCHMGR2.EXE "MIRONIX.EXE UPDATE" and ends the cabinet with no error
    ' in mironix.log.
    <Fact>
    Public Sub UpdateArgumentOpensTheUpdateManagerWhoseUpdateEndsTheCabinet()
        Dim patcher = Copy("PTCHMGR2.EXE")
        Dim cwd = Environment.CurrentDirectory
        Environment.CurrentDirectory = cab.Prog ' started in its own folder, as the patch manager and a shortcut start it
        Using p As New Program(cab, "UPDATE")
            Environment.CurrentDirectory = cwd
            Dim w = ""
            For i = 1 To 20
                w = Program.XDoTool("search --onlyvisible --name ""Update Manager$""").Trim().Split(ControlChars.Lf).Last()
                If w <> "" Then Exit For
                Threading.Thread.Sleep(500)
            Next
            Threading.Thread.Sleep(1500) ' placed and drawn
            Program.XDoTool("windowraise " & w)
            Program.XDoTool("mousemove --window " & w & " 272 235 click 1") ' Update (the form is drawn larger than designed)
            Assert.True(Ran(patcher, "MIRONIX.EXE", "UPDATE"), "PTCHMGR2.EXE was not started")
            Assert.True(p.Proc.WaitForExit(20000), "the cabinet stayed open")
        End Using
        Assert.False(File.Exists(Path.Combine(cab.Prog, "mironix.log")), "mironix.log was written")
    End Sub

    ' PTCHMGR2.EXE, started as the Update Manager starts it, checks the update server with
    ' the EFIN and password of PtchMgr12.INI, and Get Updates downloads the newer patch, applies it
    ' (its files replace the program folder's), archives it and files its release note.
    <Fact>
    Public Sub PatchManagerDownloadsAndAppliesThePatch()
        Dim ini = Path.Combine(cab.Prog, "PtchMgr12.INI")
        File.WriteAllText(ini, File.ReadAllText(ini).Replace("EFIN=" & vbCrLf, "EFIN=123456" & vbCrLf).Replace("PWD=" & vbCrLf, "PWD=trgeqc6" & vbCrLf))
        For Each f In {"PTCHMGR2.EXE", "MIRONIX.exe"}
            File.Copy(Path.Combine(Cabinet.Out, f), Path.Combine(cab.Prog, f))
        Next
        File.WriteAllText(Path.Combine(cab.Prog, "PTCHMGR2.EXE.config"), File.ReadAllText(Path.Combine(Cabinet.Out, "PTCHMGR2.EXE.config")).Replace("127.0.0.1:8731", "127.0.0.1:" & Port))
        Directory.CreateDirectory(Path.Combine(cab.Prog, "SERVPACK", "Archive"))
        Dim updates = Directory.CreateDirectory(Path.Combine(cab.Root, "service", "Updates", "files")).Parent.FullName
        Dim sample = Path.Combine(Cabinet.Out, "..", "stubs", "Services", "SampleData", "Updates")
        File.Copy(Path.Combine(sample, "accounts.txt"), Path.Combine(updates, "accounts.txt"))
        File.Copy(Path.Combine(sample, "files", "DM1400001.RTP"), Path.Combine(updates, "files", "DM1400001.RTP"))
        Using service = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(Cabinet.Out, "ServiceStandIn.exe") & """ " & Port & " """ & Path.GetDirectoryName(updates) & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Assert.StartsWith("Listening", service.StandardOutput.ReadLine())
            Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(cab.Prog, "PTCHMGR2.EXE") & """ ""MIRONIX.EXE UPDATE""") With {.UseShellExecute = False}
            psi.EnvironmentVariables("HOME") = Program.Home(cab)
            psi.EnvironmentVariables("LD_LIBRARY_PATH") = Cabinet.Out
            Using p = Process.Start(psi)
                Try
                    ' The check's answer: one patch newer than none held.
                    Assert.Equal("Updates check: <DM1400001.RTP 218", service.StandardOutput.ReadLine())
                    Dim w = ""
                    For i = 1 To 40
                        w = Program.XDoTool("search --onlyvisible --pid " & p.Id & " --name ""^Archive Cabinet$""").Trim().Split(ControlChars.Lf).First()
                        If w <> "" Then Exit For
                        Threading.Thread.Sleep(500)
                    Next
                    Dim status = Path.Combine(cab.Prog, "DocumentStatus.txt")
                    Dim archived = Path.Combine(cab.Prog, "SERVPACK", "Archive", "DM1400001.RTP")
                    For i = 1 To 10 ' Get Updates (the click is tried again on a busy machine)
                        Program.XDoTool("windowraise " & w)
                        Program.XDoTool("mousemove --window " & w & " 394 188 click 1")
                        Pump(Function() File.Exists(archived), 3)
                        If File.Exists(archived) Then Exit For
                    Next
                    Assert.True(File.Exists(archived), "the patch was not applied")
                    Assert.EndsWith("Filed" & vbCrLf & "E-filed" & vbCrLf, File.ReadAllText(status))
                    Assert.StartsWith("DDM 2014.2.txt" & vbCrLf & "Release Date: 02/20/2015", File.ReadAllText(Path.Combine(cab.Prog, "SERVPACK", "NOTES", "DM1400001.txt")))
                    Assert.Contains(vbTab & "123456" & vbTab & "DM1400001.RTP", File.ReadAllText(Path.Combine(updates, "log.txt")))
                Finally
                    If Not p.HasExited Then p.Kill()
                    service.Kill()
                End Try
            End Using
        End Using
    End Sub
End Class
