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
End Module
