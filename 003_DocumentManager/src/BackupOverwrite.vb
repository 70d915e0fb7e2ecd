Public Class BackupOverwrite

    ''' <summary>
    ''' Read this after the dialog closes: every button only calls Close, so ShowDialog returns
    ''' Cancel regardless. Without a click it stays No.
    ''' </summary>
    Public result As OverwriteResult = OverwriteResult.No

    ''' <summary>
    ''' filename replaces the designer's sample path in the prompt.
    ''' </summary>
    Sub New(ByVal filename As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Label1.Text = "The file - " & filename & " - already exists would you like to overwrite it?"

    End Sub

    Private Sub YesBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YesBTN.Click
        result = OverwriteResult.Yes
        Me.Close()
    End Sub

    Private Sub YesToAllBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YesToAllBTN.Click
        result = OverwriteResult.YesToAll
        Me.Close()
    End Sub

    Private Sub NoBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoBTN.Click
        result = OverwriteResult.No
        Me.Close()
    End Sub

    Private Sub NoToAllBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoToAllBTN.Click
        result = OverwriteResult.NoToAll
        Me.Close()
    End Sub

    Public Enum OverwriteResult
        Yes
        YesToAll
        No
        NoToAll
    End Enum

End Class
