''' <summary>
''' WaitFor pumps window messages every 20 ms until the condition holds or the seconds run out, then
''' asserts it; Press clicks the first button among a form's controls and their direct children
''' whose text, minus &amp;, matches.
''' </summary>
Public Module Ui
    Public Sub WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 30)
        Dim until = Date.Now.AddSeconds(seconds)
        While Not condition() AndAlso Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.True(condition(), "timed out")
    End Sub

    ''' <summary>Presses the button of a dialog (a message box's too) by its text.</summary>
    Public Sub Press(d As Form, text As String)
        Dim all = d.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(c.Controls.Cast(Of Control)()))
        all.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = text).PerformClick()
    End Sub
End Module
