Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports RUBSTAMP

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Form1Tests
    ''' <summary>
    ''' Registry key where the options are written on close and read at start.
    ''' </summary>
    Private Const ESig As String = "HKEY_CURRENT_USER\SOFTWARE\Belritec Software\DDM\eSig"

    ' The caller starts the program with the .sig path; a signature drawn on the pad is saved as
    ' the .sig and a 300x90 bitmap beside it, and the program ends.
    <Fact>
    Public Sub SaveWithPathArgumentWritesSigAndBitmapThenExits()
        ' A fresh temporary folder, so that prep.sig and the prep.BMP written beside it come from
        ' this run only.
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim sig = Path.Combine(dir, "prep.sig")
        Dim exe = Path.Combine(Path.GetDirectoryName(GetType(Form1).Assembly.Location), "RUBSTAMP.exe")
        ' RUBSTAMP.exe runs as a separate mono process, with the quoted .sig path as its only
        ' argument, so that its real window can be driven with xdotool.
        Dim p = Process.Start(New ProcessStartInfo("mono", """" & exe & """ """ & sig & """") With {.UseShellExecute = False})
        Try
            Dim wid = ""
            ' Waits up to 60 × 0.5 s = 30 s for a visible window of this process whose title
            ' matches exactly.
            For i = 1 To 60
                Threading.Thread.Sleep(500)
                wid = XDoTool("search --onlyvisible --pid " & p.Id & " --name ""^Preparer Signature Capture$""").Trim()
                If wid <> "" Then Exit For
            Next
            Assert.NotEqual("", wid)
            Threading.Thread.Sleep(1000)
            ' xdotool search prints one window ID per line, and the last one is used.
            wid = wid.Split(ControlChars.Lf).Last()
            XDoTool("windowraise " & wid)
            ' The pad sits at (12, 27) in the window; draw a stroke across it, then press Save.
            XDoTool("mousemove --window " & wid & " 40 60 mousedown 1")
            ' Moving the pointer with button 1 held draws the stroke. The short pauses give the
            ' pad time to take each move.
            For Each xy In {"80 90", "120 70", "160 110", "220 80"}
                Threading.Thread.Sleep(100)
                XDoTool("mousemove --window " & wid & " " & xy)
            Next
            XDoTool("mouseup 1")
            Threading.Thread.Sleep(300)
            XDoTool("mousemove --window " & wid & " 240 178 click 1")
            ' Save should end the process, which gets 20 seconds to do so.
            Assert.True(p.WaitForExit(20000), "RUBSTAMP did not close after Save")
        Finally
            ' Kill the process if it is still running, so that a failed run leaves no window
            ' behind.
            If Not p.HasExited Then p.Kill()
        End Try
        Dim lines = File.ReadAllLines(sig)
        ' The .sig holds two lines, and the second has at least three space-separated values.
        Assert.Equal(2, lines.Length)
        Assert.True(lines(1).Split(" "c).Length >= 3)
        Using bmp As New Bitmap(Path.Combine(dir, "prep.BMP"))
            Assert.Equal(New Size(300, 90), bmp.Size)
            Dim dark = 0
            ' All 300 × 90 = 27000 pixels are checked. More than 50 with brightness below 0.5
            ' means the stroke reached the bitmap.
            For x = 0 To 299
                For y = 0 To 89
                    If bmp.GetPixel(x, y).GetBrightness() < 0.5 Then dark += 1
                Next
            Next
            Assert.True(dark > 50, "the bitmap holds no signature")
        End Using
    End Sub

    <Fact>
    Public Sub SaveWithoutStrokesIsRefused()
        ' A temporary path that does not exist yet, so File.Exists shows whether Save wrote
        ' anything.
        Dim sig = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".sig")
        Using f As New Form1
            f.Show()
            ' saveFileName is private, so the path is put in by reflection.
            GetType(Form1).GetField("saveFileName", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, sig)
            Dim shown = Dialogs.WhileShowing(Sub() f.cmdSaveSig.PerformClick(), Sub(d) d.Close())
            ' Save with an empty pad shows only "No Signature", writes no file and leaves the form
            ' open.
            Assert.Equal({"No Signature"}, shown)
            Assert.False(File.Exists(sig))
            Assert.True(f.Visible)
        End Using
    End Sub

    ' The options are kept in My.Settings, written to the registry on close and read back at the
    ' next start, the registry winning over the stored settings.
    <Fact>
    Public Sub OptionsAreWrittenOnCloseAndReadAtStart()
        Using f As New Form1
            f.Show()
            Dialogs.WhileShowing(Sub() f.OptionsToolStripMenuItem.PerformClick(),
                                 Sub(d)
                                     Dim opts = DirectCast(d, SetupOptions)
                                     ' LCD and COM port use are checked, port 3 is typed, and Save
                                     ' stores them.
                                     opts.LCDCHK.Checked = True
                                     opts.COMRDO.Checked = True
                                     opts.ComTXT.Text = "3"
                                     opts.SaveBTN.PerformClick()
                                 End Sub)
            f.Close()
        End Using
        ' A checked option is stored as -1. The default 999 would mean the value was never
        ' written.
        Assert.Equal(-1, Registry.GetValue(ESig, "LCD", 999))
        Assert.Equal(-1, Registry.GetValue(ESig, "UseCom", 999))
        Assert.Equal("3", Registry.GetValue(ESig, "ComPort", "999"))

        ' The registry is changed by hand while the stored ComPort is reset to 0, so a 7 at the
        ' next start can only come from the registry.
        Registry.SetValue(ESig, "UseCom", 0)
        Registry.SetValue(ESig, "ComPort", "7")
        Global.RUBSTAMP.My.MySettings.Default.ComPort = 0
        Using f As New Form1
            f.Show()
            Assert.Equal(7, Global.RUBSTAMP.My.MySettings.Default.ComPort)
            Assert.Equal(0, Global.RUBSTAMP.My.MySettings.Default.UseCom)
            ' LCD keeps the -1 written by the first close.
            Assert.Equal(-1, Global.RUBSTAMP.My.MySettings.Default.LCD)
        End Using
    End Sub

    ''' <summary>
    ''' Runs xdotool with these arguments and returns its standard output. The output is read before
    ''' WaitForExit, so a full pipe cannot block the child.
    ''' </summary>
    Private Shared Function XDoTool(args As String) As String
        Dim p = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim output = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return output
    End Function
End Class
