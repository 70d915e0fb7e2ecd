''' <summary>
''' Asks for a file's password and compares it with one decoded from the passed string. Once the
''' form closes, the caller reads the outcome through GetResult: 0 on a match, 1 after three failed
''' tries, 2 if cancelled or closed any other way.
''' </summary>
Public Class EnterFilePassword
    Dim compare As String
    Dim lResult As Long
    Private Sub CANCELBTN_Click(sender As System.Object, e As System.EventArgs) Handles CANCELBTN.Click
        lResult = 2
        Me.Close()
    End Sub

    Private Sub OKBTN_Click(sender As System.Object, e As System.EventArgs) Handles OKBTN.Click
        ' Static keeps the failure count across clicks on this form.
        Static numTries As Long
        If compare.Trim = PassTXT.Text.Trim Then
            lResult = 0
            Me.Close()
        Else
            MsgBox("The password you entered is invalid.", MsgBoxStyle.Critical, "Invalid Password")
            numTries += 1
            PassTXT.Focus()
            ' Only the third mismatch closes the form; the first two leave it open for another
            ' try.
            If numTries > 2 Then
                lResult = 1
                Me.Close()
            End If
        End If
    End Sub
    Public Sub New(fileName As String, passed As String)

        ' This call is required by the designer.
        InitializeComponent()
        FileNameTXT.Text = My.Computer.FileSystem.GetName(fileName)
        ' Add any initialization after the InitializeComponent() call.
        lResult = 2
        compare = decryptLine(passed)
    End Sub
    Public Function GetResult() As String
        Return lResult
    End Function
    Public Function decryptLine(passed As String) As String
        Dim ansi As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252) ' the writer's ANSI (CreateFilePassword)
        ' Characters 9 through 16 of the passed string become the encoded bytes.
        Dim result As Byte() = ansi.GetBytes(Mid(passed, 9, 8))

        Dim intArray(0 To 8) As Long
        Dim p As Long
        Dim numberArray(0 To 7) As Long
        numberArray = {10, 15, 20, 5, 3, 8, 25, 9}
        intArray = numberArray
        For p = 0 To 7
            ' Each byte is lowered by the offset at the same position.
            result(p) = result(p) - intArray(p)
        Next
        decryptLine = ansi.GetString(result)
    End Function
End Class
