Imports System.IO
Imports System.Reflection
Imports DocumentManager

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tax program's folders (a copy of stubs/TaxData in a temporary folder: cf\Config.14,
''' BELRITEC14\DBF\name14.ndx, client folders under BELRITEC14\DT, General under BELRITEC14\DDM),
''' with the working directory in BELRITEC14 as the tax program leaves it.
''' </summary>
Public Class Tax
    Public Shared ReadOnly Out As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Root As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Public ReadOnly Data As String
    Public ReadOnly Dbf As String
    Public Const Adams As String = "123456789", Baker As String = "222334444"

    Public Sub New()
        Dim sample = Path.GetFullPath(Path.Combine(Out, "..", "stubs", "TaxData"))
        For Each f In Directory.GetFiles(sample, "*", SearchOption.AllDirectories)
            Dim target = Root & f.Substring(sample.Length)
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(f, target)
        Next
        Data = Path.Combine(Root, "BELRITEC14", "DT")
        Dbf = Path.Combine(Root, "BELRITEC14", "DBF")
        Environment.CurrentDirectory = Path.Combine(Root, "BELRITEC14")
        ' Documents and folders open through xdg-open: a stand-in first on PATH writes down what it was given.
        Dim bin = Directory.CreateDirectory(Path.Combine(Root, "bin")).FullName
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> '" & OpenLog & "'" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(bin, "xdg-open") & """").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", bin & ":" & SystemPath)
    End Sub

    Private Shared ReadOnly SystemPath As String = Environment.GetEnvironmentVariable("PATH")
    Public ReadOnly Property OpenLog As String
        Get
            Return Path.Combine(Root, "opened.txt")
        End Get
    End Property

    Public Function Opened() As String()
        Pump(Function() File.Exists(OpenLog), 5)
        Threading.Thread.Sleep(300)
        Return If(File.Exists(OpenLog), File.ReadAllLines(OpenLog), {})
    End Function

    ''' <summary>Answers Mono's file dialog with a full file name.</summary>
    Public Shared Function Choosing(fileName As String) As Action(Of Form)
        Return Sub(d)
                   If TypeOf d Is DDM Then Return
                   Dim box = All(d).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                   box.Text = fileName
                   All(d).OfType(Of Button)().First(Function(b) {"Open", "Save"}.Contains(b.Text.Replace("&", ""))).PerformClick()
               End Sub
    End Function

    ''' <summary>The client's documents folder (bucket = last digit of the ID, then the encrypted ID).</summary>
    Public Function Docs(id As String) As String
        Return Path.Combine(Data, id.Last(), DorteMex.GWDownload.encryptSSN(id), "documents")
    End Function

    ''' <summary>
    ''' The main form as My.Application creates it (its default instance), started with the tax
    ''' program's positional arguments and shown; dialogs it opens are answered by answer (closed
    ''' when none) and their titles kept in Seen.
    ''' </summary>
    Public Seen As New List(Of String)
    Public Function Open(args As String(), Optional answer As Action(Of Form) = Nothing) As DDM
        Dim app = DocumentManager.My.MyProject.Application
        GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(app, New ObjectModel.ReadOnlyCollection(Of String)(args))
        Dim f = DocumentManager.My.MyProject.Forms.DDM
        Seen.AddRange(Dialogs.WhileShowing(Sub()
                                               f.Show()
                                               Application.DoEvents()
                                           End Sub, Sub(d)
                                                        If TypeOf d Is DDM Then Return
                                                        If answer Is Nothing Then d.Close() Else answer(d)
                                                    End Sub).Where(Function(t) t <> f.Text))
        Application.DoEvents()
        ' The statuses come from DocumentStatus.txt beside the program (Application.StartupPath, here
        ' the test host's folder, which has none): the program folder's file is read as GetSettings does.
        f.StatusToolStripMenuItem.DropDownItems.Clear()
        f.StatusToolStripMenuItem.DropDownItems.Add("")
        For Each s In File.ReadAllLines(Path.Combine(Out, "DocumentStatus.txt"))
            f.StatusToolStripMenuItem.DropDownItems.Add(s)
        Next
        Return f
    End Function

    ''' <summary>The usual start: no client, data and dbf paths, preparer.</summary>
    Public Function Open() As DDM
        Return Open({"", Data, Dbf, "Pat Preparer"})
    End Function

    Public Shared Function Texts(nodes As TreeNodeCollection) As String()
        Return nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function
End Class
