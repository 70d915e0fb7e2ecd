' Lets the user set, change or remove the password on a PDF, Word or Excel file through a small
' dialog. The constructor calls the shared hasPassword check, which picks a probe by file type,
' and hides the old-password box when no password is found. On save, the matching setter copies
' the file to two temporary files, deletes the original so the PDF library or Office application
' can write its result to the same path, and restores the original from the backup copy when a
' step fails. The form closes only after a setter reports success.
Imports Word = Microsoft.Office.Interop.Word
Imports Excel = Microsoft.Office.Interop.Excel
Public Class TypePassword

    ''' <summary>
    ''' The constructor sets these two fields once, and the save handler reads them to pick a setter
    ''' and a target path.
    ''' </summary>
    Dim fileToProtect As String
    Dim fileType As DDM.FileType

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        Close()
    End Sub

    Private Sub SaveBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBTN.Click
        ' The mismatch check returns before any file is touched, so a typing error never alters
        ' the document.
        If NewPass.Text <> NewPass2.Text Then
            MsgBox("Passwords do not match.", MsgBoxStyle.Critical, "Mismatch")
            NewPass.Text = ""
            OldPass.Text = ""
            NewPass.Focus()
            Return
        End If

        Dim retval As Boolean
        ' A file type not listed here leaves retval False, so the form stays open.
        Select Case fileType
            Case DDM.FileType.PDF
                retval = SetPDFPwd(fileToProtect, OldPass.Text, NewPass.Text)
            Case DDM.FileType.DOC
                retval = SetDOCPwd(fileToProtect, OldPass.Text, NewPass.Text)
            Case DDM.FileType.XLS
                retval = SetXLSPwd(fileToProtect, OldPass.Text, NewPass.Text)
        End Select

        ' On False the form stays open for another try, and each setter has already shown its own
        ' error message.
        If retval = True Then
            Close()
        End If

    End Sub

    Sub New(ByVal fileName As String, ByVal type As DDM.FileType)
        InitializeComponent()
        fileToProtect = fileName
        fileType = type
        ' Whether OldPass stays visible decides later whether SetPDFPwd decrypts first.
        If hasPassword(fileToProtect, fileType) = False Then
            ''--the file has no password so me need to make sure the user does not enter one or we will break the file
            OldPass.Visible = False
            OldPassLBL.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The Integer code becomes a Boolean, so any nonzero code counts as protected (-1 from the
    ''' Office probes, 1 or the encryption status from the PDF probe) and 0 counts as unprotected,
    ''' which is also what an unlisted type gives.
    ''' </summary>
    Public Shared Function hasPassword(ByVal fileToProtect As String, ByVal filesType As DDM.FileType) As Boolean
        Dim retval As Integer
        Select Case filesType
            Case DDM.FileType.PDF
                pdfHasPass(fileToProtect, retval)
            Case DDM.FileType.DOC
                docHasPass(fileToProtect, retval)
            Case DDM.FileType.XLS
                xlsHasPass(fileToProtect, retval)
        End Select

        Return retval
    End Function

#Region "-Pdf Funcitons--"

    Private Shared Sub xlsHasPass(ByVal fileToProtect As String, ByRef retval As Integer)
        Dim xlsApp As Excel.Application = Nothing
        Dim objworkbooks1 As Excel.Workbook = Nothing
        Try
            Dim appGuid As New Guid("00024500-0000-0000-C000-000000000046")

            xlsApp = New Excel.Application() ' no COM activation by CLSID on Mono (it aborts): the interop class

            ' The workbook opens read-only with a fixed dummy string as its open password. An
            ' unprotected workbook ignores the password and opens, so reaching the next line means
            ' it has no password.
            objworkbooks1 = xlsApp.Workbooks.Open(fileToProtect, , True, , "$*(Nopass")
            objworkbooks1.Close()
            retval = 0
        Catch ex As Exception
            ' Only error 1004 counts as protected. Any other failure leaves retval at 0, so the
            ' file is treated as unprotected.
            If Err.Number() = 1004 Then
                retval = -1
            End If
        Finally
            ' Quitting in Finally shuts down this Excel instance whether the probe opened the file
            ' or failed.
            If xlsApp IsNot Nothing Then xlsApp.Quit()
        End Try
    End Sub

    Private Shared Sub docHasPass(ByVal fileToProtect As String, ByRef retval As Integer)
        Dim app As Word.Application = Nothing
        Dim objdoc As Word.Document = Nothing
        Try
            Dim appGuid As New Guid("000209FF-0000-0000-C000-000000000046")

            app = New Word.Application() ' no COM activation by CLSID on Mono (it aborts): the interop class
            ' This is the same dummy-password probe as for Excel, and Word's protected case is
            ' error 5408.
            objdoc = app.Documents.Open(fileToProtect, , True, , "$*(Nopass")
            objdoc.Close()
            retval = 0
        Catch ex As Exception
            If Err.Number() = 5408 Then
                retval = -1
            End If
        Finally
            If app IsNot Nothing Then app.Quit()
        End Try
    End Sub

    Private Shared Sub pdfHasPass(ByVal fileToProtect As String, ByRef retval As Integer)

        Dim startUpPath As String = Application.StartupPath()
        Dim pdf As New DebenuPDFLibraryDLL1011.PDFLibrary(startUpPath.TrimEnd("\"c) + "\QuickPDF10.dll")

        Dim result As Long = pdf.UnlockKey("YOUR_PDF_LIBRARY_LICENSE_KEY")

        ' The load uses an empty password.
        result = pdf.LoadFromFile(fileToProtect, "")

        ' A failed load with error code 404 counts as protected. Otherwise the library's
        ' encryption status is passed on, and hasPassword treats any nonzero status as protected.
        If result = 0 And pdf.LastErrorCode() = 404 Then
            retval = 1
        Else
            retval = pdf.EncryptionStatus()
        End If

        pdf = Nothing

    End Sub

    Public Function SetPDFPwd(ByVal fileName As String, ByVal removePass As String, ByVal setPass As String) As Boolean
        Dim retval As Boolean = False

        Dim startUpPath As String = Application.StartupPath()
        Dim pdf As New DebenuPDFLibraryDLL1011.PDFLibrary(startUpPath.TrimEnd("\"c) + "\QuickPDF10.dll")

        Dim unlockResult As Long = pdf.UnlockKey("YOUR_PDF_LIBRARY_LICENSE_KEY")
        ' cpFile is the working input for the library, and cpFile1 stays untouched as the backup
        ' used to rebuild the original when a step fails.
        Dim cpFile As String = System.IO.Path.GetTempFileName()
        Dim cpFile1 As String = System.IO.Path.GetTempFileName()


        FileCopy(fileName, cpFile)
        FileCopy(fileName, cpFile1)
        ' Deleting the original frees its path, so DecryptFile and EncryptFile write their output
        ' straight to fileName.
        Kill(fileName)

        ' A visible OldPass means the constructor found a password, so the file must be decrypted
        ' before a new password is applied.
        If OldPass.Visible Then
            ''first remove the old password
            If pdf.DecryptFile(cpFile, fileName, removePass) Then
                Try
                    Kill(cpFile)
                    Kill(cpFile1)
                Catch ex As Exception

                End Try

                ' With an empty new password, the decrypted file at fileName becomes the result,
                ' so the dialog removes the password.
                If setPass <> "" Then
                    Dim permFlags As Long
                    permFlags = pdf.EncodePermissions(1, 1, 1, 1, 1, 1, 1, 1)

                    Try
                        ' The decrypted output becomes the new input: it is copied back into
                        ' cpFile and fileName is freed again for EncryptFile.
                        FileCopy(fileName, cpFile)
                        Kill(fileName)
                    Catch ex As Exception

                    End Try
                    ' The same string is given as both passwords, and all eight permission flags
                    ' are encoded as 1.
                    If pdf.EncryptFile(cpFile, fileName, setPass, setPass, 2, CInt(permFlags)) Then
                        ''REMOVE THE TEMP FILE-CPFILE
                        Kill(cpFile)
                        retval = True
                    Else
                        MsgBox("An error occured during the PDF password set.  Error - " + pdf.LastErrorCode().ToString, MsgBoxStyle.Critical, "PDF Error")
                        ' The backup is gone by now: the decrypted copy takes the document's place.
                        Try
                            FileCopy(cpFile, fileName)
                            Kill(cpFile)
                        Catch ex As Exception

                        End Try
                    End If
                Else
                    retval = True
                End If
            Else
                ' Decryption failed. Any partial output and the working copy are deleted, and the
                ' original is rebuilt from the cpFile1 backup.
                MsgBox("An error occured during the PDF password reset.  Error - " + pdf.LastErrorCode().ToString, MsgBoxStyle.Critical, "PDF Error")
                Try
                    Kill(fileName)
                Catch ex As Exception

                End Try
                Try
                    Kill(cpFile)
                Catch ex As Exception

                End Try
                Try
                    FileCopy(cpFile1, fileName)
                    Kill(cpFile1)
                Catch ex As Exception

                End Try
            End If
        Else
            ''There is no password on the file
            If setPass <> "" Then
                Dim permFlags As Long
                permFlags = pdf.EncodePermissions(1, 1, 1, 1, 1, 1, 1, 1)

                ' cpFile still holds an unchanged copy of the original and is encrypted straight
                ' into the original path.
                If pdf.EncryptFile(cpFile, fileName, setPass, setPass, 2, CInt(permFlags)) Then
                    ''REMOVE THE TEMP FILE-CPFILE
                    Kill(cpFile)
                    Kill(cpFile1)
                    retval = True
                Else
                    MsgBox("An error occured during the PDF password set.  Error - " + pdf.LastErrorCode().ToString, MsgBoxStyle.Critical, "PDF Error")
                    Try
                        FileCopy(cpFile1, fileName)
                        Kill(cpFile1)
                    Catch ex As Exception

                    End Try
                End If

            Else
                ' A blank password on an unprotected file leaves nothing to do, so the original is
                ' restored from the backup and False keeps the dialog open.
                MsgBox("Passwords is blank.", MsgBoxStyle.Critical, "Missing Password")
                NewPass.Focus()
                Try
                    FileCopy(cpFile1, fileName)
                    Kill(cpFile1)
                Catch ex As Exception

                End Try
            End If

        End If
      

        Return retval
    End Function

#End Region

#Region "-Office app functions--"

    Public Function SetDOCPwd(ByVal fileName As String, ByVal removePass As String, ByVal setPass As String) As Boolean


        Dim cpFile As String = System.IO.Path.GetTempFileName()
        Dim cpFile1 As String = System.IO.Path.GetTempFileName()

        ' These copies run outside the Try, so a copy failure reaches the caller while the
        ' original is still in place.
        FileCopy(fileName, cpFile)
        FileCopy(fileName, cpFile1)
        Dim word As Word.Application = Nothing

        Try
            Kill(fileName)
            Dim appGuid As New Guid("000209FF-0000-0000-C000-000000000046")
            'Early binding for Word1997-2016
            word = New Word.Application() ' no COM activation by CLSID on Mono (it aborts): the interop class

            Dim objdoc As Word.Document = Nothing
            Try
                ' The copy opens read-only with removePass as its open password. As the probe
                ' relies on, an unprotected document opens anyway.
                objdoc = word.Documents.Open(cpFile, , True, , removePass)
            Catch ex As Exception
                ' Only error 5408 is handled here. Any other open failure leaves objdoc as
                ' Nothing, so the SaveAs below throws and the outer handler restores the backup.
                If Err.Number() = 5408 Then
                    MsgBox("Old password was incorrect.", MsgBoxStyle.Critical, "Bad Password")
                    FileCopy(cpFile, fileName)
                    Kill(cpFile)
                    Return False
                End If
            End Try

            ' The fourth positional argument of SaveAs is the open password, and saving to the
            ' original path recreates the document under the new password.
            objdoc.SaveAs(fileName, , , setPass)
            objdoc.Close()

            objdoc = Nothing
            word.Quit()
            ' Clearing the reference after Quit stops the Finally block from quitting Word a
            ' second time.
            word = Nothing
            Kill(cpFile)
            Kill(cpFile1)
            Return True
        Catch ex As Exception
            ' The cleanup removes any partial output, restores the original from the backup, and
            ' deletes both temporary files. Each step has its own Try so that one failure does not
            ' skip the rest.
            MsgBox("Error #: " + Err.Number.ToString() + vbCrLf + Err.Description)
            Try
                Kill(fileName)
            Catch et As Exception
            End Try
            Try
                FileCopy(cpFile1, fileName)
            Catch et As Exception
            End Try

            Try
                Kill(cpFile)
            Catch et As Exception
            End Try
            Try
                Kill(cpFile1)
            Catch et As Exception
            End Try

            Return False
        Finally
            If word IsNot Nothing Then word.Quit()
        End Try

    End Function


    Public Function SetXLSPwd(ByVal fileName As String, ByVal removePass As String, ByVal setPass As String) As Boolean


        Dim cpFile As String = System.IO.Path.GetTempFileName()
        Dim cpFile1 As String = System.IO.Path.GetTempFileName()
        Dim xls As Excel.Application = Nothing

        Try
            ' Unlike in SetDOCPwd, these copies run inside the Try, so their failures go to the
            ' cleanup handler.
            FileCopy(fileName, cpFile)
            FileCopy(fileName, cpFile1)

            Kill(fileName)
            Dim appGuid As New Guid("00024500-0000-0000-C000-000000000046")
            'Early binding for Excel1997-2016
            xls = New Excel.Application() ' no COM activation by CLSID on Mono (it aborts): the interop class

            Dim wb As Excel.Workbook = Nothing
            Try
                ' The fifth positional argument of Open is the open password, so the copy is read
                ' with the old password.
                wb = xls.Workbooks.Open(cpFile, , True, , removePass)
            Catch ex As Exception
                ' Error 1004 is read as a wrong old password. The original comes back from cpFile,
                ' and the Finally block still quits Excel after this early return.
                If Err.Number() = 1004 Then
                    MsgBox("Old password was incorrect.", MsgBoxStyle.Critical, "Bad Password")
                    FileCopy(cpFile, fileName)
                    Kill(cpFile)
                    Return False
                End If
            End Try

            ' The third positional argument of Workbook.SaveAs is the open password, so the
            ' workbook is rewritten at its original path with the new password.
            wb.SaveAs(fileName, , setPass)
            wb.Close()
            wb = Nothing

            Kill(cpFile)
            Kill(cpFile1)
            Return True
        Catch ex As Exception
            MsgBox("Error #: " + Err.Number.ToString() + vbCrLf + Err.Description)
            Try
                Kill(fileName)
            Catch et As Exception
            End Try
            Try
                Kill(cpFile)
            Catch et As Exception
            End Try
            Try
                FileCopy(cpFile1, fileName)
            Catch et As Exception
            End Try

            Try
                Kill(cpFile1)
            Catch et As Exception
            End Try

            Return False
        Finally
            ' Excel is quit only here, and this covers success, the early return and the error
            ' path.
            If xls IsNot Nothing Then xls.Quit()
        End Try

    End Function

#End Region

End Class
