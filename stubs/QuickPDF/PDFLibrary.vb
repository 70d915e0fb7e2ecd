' Stand-in for the Quick PDF library's class DebenuPDFLibraryDLL1011.PDFLibrary (a wrapper over
' the native QuickPDF10.dll, which no registry serves). It holds only the members the suite calls
' (TypePassword's password detection, encryption and decryption, the cabinets' merge and
' signature-field check) and does their work with PDFsharp.
' UnlockKey verifies no key: it answers 0 for every key. The callers do not read that answer, and
' the work below needs no key.
' Answers follow the callers: 1 (non-zero) for success and 0 for failure, with LastErrorCode
' telling why: 404 when the file needs a password that was not given (or a wrong one), 1 when the
' file cannot be read, 2 when it is not a PDF PDFsharp can open or write.
Imports System.IO
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO
Imports PdfSharp.Pdf.AcroForms

Namespace DebenuPDFLibraryDLL1011

    Public Class PDFLibrary

        Private loaded As PdfDocument
        Private errorCode As Integer

        ' The native library's path; the stand-in loads no native code.
        Public Sub New(ByVal dllFileName As String)
        End Sub

        Public Function UnlockKey(ByVal licenseKey As String) As Integer
            Return 0
        End Function

        Public Function LastErrorCode() As Integer
            Return errorCode
        End Function

        Public Function LoadFromFile(ByVal fileName As String, ByVal password As String) As Integer
            loaded = Open(fileName, password, PdfDocumentOpenMode.Import)
            Return If(loaded Is Nothing, 0, 1)
        End Function

        ' 0 for a loaded document without encryption (or none loaded), otherwise the revision of
        ' its standard security handler (at least 1).
        Public Function EncryptionStatus() As Integer
            If loaded Is Nothing OrElse loaded.SecurityHandler.Elements.Count = 0 Then Return 0
            Return Math.Max(1, loaded.SecurityHandler.Elements.GetInteger("/R"))
        End Function

        ' Bits of the PDF permission flags (P entry), in this order: print, modify, copy,
        ' annotate, fill forms, extract for accessibility, assemble, full-quality print.
        Public Function EncodePermissions(ByVal canPrint As Boolean, ByVal canModify As Boolean, ByVal canCopy As Boolean, ByVal canAnnotate As Boolean,
                                          ByVal canFillForms As Boolean, ByVal canExtractAccessibility As Boolean, ByVal canAssemble As Boolean,
                                          ByVal canPrintHighQuality As Boolean) As Integer
            Dim flags() As Boolean = {canPrint, canModify, canCopy, canAnnotate, canFillForms, canExtractAccessibility, canAssemble, canPrintHighQuality}
            Dim bits() As Integer = {3, 4, 5, 6, 9, 10, 11, 12}
            Dim result As Integer = 0
            For i As Integer = 0 To flags.Length - 1
                If flags(i) Then result = result Or (1 << (bits(i) - 1))
            Next
            Return result
        End Function

        ' Strength: 0 RC4 40-bit, 1 RC4 128-bit, 2 AES 128-bit, 3 (or more) AES 256-bit.
        Public Function EncryptFile(ByVal inputFileName As String, ByVal outputFileName As String, ByVal ownerPassword As String,
                                    ByVal userPassword As String, ByVal strength As Integer, ByVal permissions As Integer) As Integer
            Dim doc As PdfDocument = Open(inputFileName, "", PdfDocumentOpenMode.Modify)
            If doc Is Nothing Then Return 0
            Try
                Select Case strength
                    Case 0 : doc.SecurityHandler.SetEncryptionToV1()
                    Case 1 : doc.SecurityHandler.SetEncryptionToV2With128Bits()
                    Case 2 : doc.SecurityHandler.SetEncryptionToV4UsingAES()
                    Case Else : doc.SecurityHandler.SetEncryptionToV5()
                End Select
                doc.SecuritySettings.OwnerPassword = ownerPassword
                doc.SecuritySettings.UserPassword = userPassword
                Dim s = doc.SecuritySettings
                s.PermitPrint = (permissions And (1 << 2)) <> 0
                s.PermitModifyDocument = (permissions And (1 << 3)) <> 0
                s.PermitExtractContent = (permissions And (1 << 4)) <> 0
                s.PermitAnnotations = (permissions And (1 << 5)) <> 0
                s.PermitFormsFill = (permissions And (1 << 8)) <> 0
                s.PermitAssembleDocument = (permissions And (1 << 10)) <> 0
                s.PermitFullQualityPrint = (permissions And (1 << 11)) <> 0
                doc.Save(outputFileName)
                Return 1
            Catch ex As Exception
                errorCode = 2
                Return 0
            End Try
        End Function

        Public Function DecryptFile(ByVal inputFileName As String, ByVal outputFileName As String, ByVal password As String) As Integer
            Dim doc As PdfDocument = Open(inputFileName, password, PdfDocumentOpenMode.Modify)
            If doc Is Nothing Then Return 0
            Try
                doc.SecurityHandler.SetEncryptionToNoneAndResetPasswords()
                doc.Save(outputFileName)
                Return 1
            Catch ex As Exception
                errorCode = 2
                Return 0
            End Try
        End Function

        ' All bookmarks of the loaded document, nested ones included.
        Public Function OutlineCount() As Integer
            If loaded Is Nothing Then Return 0
            Return CountOutlines(loaded.Outlines)
        End Function

        ' The pages of the second file after those of the first, written to a third; the first
        ' file's bookmarks are kept.
        Public Function MergeFiles(ByVal firstFileName As String, ByVal secondFileName As String, ByVal outputFileName As String) As Integer
            Dim first As PdfDocument = Open(firstFileName, "", PdfDocumentOpenMode.Modify)
            If first Is Nothing Then Return 0
            Dim second As PdfDocument = Open(secondFileName, "", PdfDocumentOpenMode.Import)
            If second Is Nothing Then Return 0
            Try
                For Each page As PdfPage In second.Pages
                    first.AddPage(page)
                Next
                first.Save(outputFileName)
                Return 1
            Catch ex As Exception
                errorCode = 2
                Return 0
            End Try
        End Function

        Public Function FormFieldCount() As Integer
            Return AllFields().Count
        End Function

        ' Field types by 1-based index: 1 text, 2 push button, 3 check box, 4 radio button,
        ' 5 choice, 6 signature; 0 for an index out of range or another kind of field.
        Public Function GetFormFieldType(ByVal index As Integer) As Integer
            Dim fields = AllFields()
            If index < 1 OrElse index > fields.Count Then Return 0
            Dim f As PdfAcroField = fields(index - 1)
            If TypeOf f Is PdfTextField Then Return 1
            If TypeOf f Is PdfPushButtonField Then Return 2
            If TypeOf f Is PdfCheckBoxField Then Return 3
            If TypeOf f Is PdfRadioButtonField Then Return 4
            If TypeOf f Is PdfChoiceField Then Return 5
            If TypeOf f Is PdfSignatureField Then Return 6
            Dim ft As String = f.Elements.GetName("/FT")
            If ft = "/Sig" Then Return 6
            If ft = "/Tx" Then Return 1
            Return 0
        End Function

        Private Function AllFields() As List(Of PdfAcroField)
            Dim result As New List(Of PdfAcroField)
            If loaded Is Nothing OrElse Not loaded.Internals.Catalog.Elements.ContainsKey("/AcroForm") Then Return result
            AddFields(loaded.AcroForm.Fields, result)
            Return result
        End Function

        Private Shared Sub AddFields(ByVal fields As PdfAcroField.PdfAcroFieldCollection, ByVal result As List(Of PdfAcroField))
            For i As Integer = 0 To fields.Count - 1
                Dim f As PdfAcroField = fields(i)
                If f.HasKids Then
                    AddFields(f.Fields, result)
                Else
                    result.Add(f)
                End If
            Next
        End Sub

        Private Shared Function CountOutlines(ByVal outlines As PdfOutlineCollection) As Integer
            Dim n As Integer = 0
            For Each o As PdfOutline In outlines
                n += 1 + CountOutlines(o.Outlines)
            Next
            Return n
        End Function

        ' Opens a PDF with the given password; on failure sets errorCode and returns Nothing.
        Private Function Open(ByVal fileName As String, ByVal password As String, ByVal mode As PdfDocumentOpenMode) As PdfDocument
            errorCode = 0
            If Not File.Exists(fileName) Then
                errorCode = 1
                Return Nothing
            End If
            Dim asked As Boolean = False
            Try
                Dim doc As PdfDocument = PdfReader.Open(fileName, If(password, ""), mode,
                                                       Sub(args As PdfPasswordProviderArgs)
                                                           asked = True
                                                           args.Abort = True
                                                       End Sub)
                If doc Is Nothing Then errorCode = If(asked, 404, 2)
                Return doc
            Catch ex As Exception
                errorCode = If(asked OrElse ex.Message.IndexOf("password", StringComparison.OrdinalIgnoreCase) >= 0, 404, 2)
                Return Nothing
            End Try
        End Function

    End Class

End Namespace
