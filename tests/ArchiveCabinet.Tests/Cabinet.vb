Imports System.IO
Imports System.Reflection
Imports DocumentManager

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A program folder (DDSPW.DAT, DMSSetup.INI and the other files that ship beside the program) and
''' a copy of the sample cabinets that its Data Path names, in a temporary folder.
''' </summary>
Public Class Cabinet
    Public Shared ReadOnly Out As String = AppDomain.CurrentDomain.BaseDirectory
    Public Shared ReadOnly Sample As String = Path.GetFullPath(Path.Combine(Out, "..", "003_DocumentManager", "SampleData"))
    Public ReadOnly Root As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Public ReadOnly Prog As String = Directory.CreateDirectory(Path.Combine(Root, "prog")).FullName
    Public ReadOnly Data As String = Path.Combine(Root, "data")

    ' Files are copied by reading and writing them: Mono's File.Copy was seen spinning for ever when a
    ' child process of an earlier test ended during the copy.
    Public Sub New(Optional password As String = "", Optional withPasswordFile As Boolean = True)
        For Each f In {"DocumentStatus.txt", "common.txt", "PtchMgr12.INI"}
            CopyFile(Path.Combine(Sample, f), Path.Combine(Prog, f))
        Next
        For Each f In Directory.GetFiles(Path.Combine(Sample, "BelritecDDM"), "*", SearchOption.AllDirectories)
            Dim target = Data & f.Substring(Path.Combine(Sample, "BelritecDDM").Length)
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            CopyFile(f, target)
        Next
        Dim notes = Directory.CreateDirectory(Path.Combine(Prog, "SERVPACK", "NOTES")).FullName
        For Each f In Directory.GetFiles(Path.Combine(Sample, "SERVPACK", "NOTES"))
            CopyFile(f, Path.Combine(notes, Path.GetFileName(f)))
        Next
        File.WriteAllText(Path.Combine(Prog, "DMSSetup.INI"), "[Belritec Document Manager]" & vbCrLf & "Data Path=" & Data & "/" & vbCrLf)
        If withPasswordFile Then File.WriteAllBytes(Path.Combine(Prog, "DDSPW.DAT"), Encode(password))
    End Sub

    ''' <summary>A read was also seen ending early then (EndOfStreamException): it is tried again.</summary>
    Private Shared Sub CopyFile(source As String, target As String)
        For attempt = 1 To 5
            Try
                File.WriteAllBytes(target, File.ReadAllBytes(source))
                Return
            Catch ex As EndOfStreamException When attempt < 5
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    ''' <summary>DDSPW.DAT's encoding, the one DDM_Load undoes: odd places less their index, even places plus it, then a 0.</summary>
    Public Shared Function Encode(password As String) As Byte()
        Dim b As New List(Of Byte)
        For i = 1 To password.Length
            b.Add(CByte((AscW(password(i - 1)) + If(i Mod 2 = 0, i, 256 - i)) Mod 256))
        Next
        b.Add(0)
        Return b.ToArray()
    End Function

    ''' <summary>
    ''' The main form as My.Application creates it (its default instance), given this program folder
    ''' and shown: Load runs the password gate, Shown builds the tree.
    ''' </summary>
    Public Function Open(Optional answer As Action(Of Form) = Nothing) As DDM
        Dim f = DocumentManager.My.MyProject.Forms.DDM
        f.exeDir = Prog
        GetType(DDM).GetMethod("GetSettings", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {True})
        Dialogs.WhileShowing(Sub()
                                 f.Show()
                                 Application.DoEvents()
                             End Sub, Sub(d)
                                          If TypeOf d Is DDM Then Return
                                          If answer Is Nothing Then d.Close() Else answer(d)
                                      End Sub)
        Application.DoEvents()
        Return f
    End Function

    Public Function Node(f As DDM, treePath As String) As TreeNode
        f.DdmTree1.selectTreeNodeFromPath(treePath)
        Application.DoEvents()
        Assert.Equal(treePath, f.DdmTree1.SelectedNode.FullPath)
        Return f.DdmTree1.SelectedNode
    End Function
End Class
