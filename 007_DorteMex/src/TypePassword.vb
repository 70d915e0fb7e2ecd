' Sets, changes or removes the open password of a PDF, Word or Excel file from a small dialog. The
' constructor asks hasPassword whether the file is already protected and hides the old-password
' fields if it is not. SaveBTN_Click checks that both new-password boxes match, then hands the
' file to SetPDFPwd, SetDOCPwd or SetXLSPwd by its type. Each setter copies the file to temp
' files, deletes the original and writes the result back under the original name, and on failure
' tries to copy a saved version back. PDFs go through the QuickPDF library, while Word and Excel
' files go through an Office application started per call.
Imports Microsoft.Office.Interop

Public Class TypePassword

    ''' <summary>
    ''' Passed to UnlockKey at the start of each PDF library session, in both pdfHasPass and
    ''' SetPDFPwd.
    ''' </summary>
    Public Const LicenseKey As String = "QUICKPDF-LICENSE-KEY-PLACEHOLDER"

    ''' <summary>
    ''' Set once by the constructor and read by SaveBTN_Click to pick the file and the setter.
    ''' </summary>
    Private fileToProtect As String
    Private protectFileType As DortemexStatus.FileType

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        Me.Close()
    End Sub

    Private Sub SaveBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBTN.Click
        ' Only the two new-password boxes are compared here; the old password is checked later by
        ' the setter for the file type.
        If Me.NewPass.Text <> Me.NewPass2.Text Then
            MsgBox("Passwords do not match.", MsgBoxStyle.Critical, "Mismatch")
            Me.NewPass.Text = ""
            Me.OldPass.Text = ""
            Me.NewPass.Focus()
        Else
            ' Stays False for a type that no case matches, so the dialog then stays open.
            Dim retval As Boolean
            Select Case protectFileType
                Case DortemexStatus.FileType.PDF
                    retval = SetPDFPwd(Me.fileToProtect, Me.OldPass.Text, Me.NewPass.Text)
                Case DortemexStatus.FileType.DOC
                    retval = SetDOCPwd(Me.fileToProtect, Me.OldPass.Text, Me.NewPass.Text)
                Case DortemexStatus.FileType.XLS
                    retval = SetXLSPwd(Me.fileToProtect, Me.OldPass.Text, Me.NewPass.Text)
            End Select
            ' The form closes only on success; each setter has already shown its own message on
            ' failure, so the user can try again.
            If retval Then
                Me.Close()
            End If
        End If
    End Sub

    Public Sub New(ByVal fileName As String, ByVal type As DortemexStatus.FileType)
        InitializeComponent()
        fileToProtect = fileName
        protectFileType = type
        ' The visibility of OldPass is the state SetPDFPwd reads later to choose between
        ' decrypting first and encrypting directly.
        If Not hasPassword(fileToProtect, Me.protectFileType) Then
            OldPass.Visible = False
            OldPassLBL.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Each probe fills retval through ByRef: the Office probes set -1 for a protected file and 0
    ''' when the open succeeds, and the PDF probe sets 1 or the library's EncryptionStatus. An
    ''' unmatched type leaves retval at 0.
    ''' </summary>
    Public Shared Function hasPassword(ByVal fileToProtect As String, ByVal filesType As DortemexStatus.FileType) As Boolean
        Dim retval As Integer
        Select Case filesType
            Case DortemexStatus.FileType.PDF
                pdfHasPass(fileToProtect, retval)
            Case DortemexStatus.FileType.DOC
                docHasPass(fileToProtect, retval)
            Case DortemexStatus.FileType.XLS
                xlsHasPass(fileToProtect, retval)
        End Select
        ' Any nonzero value converts to True, so -1, 1 or a nonzero status all mean protected, and
        ' 0 means not.
        Return CType(retval, Boolean)
    End Function

    Private Shared Sub xlsHasPass(ByVal fileToProtect As String, ByRef retval As Integer)
        Dim xlsApp As Excel.Application = Nothing
        Try
            xlsApp = New Excel.Application
            Dim xlsWkBk As Excel.Workbook
            ' The workbook is opened read-only with a fixed password string, and an open that
            ' succeeds counts as unprotected.
            xlsWkBk = xlsApp.Workbooks.Open(fileToProtect, Type.Missing, True, Type.Missing, "$*(Nopass", Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing)
            xlsWkBk.Close()
            retval = 0
        Catch ex As Exception
            ' Only error 1004 marks the file as protected; any other exception leaves retval as
            ' hasPassword started it, at 0.
            If Err.Number = 1004 Then
                retval = -1
            End If
        Finally
            ' Quit runs in Finally so the Excel instance is closed whether the probe succeeded or
            ' threw.
            If xlsApp IsNot Nothing Then xlsApp.Quit()
        End Try
    End Sub

    Private Shared Sub docHasPass(ByVal fileToProtect As String, ByRef retval As Integer)
        Dim wordApp As Word.Application = Nothing
        Try
            wordApp = New Word.Application
            Dim wdDoc As Word.Document
            wdDoc = wordApp.Documents.Open(fileToProtect, Type.Missing, True, Type.Missing, "$*(Nopass", Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing)
            wdDoc.Close(Type.Missing, Type.Missing, Type.Missing)
            retval = 0
        Catch ex As Exception
            ' Only error 5408 marks the document as protected; other exceptions leave retval at 0.
            If Err.Number = 5408 Then
                retval = -1
            End If
        Finally
            If wordApp IsNot Nothing Then wordApp.Quit()
        End Try
    End Sub

    Private Shared Sub pdfHasPass(ByVal fileToProtect As String, ByRef retval As Integer)
        Dim pdfComp As New DebenuPDFLibraryDLL1011.PDFLibrary(Application.StartupPath.TrimEnd("\") & "\QuickPDF10.dll")
        Dim ret As Long
        ret = pdfComp.UnlockKey(LicenseKey)
        ' The file is loaded with an empty password: a failed load whose last error is 404 gives
        ' 1, and otherwise the library's EncryptionStatus is passed through as it is.
        ret = pdfComp.LoadFromFile(fileToProtect, "")
        If ret = 0 And pdfComp.LastErrorCode = 404 Then
            retval = 1
        Else
            retval = pdfComp.EncryptionStatus
        End If
        pdfComp = Nothing
    End Sub


    Public Function SetPDFPwd(ByVal fileName As String, ByVal removePass As String, ByVal setPass As String) As Boolean
        Dim retval As Boolean = False

        Dim pdfComp As New DebenuPDFLibraryDLL1011.PDFLibrary(Application.StartupPath.TrimEnd("\") & "\QuickPDF10.dll")

        Dim ret As Long
        ret = pdfComp.UnlockKey(LicenseKey)

        ' tempEncr is the working copy given to the library, and _tempEncr is a backup kept until
        ' the outcome is known. The original is deleted so the library can write its output under
        ' the original name.
        Dim tempEncr As String = System.IO.Path.GetTempFileName
        Dim _tempEncr As String = System.IO.Path.GetTempFileName
        FileSystem.FileCopy(fileName, tempEncr)
        FileSystem.FileCopy(fileName, _tempEncr)
        FileSystem.Kill(fileName)

        ' OldPass is visible only when the constructor found a password on the file.
        If Me.OldPass.Visible Then
            ' A nonzero return from DecryptFile means success: the decrypted file now sits at
            ' fileName, and both temp copies are removed.
            If pdfComp.DecryptFile(tempEncr, fileName, removePass) <> 0 Then
                FileSystem.Kill(tempEncr)
                FileSystem.Kill(_tempEncr)
                ' A blank new password ends here with the file left decrypted and True returned,
                ' so on this branch a blank password removes protection.
                If setPass <> "" Then
                    Dim permissions As Long
                    permissions = pdfComp.EncodePermissions(True, True, True, True, True, True, True, True)
                    ' The decrypted file moves into tempEncr to serve as the encryption source,
                    ' which frees fileName for the output.
                    FileSystem.FileCopy(fileName, tempEncr)
                    FileSystem.Kill(fileName)
                    ' setPass is given as both passwords, and every permission is granted.
                    If pdfComp.EncryptFile(tempEncr, fileName, setPass, setPass, 2, permissions) Then
                        FileSystem.Kill(tempEncr)
                        retval = True
                    Else
                        MsgBox("An error occured during the PDF password set.  Error - " & pdfComp.LastErrorCode.ToString, MsgBoxStyle.Critical, "PDF Error")
                        ' The backup is gone by now: the decrypted copy takes the document's place.
                        FileSystem.FileCopy(tempEncr, fileName)
                        FileSystem.Kill(tempEncr)
                    End If
                Else
                    retval = True
                End If
            Else
                MsgBox("An error occured during the PDF password reset.  Error - " & pdfComp.LastErrorCode.ToString, MsgBoxStyle.Critical, "PDF Error")
                ' Restores the original from the untouched backup after a failed decryption, which
                ' may have written no output to remove.
                If My.Computer.FileSystem.FileExists(fileName) Then FileSystem.Kill(fileName)
                FileSystem.Kill(tempEncr)
                ' For example, a wrong old password makes DecryptFile return 0, so the backup is
                ' copied back and False keeps the dialog open.
                FileSystem.FileCopy(_tempEncr, fileName)
                FileSystem.Kill(_tempEncr)
            End If
        Else
            ' No decryption is needed, so the backup is dropped and tempEncr alone holds the
            ' unprotected original.
            FileSystem.Kill(_tempEncr)
            If setPass <> "" Then
                Dim permissions As Long
                permissions = pdfComp.EncodePermissions(True, True, True, True, True, True, True, True)
                If pdfComp.EncryptFile(tempEncr, fileName, setPass, setPass, 2, permissions) Then
                    FileSystem.Kill(tempEncr)
                    retval = True
                Else
                    MsgBox("An error occured during the PDF password set.  Error - " & pdfComp.LastErrorCode.ToString, MsgBoxStyle.Critical, "PDF Error")
                    ' The original copy is put back.
                    FileSystem.FileCopy(tempEncr, fileName)
                    FileSystem.Kill(tempEncr)
                End If
            Else
                ' Unlike the protected branch, a blank password is rejected here: the original
                ' comes back from tempEncr and False keeps the dialog open.
                FileSystem.FileCopy(tempEncr, fileName)
                FileSystem.Kill(tempEncr)
                MsgBox("Passwords is blank.", MsgBoxStyle.Critical, "Missing Password")
                Me.NewPass.Focus()
            End If

        End If
        Return retval
    End Function

    Public Function SetDOCPwd(ByVal fileName As String, ByVal removePass As String, ByVal setPass As String) As Boolean
        ' This uses the same copy scheme as SetPDFPwd: Word opens tempEncr, and _tempEncr is the
        ' backup that the outer Catch restores from.
        Dim tempEncr As String = System.IO.Path.GetTempFileName
        Dim _tempEncr As String = System.IO.Path.GetTempFileName
        FileSystem.FileCopy(fileName, tempEncr)
        FileSystem.FileCopy(fileName, _tempEncr)

        Dim wordApplication As Word.Application = Nothing
        Dim thisDoc As Word.Document
        Try
            FileSystem.Kill(fileName)
            wordApplication = New Word.Application
            'Open the document with the old password; if the password is wrong,
            '  Word raises an error that we catch below
            Try
                ' The working copy is opened read-only with the old password as the fifth
                ' argument; the SaveAs below writes a new file rather than saving over it.
                thisDoc = wordApplication.Documents.Open(tempEncr, Type.Missing, True, Type.Missing, removePass)
            Catch ex As Exception
                ' Only error 5408 is handled here, by restoring from tempEncr; any later failure
                ' is left to the outer Catch.
                If Err.Number = 5408 Then
                    MsgBox("Old password was incorrect.", MsgBoxStyle.Critical, "Bad Password")
                    FileSystem.FileCopy(tempEncr, fileName)
                    FileSystem.Kill(tempEncr)
                    Return False
                End If
            End Try

            'Save the document under its original name with the new password
            thisDoc.SaveAs(fileName, Type.Missing, Type.Missing, setPass)
            thisDoc.Close()
            thisDoc = Nothing
            wordApplication.Quit()
            ' The reference is cleared after Quit so that the Finally block does not quit Word a
            ' second time.
            wordApplication = Nothing
            FileSystem.Kill(tempEncr)
            FileSystem.Kill(_tempEncr)
            Return True
        Catch ex As Exception
            ' Each cleanup step sits in its own Try so that one failing step does not stop the
            ' rest, and fileName is rebuilt from the _tempEncr backup.
            MsgBox("Error #: " & Err.Number & vbCrLf & Err.Description)
            Try
                FileSystem.Kill(fileName)
            Catch
            End Try
            Try
                FileSystem.FileCopy(_tempEncr, fileName)
            Catch
            End Try
            Try
                FileSystem.Kill(tempEncr)
            Catch
            End Try
            Try
                FileSystem.Kill(_tempEncr)
            Catch
            End Try
            Return False
        Finally
            ' Reached on every exit path, including the early Return after a bad password.
            If wordApplication IsNot Nothing Then wordApplication.Quit()
        End Try

    End Function

    Public Function SetXLSPwd(ByVal fileName As String, ByVal removePass As String, ByVal setPass As String) As Boolean
        Dim tempEncr, _tempEncr As String

        tempEncr = System.IO.Path.GetTempFileName
        _tempEncr = System.IO.Path.GetTempFileName
        Dim xlsApp As Excel.Application = Nothing

        Try

            ' The copies are made inside the Try, so a failure to copy or delete is reported and
            ' cleaned up by the outer Catch.
            FileSystem.FileCopy(fileName, tempEncr)
            FileSystem.FileCopy(fileName, _tempEncr)
            FileSystem.Kill(fileName)

            xlsApp = New Excel.Application
            Dim xlsWkBk As Excel.Workbook
            Try
                ' The workbook is opened read-only with the old password; on error 1004 the
                ' original is restored from tempEncr and False is returned.
                xlsWkBk = xlsApp.Workbooks.Open(tempEncr, Type.Missing, True, Type.Missing, removePass)
            Catch ex As Exception
                If Err.Number = 1004 Then
                    MsgBox("Old password was incorrect.", MsgBoxStyle.Critical, "Bad Password")
                    FileSystem.FileCopy(tempEncr, fileName)
                    FileSystem.Kill(tempEncr)
                    Return False
                End If
            End Try
            ' The workbook is saved under the original name with setPass as its open password, and
            ' xlNoChange keeps the access mode as it is.
            xlsWkBk.SaveAs(Filename:=fileName, Password:=setPass, AccessMode:=Excel.XlSaveAsAccessMode.xlNoChange)
            xlsWkBk.Close()
            xlsWkBk = Nothing
            FileSystem.Kill(tempEncr)
            FileSystem.Kill(_tempEncr)
            Return True
        Catch ex As Exception
            ' The cleanup steps are guarded one by one, and fileName is rebuilt from the _tempEncr
            ' backup.
            MsgBox("Error #: " & Err.Number & vbCrLf & Err.Description)
            Try
                FileSystem.Kill(fileName)
            Catch
            End Try
            Try
                FileSystem.Kill(tempEncr)
            Catch
            End Try
            Try
                FileSystem.FileCopy(_tempEncr, fileName)
            Catch
            End Try
            Try
                FileSystem.Kill(_tempEncr)
            Catch
            End Try
            Return False
        Finally
            ' xlsApp is never cleared, so this Quit closes Excel after success as well as after
            ' failure.
            If xlsApp IsNot Nothing Then xlsApp.Quit()
        End Try
    End Function

End Class
