' Keeps a list of preparer records (name, login, pwd) and stores it as an encrypted XML file.
' Lookup, add and remove work on DDMPrepList and match preparers by name. Every add or remove
' immediately rewrites the whole file. getDDMPreparerList reads a separate source, the Preparer
' elements of xDoc.
Imports Imapi2.Interop

Public Class PreparerSFPXML
    Private sfpFile As String
    Dim filePath As String
    Public Const FileKey As String = "<file-encryption-key>"
    Dim xDoc As XDocument
    Dim DDMPrepList As List(Of SFPPreparer)

    Public Function getDDMPreparerList() As List(Of SFPPreparer)
        Dim sfpList As New List(Of SFPPreparer)
        Try
            ' If any Preparer lacks one of the three attributes, the exception is swallowed and an
            ' empty list is returned instead of a partial one.
            sfpList = (From e In xDoc.Descendants("Preparer") Select New SFPPreparer(e.Attribute("name").Value, e.Attribute("login").Value, e.Attribute("pwd").Value)).ToList
        Catch ex As Exception
        End Try

        Return sfpList
    End Function

    Public Function LookupSFPPreparer(ByVal prepName As String)

        Dim sfpPrep As SFPPreparer
        Try
            ' Find does an exact, case-sensitive name match and returns the first hit or Nothing.
            ' Any exception is shown in a message box, and the function then returns Nothing.
            Dim PreparerList = DDMPrepList.Find(Function(n) n.name = prepName)

            sfpPrep = PreparerList
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return sfpPrep
    End Function
    Public Sub RemoveSFPPreparer(ByVal pName As String)
        Dim sfpPrep As SFPPreparer = LookupSFPPreparer(pName)
        If Not sfpPrep Is Nothing Then
            DDMPrepList.Remove(sfpPrep)
        End If
        SaveSFPPrepList()
    End Sub
    Public Sub AddSFPPreparer(ByVal newPrep As SFPPreparer)
        Dim sfpPrep As SFPPreparer = LookupSFPPreparer(newPrep.name)
        If sfpPrep Is Nothing Then
            DDMPrepList.Add(newPrep)
        Else
            ' Replacing removes the old entry and appends the new one, so an updated preparer
            ' moves to the end of the saved order.
            DDMPrepList.Remove(sfpPrep)
            DDMPrepList.Add(newPrep)
        End If
        SaveSFPPrepList()
    End Sub
    Public Sub SaveSFPPrepList()

        Dim XP As XElement = New XElement("Preparers", (From p As SFPPreparer In DDMPrepList Select New XElement("Preparer", New XAttribute("name", p.name), New XAttribute("login", p.login), New XAttribute("pwd", p.pwd))))
        ' The XML text is turned into bytes with the system's default ANSI code page.
        Dim MS As New IO.MemoryStream(System.Text.Encoding.Default.GetBytes(XP.ToString))
        ' TrimEnd makes sure exactly one backslash joins DDM.exeDir and filePath.
        Dim bRes As Boolean = IMAPI2.Interop.FileEncryption.EncryptMemoryStream(MS, DDM.exeDir.TrimEnd("\") & "\" & filePath, FileKey)

    End Sub

End Class
Public Class SFPPreparer
    Public Property name As String
    Public Property login As String
    Public Property pwd As String
    Public Sub New(ByVal paramName As String, ByVal paramLogin As String, ByVal paramPWD As String)
        name = paramName
        login = paramLogin
        pwd = paramPWD
    End Sub
    Public Sub New()
    End Sub
End Class
