Imports System.IO
Imports DocumentManager

Public Class StartTests
    ' The client tree from the tax index (LAST (last four of the ID), folder under the data
    ' path), with General first.
    <Fact>
    Public Sub TreeFromTaxIndexWithGeneral()
        Dim tax As New Tax()
        Using f = tax.Open()
            Assert.Equal({"General", "ADAMS, ANN (6789)", "BAKER, BOB (4444)", "CHEN, CAROL (7777)"}, Tax.Texts(f.DdmTree1.Nodes))
            Assert.Equal(tax.Docs(Tax.Adams), f.DdmTree1.Nodes(1).Tag)
            Assert.Equal({"Forms"}, Tax.Texts(f.DdmTree1.Nodes(0).Nodes))
            Assert.Equal("Pat Preparer", DDM.preparerName)
            Assert.Empty(tax.Seen)
        End Using
    End Sub

    ' Without arguments the paths come from ..\cf\Config.14; without it, or without the index
    ' and the General folder, the program says the tax software is not set up and closes.
    <Fact>
    Public Sub NoArgumentsReadsConfigOrCloses()
        Dim tax As New Tax()
        Using f = tax.Open({})
            Assert.Equal(4, f.DdmTree1.Nodes.Count)
            Assert.Equal("100200", DDM.acctNum)
        End Using
        File.Delete(Path.Combine(tax.Root, "cf", "Config.14"))
        Using f = tax.Open({})
            Assert.Equal({"Setup Error"}, tax.Seen)
            Assert.False(f.Visible)
        End Using
        Dim bare As New Tax()
        File.Delete(Path.Combine(bare.Dbf, "name14.ndx"))
        Directory.Delete(Path.Combine(bare.Root, "BELRITEC14", "DDM", "GENERAL"), True)
        Using f = bare.Open({})
            Assert.Equal({"Setup Error"}, bare.Seen)
            Assert.False(f.Visible)
        End Using
    End Sub

    ' A client ID and folder name load that client only; Show brings the others back, Hide
    ' takes them away again.
    <Fact>
    Public Sub SingleClientShowHide()
        Dim tax As New Tax()
        Using f = tax.Open({Tax.Baker, tax.Data, tax.Dbf, "Pat Preparer", "BAKER, BOB"})
            Assert.Equal({"BAKER, BOB (4444)"}, Tax.Texts(f.DdmTree1.Nodes))
            Assert.Equal("Show", f.ShowHideBTN.Text)
            f.ShowHideBTN.PerformClick()
            Assert.Equal(4, f.DdmTree1.Nodes.Count)
            Assert.Equal("BAKER, BOB (4444)", f.DdmTree1.SelectedNode.Text)
            f.ShowHideBTN.PerformClick()
            Assert.Equal({"BAKER, BOB (4444)"}, Tax.Texts(f.DdmTree1.Nodes))
            f.RefreshBTN.PerformClick()
            Assert.Equal(4, f.DdmTree1.Nodes.Count)
        End Using
    End Sub

    ' A second start hands its arguments to the running window, which loads that client.
    <Fact>
    Public Sub SecondStartHandsOnItsArguments()
        Dim tax As New Tax()
        Using f = tax.Open()
            Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(Tax.Out, "drkdms.exe") & """ " & Tax.Baker & " """ & tax.Data & """ """ & tax.Dbf & """ ""Sam Second"" ""BAKER, BOB""") With {.UseShellExecute = False}
            Using p = Process.Start(psi)
                Pump(Function() p.HasExited AndAlso DDM.preparerName = "Sam Second")
                Assert.True(p.HasExited)
            End Using
            Assert.Equal("Sam Second", DDM.preparerName)
            Assert.Equal("BAKER, BOB (4444)", f.DdmTree1.SelectedNode.Text)
            Assert.Equal("Show", f.ShowHideBTN.Text)
            Assert.Equal(tax.Data & Path.DirectorySeparatorChar, DDM.dataPath)
        End Using
    End Sub
End Class
