' Stand-in for the Word host program (Microsoft.Office.Interop.Word), the members the suite calls:
' open a document (with its password), add a new one, save it (with a password, or none), close,
' quit.
' A wrong password raises Word's error 5408, as the callers expect. File form: OfficeFile.vb.
Namespace Word

    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property Documents As New Documents()

        ''' <summary>
        ''' Does nothing here; in Word, Quit ends the application.
        ''' </summary>
        Public Sub Quit()
        End Sub
    End Class

    Public Class Documents

        ''' <summary>
        ''' Reads only FileName and PasswordDocument; Word also honours ReadOnly and the other
        ''' arguments.
        ''' </summary>
        Public Function Open(ByVal FileName As Object, Optional ByVal ConfirmConversions As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing,
                             Optional ByVal AddToRecentFiles As Object = Nothing, Optional ByVal PasswordDocument As Object = Nothing,
                             Optional ByVal PasswordTemplate As Object = Nothing, Optional ByVal Revert As Object = Nothing,
                             Optional ByVal WritePasswordDocument As Object = Nothing, Optional ByVal WritePasswordTemplate As Object = Nothing,
                             Optional ByVal Format As Object = Nothing, Optional ByVal Encoding As Object = Nothing, Optional ByVal Visible As Object = Nothing,
                             Optional ByVal OpenAndRepair As Object = Nothing, Optional ByVal DocumentDirection As Object = Nothing,
                             Optional ByVal NoEncodingDialog As Object = Nothing, Optional ByVal XMLTransform As Object = Nothing) As Document
            Dim doc As New Document()
            doc.Content = OfficeFile.Load(CStr(FileName), OfficeFile.Given(PasswordDocument), 5408, "Word")
            doc.FullName = CStr(FileName)
            Return doc
        End Function

        Public Function Add(Optional ByVal Template As Object = Nothing, Optional ByVal NewTemplate As Object = Nothing,
                            Optional ByVal DocumentType As Object = Nothing, Optional ByVal Visible As Object = Nothing) As Document
            Return New Document()
        End Function

    End Class

    Public Class Document

        Friend Content As Byte() = New Byte() {}
        Friend FullName As String = ""

        ''' <summary>
        ''' FileFormat and WritePassword are ignored, unlike Word, which honours both.
        ''' </summary>
        Public Sub SaveAs(Optional ByVal FileName As Object = Nothing, Optional ByVal FileFormat As Object = Nothing, Optional ByVal LockComments As Object = Nothing,
                          Optional ByVal Password As Object = Nothing, Optional ByVal AddToRecentFiles As Object = Nothing,
                          Optional ByVal WritePassword As Object = Nothing)
            Dim target As String = If(OfficeFile.Given(FileName), FullName)
            OfficeFile.Save(target, Content, OfficeFile.Given(Password))
            FullName = target
        End Sub

        ''' <summary>
        ''' An empty body, unlike Word, which closes the document and saves or discards changes as
        ''' SaveChanges says.
        ''' </summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal OriginalFormat As Object = Nothing, Optional ByVal RouteDocument As Object = Nothing)
        End Sub

    End Class

End Namespace
