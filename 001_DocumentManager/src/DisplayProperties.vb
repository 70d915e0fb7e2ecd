Option Explicit On
Option Strict On
Imports System.Windows.Forms

Public Class DisplayProperties

    Sub New(ByVal filetoOpen As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        If My.Computer.FileSystem.FileExists(System.IO.Path.Combine(Application.StartupPath, "DocumentStatus.txt")) Then
            Dim legalStatus As String = My.Computer.FileSystem.ReadAllText(System.IO.Path.Combine(Application.StartupPath, "DocumentStatus.txt"))
            Dim legalstatusArray() As String = Split(legalStatus, vbCrLf)
            Dim items(legalstatusArray.GetUpperBound(0)) As String
            items(0) = ""
            Array.Copy(legalstatusArray, 0, items, 1, legalstatusArray.Length - 1)
            StatusCombo.Items.AddRange(items)
        End If
        FileNameLbl.Text = System.IO.Path.GetFileName(filetoOpen)
        PathNameLbl.Text = System.IO.Path.GetDirectoryName(filetoOpen)
        FullPathLbl.Text = filetoOpen
        FillListview(filetoOpen.Replace(System.IO.Path.GetExtension(filetoOpen), ".dat"))
    End Sub
    Private Sub FillListview(ByVal datFile As String)

        Dim temp1, temp2, datalabel As String
        temp1 = ""
        temp2 = ""
        Dim datafound As Boolean
        datalabel = ""
        datafound = False
        Try
            Dim filenum As Integer = FreeFile()
            FileOpen(filenum, datFile, OpenMode.Input)
            While Not EOF(filenum) ' Loop until end of file. 
                Input(filenum, temp1) 'reading the action taken by the user.
                Input(filenum, temp2) 'Reading who did the action.
                Input(filenum, datalabel) 'reading the last entry for the legal Stuff.
                If temp1 <> "Description" And datafound = False Then

                ElseIf temp1 = "Description" Then
                    DescRTB.Text = temp2
                    If StatusCombo.Items.Count > Val(datalabel) Then StatusCombo.SelectedIndex = CInt(Val(datalabel))
                    datafound = True
                Else
                    Dim lv As ListViewItem = New ListViewItem
                    lv.Text = temp1
                    lv.SubItems.Add(temp2)
                    lv.SubItems.Add(datalabel)
                    ListView1.Items.Add(lv)
                End If
            End While
            FileClose(filenum)
        Catch ex As Exception
            MsgBox("Unable to open " & datFile & ".  Error: " & ex.Message, MsgBoxStyle.Critical, "Access Error")
        End Try
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' Keep an array and put it inside.
        ' after putting save, close the file and since the reference is to the same file it should be fine too.
        Dim lineCounter As Long
        Dim fileToload As String
        Dim filenum As Long
        Dim descriptionJustSaved() As String = {}
        Dim statusNUM As Long
        Dim lineIndex As Integer
        fileToload = FullPathLbl.Text
        'First Check if the combo contains the status or not
        If StatusCombo.Items.Contains(StatusCombo.Text) = False Then
            Dim indexPosn As Integer = StatusCombo.Items.Add(StatusCombo.Text)
            StatusCombo.SelectedIndex = indexPosn
            If My.Computer.FileSystem.FileExists(System.IO.Path.Combine(Application.StartupPath, "DocumentStatus.txt")) Then
                Dim legalFile As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(System.IO.Path.Combine(Application.StartupPath, "DocumentStatus.txt"), True)
                legalFile.NewLine = vbCrLf ' the readers split on vbCrLf; Mono's default is vbLf
                legalFile.WriteLine(StatusCombo.Text) ' adding the text
                legalFile.Close()
            Else
                Dim legalFile As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(System.IO.Path.Combine(Application.StartupPath, "DocumentStatus.txt"), True)
                legalFile.NewLine = vbCrLf ' the readers split on vbCrLf; Mono's default is vbLf
                legalFile.WriteLine(StatusCombo.Text) ' adding the text
                legalFile.Close()
            End If
        End If
        filenum = FreeFile()
        FileOpen(CInt(filenum), fileToload, OpenMode.Input)
        While Not EOF(CInt(filenum))
            ReDim Preserve descriptionJustSaved(UBound(descriptionJustSaved) + 1) ' adding the elements on the fly always add the last one signifies total array count
            descriptionJustSaved(UBound(descriptionJustSaved)) = LineInput(CInt(filenum))
        End While

        'First Close the file
        FileClose(CInt(filenum))
        ' in this round replace the earlier legal with the current one.
        If descriptionJustSaved(CInt(lineCounter)).StartsWith(Chr(1)) Then
            lineCounter = lineCounter + 1
        End If
        If lineCounter > descriptionJustSaved.GetUpperBound(0) Then ReDim Preserve descriptionJustSaved(CInt(lineCounter))
        'Need a check against illegal/invalid entries.
        If StatusCombo.SelectedIndex < 0 Then
            statusNUM = 0
        Else
            statusNUM = StatusCombo.SelectedIndex
        End If
        ' The record is read back with Input, which has no escape for a quote or a line break.
        descriptionJustSaved(CInt(lineCounter)) = "Description, """ & DescRTB.Text.Replace("""", "'").Replace(vbCr, "").Replace(vbLf, " ") & """, """ & statusNUM.ToString & """"
        filenum = FreeFile()
        FileOpen(CInt(filenum), fileToload, OpenMode.Output, OpenAccess.Default, OpenShare.LockWrite)
        For lineIndex = 0 To UBound(descriptionJustSaved)
            PrintLine(CInt(filenum), descriptionJustSaved(lineIndex))
        Next lineIndex
        FileClose(CInt(filenum))
        Me.Close()
    End Sub
End Class
