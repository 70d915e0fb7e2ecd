Imports System.IO
Imports DocumentManager

''' <summary>
''' Two tests start the program with Cabinet.Open and a callback that is handed each dialog (d),
''' then check the form that Open returns. The callback fills the password dialog's PassTXT and
''' clicks OKBTN. Where a wrong entry raises a message box, Dialogs.WhileShowing answers that box
''' while the click is still running.
''' </summary>
Public Class StartTests
    ' The gate: with a password in DDSPW.DAT the program opens only after it is typed.
    <Fact>
    Public Sub RightPasswordOpens()
        Dim cab As New Cabinet("PW42")
        Dim asked As New List(Of String)
        Using f = cab.Open(Sub(d)
                               asked.Add(d.Text)
                               Dim p = DirectCast(d, DDMPassword)
                               p.PassTXT.Text = "PW42"
                               p.OKBTN.PerformClick()
                           End Sub)
            Assert.Equal({"DMS - Password Needed"}, asked)
            Assert.True(f.Visible)
            Assert.Equal(3, f.DdmTree1.Nodes.Count)
        End Using
    End Sub

    ' Three wrong passwords close the program, as does a missing DDSPW.DAT.
    <Fact>
    Public Sub WrongPasswordThreeTimesOrNoPasswordFileCloses()
        Dim cab As New Cabinet("PW42")
        Dim wrong = 0
        Dim f = cab.Open(Sub(d)
                             If TypeOf d Is DDMPassword Then
                                 Dim p = DirectCast(d, DDMPassword)
                                 For i = 1 To 3
                                     ' "pw42" differs from the cabinet's "PW42" only in case, and
                                     ' each of the three tries must still count as wrong, so the
                                     ' password check has to stay case-sensitive.
                                     p.PassTXT.Text = "pw42"
                                     ' The OK click opens a modal message box, so PerformClick
                                     ' does not return until something closes it; the answer
                                     ' counts the box and closes it.
                                     Dialogs.WhileShowing(Sub() p.OKBTN.PerformClick(), Sub(m)
                                                                                           If m.Text = "Invalid Password" Then wrong += 1
                                                                                           m.Close()
                                                                                       End Sub)
                                 Next
                             End If
                         End Sub)
        Assert.Equal(3, wrong)
        Assert.False(f.Visible)
        f.Dispose()

        Dim shown As New List(Of String)
        ' Without the password file, the only window shown is "DDM Alert!", and once it is closed
        ' the form stays hidden.
        f = New Cabinet(withPasswordFile:=False).Open(Sub(d)
                                                           shown.Add(d.Text)
                                                           d.Close()
                                                       End Sub)
        Assert.Equal({"DDM Alert!"}, shown)
        Assert.False(f.Visible)
        f.Dispose()
    End Sub
End Class
