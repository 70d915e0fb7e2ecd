Imports System.IO

''' <summary>Sign starts WelraRio.exe, from beside the program, on the one PDF selected.</summary>
Public Class SignTests
    Private ReadOnly cab As New Cabinet()

    <Fact>
    Public Sub SignStartsWelraRioOnTheSelectedPdf()
        For Each f In {"WelraRio.exe", "WelraRio.exe.config"}
            File.Copy(Path.Combine(Cabinet.Out, f), Path.Combine(cab.Prog, f))
        Next
        ' The folder holds only the PDF, so it is the list's first row.
        Dim folder = Path.Combine(cab.Data, "CLIENTS", "A", "Adams, Ann (1234)", "Tax", "2014")
        For Each f In Directory.GetFiles(folder).Where(Function(n) Path.GetFileName(n) <> "W-2 Acme Corp.pdf")
            File.Delete(f)
        Next
        Using p As New Program(cab, folder, "")
            Assert.True(p.Window <> "", "the Archive Cabinet did not open")
            Dim welraRio = ""
            ' A busy machine may draw the list late: the clicks (the row, then Sign) are tried again.
            For i = 1 To 5
                Program.XDoTool("windowraise " & p.Window)
                Program.XDoTool("mousemove --window " & p.Window & " 300 116 click 1")
                Threading.Thread.Sleep(500 * i)
                Program.XDoTool("mousemove --window " & p.Window & " 495 74 click 1")
                For j = 1 To 10
                    Threading.Thread.Sleep(500)
                    welraRio = Program.XDoTool("search --onlyvisible --name ""^WelraRio - W-2 Acme Corp.pdf$""").Trim()
                    If welraRio <> "" Then Exit For
                Next
                If welraRio <> "" Then Exit For
            Next
            Assert.NotEqual("", welraRio)
            ' Mono ran it: mono, the program beside MIRONIX.exe, the PDF and "||" as one argument.
            Dim started = Directory.GetDirectories("/proc").Where(Function(d) IsNumeric(Path.GetFileName(d))).FirstOrDefault(
                Function(d) File.Exists(Path.Combine(d, "cmdline")) AndAlso File.ReadAllText(Path.Combine(d, "cmdline")).Contains(Path.Combine(cab.Prog, "WelraRio.exe")))
            Assert.NotNull(started)
            Dim cmd = File.ReadAllText(Path.Combine(started, "cmdline")).Split(ControlChars.NullChar)
            Process.GetProcessById(CInt(Path.GetFileName(started))).Kill()
            Assert.Equal({Path.Combine(cab.Prog, "WelraRio.exe"), Path.Combine(folder, "W-2 Acme Corp.pdf") & "||"}, cmd.Skip(1).Take(2).ToArray())
        End Using
    End Sub
End Class
