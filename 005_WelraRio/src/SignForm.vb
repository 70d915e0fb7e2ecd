''' <summary>
''' WelraRio.exe's start: lists the signature fields of the
''' PDF named in its argument ("&lt;pdf&gt;||") and signs the chosen one with the preparer's
''' certificate and signature image.
''' </summary>
Public Class SignForm
    Inherits Form

    ''' <summary>
    ''' Path of the PDF: the start argument up to its first "|". Every field load and every signing
    ''' re-reads the file from here, and a signing writes the result back to it.
    ''' </summary>
    Friend pdfPath As String
    ''' <summary>
    ''' The FormField entries in the order LoadFields adds them. Each ListBoxField in FieldList
    ''' keeps its index here as fieldNumber, so the list and FieldList must always be refilled
    ''' together.
    ''' </summary>
    Friend fields As New List(Of FormField)
    ''' <summary>
    ''' These initializers run when the form is created. KeyValueConfigurationCollection returns
    ''' Nothing for a missing key, so a setting absent from the config ends in a
    ''' NullReferenceException there.
    ''' </summary>
    Friend certificateFile As String = Setting("CertificateFile")
    Friend certificatePassword As String = Settings("CertificatePassword").Value
    Friend signatureImage As String = Setting("SignatureImage")
    Friend WithEvents FieldList As New ListBox
    Friend WithEvents SignButton As New Button
    Friend PlaceLabel As New Label

    Public Shared Sub Main(ByVal args() As String)
        If args.Length = 0 Then
            MsgBox("Start: WelraRio.exe ""<pdf>||""", MsgBoxStyle.Information, "WelraRio")
            Exit Sub
        End If
        Application.EnableVisualStyles()
        ' The path ends at "||": an unquoted path with spaces comes as several arguments.
        Application.Run(New SignForm(String.Join(" ", args)))
    End Sub

    ''' <summary>WelraRio.exe.config's settings; a file setting is taken from beside WelraRio.exe.</summary>
    Private Shared ReadOnly Settings As KeyValueConfigurationCollection =
        ConfigurationManager.OpenExeConfiguration(GetType(SignForm).Assembly.Location).AppSettings.Settings

    ''' <summary>
    ''' Path.Combine returns the second part unchanged when it is already rooted. A relative setting
    ''' therefore resolves beside the running assembly, and an absolute one is used as it is.
    ''' </summary>
    Private Shared Function Setting(ByVal name As String) As String
        Return Path.Combine(Path.GetDirectoryName(GetType(SignForm).Assembly.Location), Settings(name).Value)
    End Function

    Sub New(ByVal argument As String)
        ' Example: Main rejoins the arguments "Tax" and "Return.pdf||" as "Tax Return.pdf||".
        ' Splitting at "|" gives "Tax Return.pdf" followed by two empty parts, and only the first
        ' part is kept.
        pdfPath = argument.Split("|"c)(0)
        Text = "WelraRio - " & Path.GetFileName(pdfPath)
        ClientSize = New Size(420, 260)
        FieldList.Dock = DockStyle.Fill
        PlaceLabel.Dock = DockStyle.Bottom
        SignButton.Dock = DockStyle.Bottom
        SignButton.Text = "&Sign"
        Controls.AddRange(New Control() {FieldList, PlaceLabel, SignButton})
        LoadFields()
    End Sub

    ''' <summary>Lists the unsigned, then the signed signature fields, with their place on the page.</summary>
    Friend Sub LoadFields()
        fields.Clear()
        FieldList.Items.Clear()
        Dim pdf = File.ReadAllBytes(pdfPath)
        ' iTextSharp's AcroFields supplies the positions and PDFVerify supplies the field names.
        ' Both read the same byte array, so they describe the same state of the file.
        Dim form = New iTextSharp.text.pdf.PdfReader(pdf).AcroFields
        Using verify As New PDFVerify(pdf)
            ' False runs before True, so unsigned fields come first. Whenever any unsigned field
            ' exists, index 0, which is selected at the end, is one of them.
            For Each signed In {False, True}
                Dim names = If(signed, verify.GetSignedSignatureFieldNames(), verify.GetUnsignedSignatureFieldNames())
                If names Is Nothing Then Continue For
                For Each fieldName In names
                    ' Only the first widget's five numbers are used. Example: 1, 100, 50, 300, 90
                    ' gives page 1 at 100,50 with a size of 200 x 40.
                    Dim p = form.GetFieldPositions(fieldName) ' page, llx, lly, urx, ury
                    fields.Add(New FormField(fieldName, CInt(p(0)), p(1), p(2), p(3) - p(1), p(4) - p(2), signed))
                    FieldList.Items.Add(New ListBoxField(fieldName, If(signed, "Signed", "Unsigned"), fields.Count - 1))
                Next
            Next
        End Using
        ' Setting SelectedIndex raises SelectedIndexChanged, which fills PlaceLabel and enables or
        ' disables SignButton. With no fields nothing is selected, and the label keeps its earlier
        ' text.
        If FieldList.Items.Count > 0 Then FieldList.SelectedIndex = 0
    End Sub

    Private Sub FieldList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FieldList.SelectedIndexChanged
        If FieldList.SelectedItem Is Nothing Then Exit Sub
        Dim field = fields(CType(FieldList.SelectedItem, ListBoxField).fieldNumber)
        PlaceLabel.Text = String.Format("Page {0} at {1},{2} ({3} x {4})", field.pageNumber, field.xLoc, field.yLoc, field.xSize, field.ySize)
        SignButton.Enabled = Not field.Signed
    End Sub

    ''' <summary>Signs the chosen field and writes the signed document over the file.</summary>
    Private Sub SignButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SignButton.Click
        If FieldList.SelectedItem Is Nothing Then Exit Sub
        Dim field = fields(CType(FieldList.SelectedItem, ListBoxField).fieldNumber)
        ' The signer is given the file's bytes freshly read at click time, not the bytes
        ' LoadFields read earlier.
        Dim signer As New PDFSign(File.ReadAllBytes(pdfPath))
        Dim signedPdf As Byte()
        Try
            signer.Store.PFXData = File.ReadAllBytes(certificateFile)
            signer.Store.Password = certificatePassword
            ' The Using disposes the image, and with it the open image file, as soon as Sign
            ' returns or throws.
            Using image = System.Drawing.Image.FromFile(signatureImage)
                signer.Appearance.SignatureImage = image
                signer.Appearance.ShowSignerName = True
                signedPdf = signer.Sign(field.FieldName)
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Text)
            Exit Sub
        End Try
        ' Sign can also fail without throwing. A Nothing result is reported with
        ' signer.ErrorMessage, and the file is again left as it was.
        If signedPdf Is Nothing Then
            MsgBox(signer.ErrorMessage, MsgBoxStyle.Critical, Text)
            Exit Sub
        End If
        ' The signed bytes overwrite the original file. LoadFields then re-reads it, so the field
        ' moves to the Signed part of the list and the selection returns to the first entry.
        File.WriteAllBytes(pdfPath, signedPdf)
        LoadFields()
    End Sub
End Class
