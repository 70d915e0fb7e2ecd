Imports System.IO
Imports DorteMex
Imports Microsoft.Win32
Imports PdfSharp.Pdf.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The Scan Input dialog and the scanner picker as the cabinets open them, over the EZTwain
''' stand-in; settings go to a program folder of the test's own (DortemexStatus.exeDir).
''' </summary>
Public Class ScanTests
    Implements IDisposable

    Friend Const Scanners As String = "HKEY_CURRENT_USER\SOFTWARE\Belritec Software\Belritec DDM\Scanners"
    Private ReadOnly root As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Private ReadOnly sources As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EZTwain.txt")

    Public Sub New()
        DortemexStatus.exeDir = Directory.CreateDirectory(Path.Combine(root, "prog")).FullName
        DortemexStatus.dataPath = root
        Registry.SetValue(Scanners, "Default Scanner", "")
        Registry.SetValue(Scanners, "Duplex", "0")
    End Sub

    Friend Shared Function Pages(pdf As String) As Integer
        Return PdfReader.Open(pdf, PdfDocumentOpenMode.Import).PageCount
    End Function

    ' Fills the dialog in, presses Scan and answers the messages it shows (their titles returned).
    Private Shared Function ScanWith(dlg As Scan, name As String, Optional ext As RadioButton = Nothing) As List(Of String)
        Return Dialogs.WhileShowing(Sub() dlg.ShowDialog(),
                                    Sub(d)
                                        If d Is dlg Then
                                            If dlg.FileNameCombo.Enabled Then dlg.FileNameCombo.Text = name
                                            If ext IsNot Nothing Then ext.Checked = True
                                            ' Clicked after this tick, so the next ticks answer its messages.
                                            dlg.BeginInvoke(Sub()
                                                                dlg.OKBTN.PerformClick()
                                                                If dlg.Visible Then dlg.Close()
                                                            End Sub)
                                        Else
                                            d.Close()
                                        End If
                                    End Sub).Except({"Scan Input"}).ToList()
    End Function

    ' New file from the flatbed with the duplex choice kept; then the append mode adds a page to
    ' that file; a new-file scan onto an existing name is refused; an image type gives that image.
    <Fact>
    Public Sub ScanInputScansANewFileThenAppendsToIt()
        Dim folder = Directory.CreateDirectory(Path.Combine(root, "client")).FullName
        Using dlg As New Scan(0, folder)
            dlg.CheckBox1.Checked = True
            Assert.Empty(ScanWith(dlg, "W2"))
        End Using
        Dim w2 = Path.Combine(folder, "W2.pdf")
        Assert.Equal(1, Pages(w2))
        Assert.Equal("1", Registry.GetValue(Scanners, "Duplex", Nothing))
        Assert.Contains("Duplex=1", File.ReadAllText(Path.Combine(DortemexStatus.exeDir, "DMSSetup.INI")))

        Using dlg As New Scan(2, w2)
            Assert.Equal("W2", dlg.FileNameCombo.Text)
            Assert.True(dlg.CheckBox1.Checked)
            Assert.Empty(ScanWith(dlg, Nothing))
        End Using
        Assert.Equal(2, Pages(w2))

        Using dlg As New Scan(0, folder)
            Assert.Equal({"DDM Scan Error"}, ScanWith(dlg, "W2"))
        End Using
        Assert.Equal(2, Pages(w2))

        Using dlg As New Scan(0, folder)
            Assert.Empty(ScanWith(dlg, "Receipt", dlg.RadioButton4))
        End Using
        Using img = Image.FromFile(Path.Combine(folder, "Receipt.jpg"))
            Assert.Equal(Imaging.ImageFormat.Jpeg.Guid, img.RawFormat.Guid)
        End Using
    End Sub

    ' The remembered scanner is gone: the picker lists the sources; Cancel gives up without a
    ' file, Select opens the chosen source (the feeder's three sheets) and remembers it.
    <Fact>
    Public Sub PickerOpensTheChosenScannerWhenTheRememberedOneIsGone()
        File.WriteAllLines(sources, {"Flatbed A;0", "Feeder B;3"})
        Try
            Registry.SetValue(Scanners, "Default Scanner", "Gone")
            Dim target = Path.Combine(root, "gwScan.pdf")
            Dim listed As String() = Nothing
            Dim result As Long
            Dim seen = Dialogs.WhileShowing(Sub() result = New Scan().StartScan(1, target, 0),
                                            Sub(d)
                                                Dim pick = TryCast(d, SelectScanner)
                                                If pick Is Nothing Then d.Close() : Return
                                                Ui.WaitFor(Function() pick.ScannersCMB.Items.Count = 2)
                                                pick.CancelBTN.PerformClick()
                                            End Sub)
            Assert.Equal({"Select Scanner"}, seen)
            Assert.Equal(0, result)
            Assert.False(File.Exists(target))

            seen = Dialogs.WhileShowing(Sub() result = New Scan().StartScan(1, target, 0),
                                 Sub(d)
                                     Dim pick = TryCast(d, SelectScanner)
                                     If pick Is Nothing Then d.Close() : Return
                                     Ui.WaitFor(Function() pick.ScannersCMB.Items.Count = 2)
                                     listed = pick.ScannersCMB.Items.Cast(Of Object)().Select(Function(o) pick.ScannersCMB.GetItemText(o)).ToArray()
                                     pick.ScannersCMB.SelectedIndex = 1
                                     pick.SelectBTN.PerformClick()
                                 End Sub)
            Assert.Equal({"Select Scanner"}, seen)
            Assert.Equal({"Flatbed A", "Feeder B"}, listed)
            Assert.Equal(0, result)
            Assert.Equal(3, Pages(target))
            Assert.Equal("Feeder B", Registry.GetValue(Scanners, "Default Scanner", Nothing))
        Finally
            File.Delete(sources)
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The next program run opens the default source again, simplex.
        Registry.SetValue(Scanners, "Default Scanner", "")
        Registry.SetValue(Scanners, "Duplex", "0")
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
    End Sub
End Class
