''' <summary>Answers the modal windows that an action opens, and says which titles it saw.</summary>
Public Module Dialogs
    ''' <summary>
    ''' The Timer ticks from the message loop that a modal box inside action runs. On each tick it
    ''' answers every new visible form that was not open before the call. Each title is answered
    ''' once, so a second window with the same title goes unanswered.
    ''' </summary>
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
            ' Stopping in Finally keeps the timer from answering windows of later tests, even when
            ' action throws.
            t.Stop()
            t.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>Answers an InputBox with the text given.</summary>
    Public Function Typing(text As String) As Action(Of Form)
        Return Sub(d)
                   Dim box = All(d).OfType(Of TextBox)().FirstOrDefault()
                   ' A window without a TextBox, such as an error box raised in place of the input
                   ' box, is just closed.
                   If box Is Nothing Then d.Close() : Return
                   box.Text = text
                   All(d).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "OK").PerformClick()
               End Sub
    End Function

    Public Function All(c As Control) As IEnumerable(Of Control)
        ' Depth first, each control before its children.
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(All(x)))
    End Function

    ''' <summary>Drags with the left button (xdotool) from one screen point to another in steps, while the forms run.</summary>
    Public Sub MouseDrag(from As Point, onto As Point)
        ' From (0,0) onto (80,40) the steps go to (10,5), (20,10) … (80,40); with \ the last step
        ' lands exactly on onto.
        Dim steps = String.Concat(Enumerable.Range(1, 8).Select(Function(i) $" mousemove {from.X + (onto.X - from.X) * i \ 8} {from.Y + (onto.Y - from.Y) * i \ 8} sleep 0.2"))
        Using p = Process.Start(New ProcessStartInfo("xdotool", $"mousemove {from.X} {from.Y} mousedown 1{steps} sleep 0.5 mouseup 1") With {.UseShellExecute = False})
            Pump(Function() p.HasExited)
        End Using
        Pump(Function() False, 1)
    End Sub

    ''' <summary>
    ''' On timeout it simply returns, so callers check the condition again themselves;
    ''' Pump(Function() False, 1) just runs the message loop for one second.
    ''' </summary>
    Public Sub Pump(until As Func(Of Boolean), Optional seconds As Integer = 20)
        Dim sw = Stopwatch.StartNew()
        While Not until() AndAlso sw.Elapsed.TotalSeconds < seconds
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub
End Module
