Imports WelraRio

Public Class ListBoxFieldTests
    ' A signature field is named signer@form=login, the two markers in either order.
    <Theory>
    <InlineData("Ann@Form1=jdoe", "Ann", "Form1", "jdoe")>
    <InlineData("Ann=jdoe@Form1", "Ann", "Form1", "jdoe")>
    <InlineData("Ann@Form1", "Ann", "Form1", Nothing)>
    <InlineData("Ann=jdoe", "Ann", Nothing, "jdoe")>
    Public Sub SplitsSignerFormAndLogin(name As String, signer As String, form As String, login As String)
        ' The text after each marker runs to the other marker or to the end. A marker that is left
        ' out gives Nothing.
        Dim field As New ListBoxField(name, "Unsigned", 2)
        Assert.Equal(signer, field.SignerName)
        Assert.Equal(form, field.formName)
        Assert.Equal(login, field.login)
        Assert.Equal(2, field.fieldNumber)
    End Sub

    <Fact>
    Public Sub NameWithoutMarkersIsTheSigner()
        Dim field As New ListBoxField("Ann", "Signed", 0)
        Assert.Equal("Ann", field.SignerName)
        ' With no form in the name, the text ends at "on " with nothing after it.
        Assert.Equal("Signed - Ann on ", field.ToString())
    End Sub

    <Fact>
    Public Sub MarkerAtTheStartIsNotAMarker()
        ' An @ at the very start does not count as a marker, so the whole text is the signer and
        ' formName stays Nothing.
        Dim field As New ListBoxField("@Form1", "Unsigned", 0)
        Assert.Equal("@Form1", field.SignerName)
        Assert.Null(field.formName)
    End Sub

    <Fact>
    Public Sub BlankSignerShowsOnlyTheState()
        ' A signer of only a space gives just the state, with no " - " part.
        Assert.Equal("Unsigned", New ListBoxField(" ", "Unsigned", 0).ToString())
    End Sub
End Class
