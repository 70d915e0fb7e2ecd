''' <summary>
''' A dialog asking whether to overwrite an existing file. Each of its four buttons stores its
''' answer in the public result field and then closes the form, so a caller reads result once the
''' dialog has closed. The YesToAll and NoToAll values keep an answer for one file apart from an
''' answer for all.
''' </summary>
Public Class BackupOverwrite
    Public Enum OverwriteResult
        Yes
        YesToAll
        No
        NoToAll
    End Enum
    ''' <summary>
    ''' Starts as No, and keeps it if the form closes without a button click.
    ''' </summary>
    Public result As OverwriteResult = OverwriteResult.No

    Sub New(ByVal filename As String)

        InitializeComponent()
        ' The filename goes into the prompt unchanged; a Nothing filename joins as an empty
        ' string, because VB's & operator treats Nothing as empty.
        Label1.Text = "The file - " & filename & " - already exists would you like to overwrite it?"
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
End Class
