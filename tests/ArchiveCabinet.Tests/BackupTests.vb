Imports System.IO

''' <summary>
''' Backup (001's form, which the Archive Cabinet compiles) and its restore with
''' BackupOverwrite, run in the program (mono MIRONIX.exe): the form's workers reach DDM's data path
''' through the default instance of their own thread, which the program makes from its own folder.
''' </summary>
Public Class BackupTests
    Private ReadOnly cab As New Cabinet()
    Private ReadOnly store As String = Path.Combine(cab.Root, "backups")
    Private ReadOnly day As String = Date.Today.ToString("MMddyyyy")

    Public Sub New()
        File.AppendAllText(Path.Combine(cab.Prog, "DMSSetup.INI"), "BackupLocation=" & store & vbCrLf)
        Pump(Function() False, 1) ' windows the in-process tests closed go first (and release the pointer)
    End Sub

    Private Function Folder(ParamArray parts As String()) As String
        Return Path.Combine({cab.Data}.Concat(parts).ToArray())
    End Function

    ''' <summary>Clicks at x, y of the program's window named name (the main window for Nothing), raised first; its id.</summary>
    Private Shared Function Click(p As Program, name As String, x As Integer, y As Integer) As String
        Dim w = If(name Is Nothing, p.Window, "")
        For i = 1 To 30
            If w <> "" Then Exit For
            ' The form comes before its tab pages (a page may carry the form's title too).
            w = Program.XDoTool("search --onlyvisible --pid " & p.Proc.Id & " --name """ & name & """").Split(ControlChars.Lf).Where(Function(id) id <> "").OrderBy(Function(id) CLng(id)).FirstOrDefault()
            If w Is Nothing Then w = ""
            Threading.Thread.Sleep(500)
        Next
        Assert.NotEqual("", w)
        Program.XDoTool("windowraise " & w)
        Program.XDoTool("mousemove --window " & w & " " & x & " " & y & " click 1")
        Threading.Thread.Sleep(1000)
        Return w
    End Function

    Private Shared Sub Until(done As Func(Of Boolean))
        For i = 1 To 60
            If done() Then Return
            Threading.Thread.Sleep(500)
        Next
        Assert.True(done())
    End Sub

    ''' <summary>Toolbar Backup, the Restore tab, Start, and Yes to All (or No to All) when it asks.</summary>
    Private Shared Sub Restore(p As Program, answerX As Integer)
        Click(p, Nothing, 217, 74)
        Click(p, "^Backup$", 87, 54)
        Click(p, "^Backup$", 309, 268)
        Click(p, "^Overwite", answerX, 95)
    End Sub

    ' The selected client's folders go under the backup location as "<folder>-<day>" (names keep
    ' their case) with BKUPINFO.BAK; Restore puts back what was deleted, asks before overwriting
    ' (Yes to All) and leaves no BKUPINFO.BAK in the cabinet.
    <Fact>
    Public Sub BackupAndRestoreTheSelectedFolder()
        Dim backup = Path.Combine(store, "Adams, Ann (1234)-" & day)
        Dim letter = Folder("CLIENTS", "A", "Adams, Ann (1234)", "Correspondence", "Engagement letter.txt")
        Dim w2 = Folder("CLIENTS", "A", "Adams, Ann (1234)", "Tax", "2014", "W-2 Acme Corp.dat")
        Dim text = File.ReadAllText(w2)
        Using p As New Program(cab, Folder("CLIENTS", "A", "Adams, Ann (1234)"), "")
            Click(p, Nothing, 217, 74)
            Dim b = Click(p, "^Backup$", 309, 268)
            Until(Function() File.Exists(Path.Combine(backup, "BKUPINFO.BAK")))
            Program.XDoTool("key --window " & b & " Escape")
            Assert.Equal(File.ReadAllText(letter), File.ReadAllText(Path.Combine(backup, "Correspondence", "Engagement letter.txt")))
            Assert.Equal("CLIENTS\A\Adams, Ann (1234)", File.ReadAllLines(Path.Combine(backup, "BKUPINFO.BAK"))(0))

            File.Delete(letter)
            File.WriteAllText(w2, "changed")
            Restore(p, 152)
            Until(Function() File.Exists(letter) AndAlso File.ReadAllText(w2) = text)
            Assert.False(File.Exists(Folder("CLIENTS", "A", "Adams, Ann (1234)", "BKUPINFO.BAK")))
        End Using
    End Sub

    ' A selected folder gone from disk leaves the backup's size unknown; the cabinet stays open.
    <Fact>
    Public Sub BackupOfAFolderGoneFromDisk()
        Using p As New Program(cab, Folder("CLIENTS", "A", "Adams, Ann (1234)"), "")
            Directory.Delete(Folder("CLIENTS", "A", "Adams, Ann (1234)"), True)
            Click(p, Nothing, 217, 74)
            Click(p, "^Backup$", 87, 54)
            Threading.Thread.Sleep(2000)
            Assert.False(p.Proc.HasExited, "the cabinet ended")
        End Using
    End Sub

    ' Entire DDM backs up every cabinet as FULL-<day>; restored with No to All it puts back only
    ' what is missing and keeps the files that are there.
    <Fact>
    Public Sub EntireBackupRestoredWithNoToAll()
        Dim backup = Path.Combine(store, "FULL-" & day)
        Dim w2 = Folder("CLIENTS", "A", "Adams, Ann (1234)", "Tax", "2014", "W-2 Acme Corp.pdf")
        Dim letter = Folder("CLIENTS", "A", "Adams, Ann (1234)", "Correspondence", "Engagement letter.txt")
        Using p As New Program(cab, Folder("OFFICE", "Policies"), "")
            Click(p, Nothing, 217, 74)
            Click(p, "^Backup$", 41, 144)
            Dim b = Click(p, "^Backup$", 309, 268)
            Until(Function() File.Exists(Path.Combine(backup, "BKUPINFO.BAK")))
            Program.XDoTool("key --window " & b & " Escape")
            Assert.True(File.Exists(Path.Combine(backup, "CLIENTS", "A", "Adams, Ann (1234)", "Tax", "2014", "W-2 Acme Corp.pdf")))
            Assert.True(Directory.Exists(Path.Combine(backup, "OFFICE", "Policies")))

            File.Delete(w2)
            File.WriteAllText(letter, "changed")
            Restore(p, 342)
            Until(Function() File.Exists(w2))
            Threading.Thread.Sleep(1000)
            Assert.Equal("changed", File.ReadAllText(letter))
        End Using
    End Sub
End Class
