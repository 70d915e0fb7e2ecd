''' <summary>
''' Shows a document's name, folder and full path, its description and status, and the name/value
''' records from a companion .dat file. The constructor fills the status list from
''' DocumentStatus.txt beside the executable, then parses the .dat file. On OK, a newly typed status
''' is appended to that list file, and the file at the shown full path is rewritten with its
''' description record replaced. The status is stored as its index in the combo list, so saved
''' numbers only keep their meaning while DocumentStatus.txt keeps its line order.
''' </summary>
Public Class DisplayProperties
    Sub New(ByVal filetoOpen As String)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        If My.Computer.FileSystem.FileExists(System.IO.Path.Combine(Application.StartupPath, "DocumentStatus.txt")) Then
            Dim StatusText As String = My.Computer.FileSystem.ReadAllText(System.IO.Path.Combine(Application.StartupPath, "DocumentStatus.txt"))
            ' With a trailing CRLF, "Draft\r\nFinal\r\n" splits into three parts, the last one
            ' empty; the copy below drops that last part and puts a blank entry first, giving "",
            ' "Draft", "Final", so index 0 means no status.
            Dim statusAr() As String = Split(StatusText, vbCrLf)
            Dim statusAll() As String
            ReDim statusAll(statusAr.GetUpperBound(0))
            statusAll(0) = ""
            Array.Copy(statusAr, 0, statusAll, 1, statusAr.Length - 1)
            StatusCombo.Items.AddRange(statusAll)
        End If
        FileNameLbl.Text = System.IO.Path.GetFileName(filetoOpen)
        PathNameLbl.Text = System.IO.Path.GetDirectoryName(filetoOpen)
        FullPathLbl.Text = filetoOpen
        ' The extension is swapped for .dat, so C:\docs\a.doc is described by C:\docs\a.dat.
        FillListview(filetoOpen.Replace(System.IO.Path.GetExtension(filetoOpen), ".dat"))
    End Sub

    Private Sub FillListview(ByVal datFile As String)
        Dim filenum As Integer

        Dim linefromfile As String = ""
        Dim value As String = ""
        Dim checkOne As Boolean

        checkOne = False
        Dim SCmbTxt As String = ""
        Try
            filenum = FreeFile()
            FileOpen(filenum, datFile, OpenMode.Input)
            ' Each record is three comma-delimited fields. Records before the "Description" record
            ' are skipped; every record after it becomes a list row.
            Do While Not EOF(filenum)
                Input(filenum, linefromfile)
                Input(filenum, value)
                Input(filenum, SCmbTxt)
                If linefromfile = "Description" Or checkOne Then
                    If linefromfile = "Description" Then
                        DescRTB.Text = value
                        ' A stored status index outside the loaded list leaves nothing selected.
                        If StatusCombo.Items.Count > Val(SCmbTxt) Then
                            StatusCombo.SelectedIndex = CInt(Val(SCmbTxt))
                        End If
                        checkOne = True
                    Else
                        Dim lvi As New ListViewItem
                        lvi.Text = linefromfile
                        lvi.SubItems.Add(value)
                        lvi.SubItems.Add(SCmbTxt)
                        ListView1.Items.Add(lvi)
                    End If
                End If

            Loop
            FileClose(filenum)
        Catch ex As Exception
            ' Any read or parse failure ends up here, keeping whatever was filled before it.
            MsgBox("Unable to open " & datFile & ".  Error: " & ex.Message, MsgBoxStyle.Critical, "Access Error")
        End Try
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Dim origfile As String
        Dim loadstring() As String
        ReDim loadstring(-1)
        Dim cnt As Long
        Dim filenum As Long
        origfile = FullPathLbl.Text
        ' A typed status not yet in the list is added and selected, so its new index is the one
        ' saved below.
        If Not StatusCombo.Items.Contains(StatusCombo.Text) Then
            StatusCombo.SelectedIndex = StatusCombo.Items.Add(StatusCombo.Text)

            ' save to DocumentStatus.txt
            If My.Computer.FileSystem.FileExists(System.IO.Path.Combine(Application.StartupPath, "DocumentStatus.txt")) Then
                Dim file As System.IO.StreamWriter
                file = My.Computer.FileSystem.OpenTextFileWriter(System.IO.Path.Combine(Application.StartupPath, "DocumentStatus.txt"), True)
                file.NewLine = vbCrLf ' the readers split on vbCrLf; Mono's default is vbLf
                file.WriteLine(StatusCombo.Text)  ' write a line of text to the file
                file.Close()
            Else
                Dim file As System.IO.StreamWriter
                file = My.Computer.FileSystem.OpenTextFileWriter(System.IO.Path.Combine(Application.StartupPath, "DocumentStatus.txt"), True)
                file.NewLine = vbCrLf ' the readers split on vbCrLf; Mono's default is vbLf
                file.WriteLine(StatusCombo.Text)  ' write a line of text to the file
                file.Close()
            End If
        End If
        Dim Status As Long
        filenum = FreeFile()
        FileOpen(filenum, origfile, OpenMode.Input)
        Do While Not EOF(filenum)
            ReDim Preserve loadstring(UBound(loadstring) + 1)
            loadstring(UBound(loadstring)) = LineInput(filenum)
        Loop
        Dim n As Integer
        FileClose(filenum)
        ' A first line starting with Chr(1) is kept as it is, and the description record goes on
        ' the line after it.
        If cnt <= UBound(loadstring) AndAlso loadstring(cnt).StartsWith(Chr(1)) Then
            cnt = cnt + 1
        End If
        ' For an empty file, UBound is -1 and cnt is 0, so the array grows to one slot to hold the
        ' description record.
        If cnt > loadstring.GetUpperBound(0) Then
            ReDim Preserve loadstring(cnt)
        End If
        ' No selection is saved as 0, the blank entry.
        If StatusCombo.SelectedIndex < 0 Then
            Status = 0
        Else
            Status = StatusCombo.SelectedIndex
        End If
        ' The record is read back with Input, which has no escape for a quote or a line break.
        loadstring(cnt) = "Description, """ & DescRTB.Text.Replace("""", "'").Replace(vbCr, "").Replace(vbLf, " ") & """, """ & Status.ToString & """"
        filenum = FreeFile()
        ' The whole file is rewritten, with the modified array written back line by line.
        FileOpen(filenum, origfile, OpenMode.Output, , OpenShare.LockWrite)
        For n = 0 To UBound(loadstring)
            PrintLine(filenum, loadstring(n))
        Next
        FileClose(filenum)
        Me.Close()
    End Sub
End Class
