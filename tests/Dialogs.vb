''' <summary>Answers the modal windows that an action opens, and says which titles it saw.</summary>
Public Module Dialogs
    Public Function WhileShowing(action As Action, answer As Action(Of Form)) As List(Of String)
        Dim seen As New List(Of String)
        Dim before = Application.OpenForms.Cast(Of Form)().ToList()
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each d In Application.OpenForms.Cast(Of Form)().Except(before).ToList()
                                   If d.Visible AndAlso Not seen.Contains(d.Text) Then
                                       seen.Add(d.Text)
                                       answer(d)
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>Answers an InputBox with the text given.</summary>
    Public Function Typing(text As String) As Action(Of Form)
        Return Sub(d)
                   Dim box = All(d).OfType(Of TextBox)().FirstOrDefault()
                   If box Is Nothing Then d.Close() : Return
                   box.Text = text
                   All(d).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "OK").PerformClick()
               End Sub
    End Function

    Public Function All(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(All(x)))
    End Function

    Public Sub Pump(until As Func(Of Boolean), Optional seconds As Integer = 20)
        Dim sw = Stopwatch.StartNew()
        While Not until() AndAlso sw.Elapsed.TotalSeconds < seconds
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub
End Module
