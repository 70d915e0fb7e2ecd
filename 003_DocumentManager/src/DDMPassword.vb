''' <summary>
''' Password dialog that compares the typed text with the string passed to the constructor and
''' records the outcome in lResult: -1 while open, 0 on a match, 2 on cancel, 1 after the third
''' mismatch.
''' </summary>
Public Class DDMPassword
    Dim compare As String
    Dim lResult As Long
    Private Sub CANCELBTN_Click(sender As Object, e As EventArgs) Handles CANCELBTN.Click
        lResult = 2
        Me.Close()
    End Sub
    Private Sub OKBTN_Click(sender As Object, e As EventArgs) Handles OKBTN.Click
        If compare = PassTXT.Text Then
            'It was right
            lResult = 0
            Me.Close()
        Else
            'It was wrong
            MsgBox("The password you entered is invalid.", vbCritical, "Invalid Password")
            ' Static keeps the failure count between clicks on this dialog, so the third wrong
            ' entry (i = 3) closes it.
            Static i As Long
            i += 1
            Me.PassTXT.Focus()
            If i > 2 Then
                lResult = 1
                Me.Close()
            End If
        End If
    End Sub
    Public Sub New(ByVal passed As String)

        ' Der Aufruf ist für Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        compare = passed
        lResult = -1
    End Sub
    ''' <summary>
    ''' The Long is returned as text, for example "0".
    ''' </summary>
    Public Function GetResult() As String
        Return lResult
    End Function

    Private Sub PassTXT_KeyDown(sender As Object, e As KeyEventArgs) Handles PassTXT.KeyDown
        If e.KeyCode = Keys.Enter Then
            OKBTN.PerformClick()
        End If
    End Sub
End Class
