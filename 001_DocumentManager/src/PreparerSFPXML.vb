' Keeps SFPPreparer records in memory, loaded from an encrypted SCODES.DAT in DDM.exeDir. Every
' add or remove rewrites the whole file. The constructor decrypts the file into memory with
' FileKey and decodes the bytes with the system default encoding. It then parses the XML and
' builds the list from Preparer elements. Add and remove both locate entries by name through
' LookupSFPPreparer before saving.
Imports System.IO
Imports System.Xml.Linq



Public Class PreparerSFPXML
    Dim sfpFile As String
    Dim filePath As String = "SCODES.DAT"
    ' The key SFP.exe (013 DDMPreparer.cs) reads SCODES.DAT with: both must use the same one.
    Public Const FileKey As String = "KEYPLACE"
    Dim xDoc As New XDocument
    Dim DDMPrepList As List(Of SFPPreparer)

    Public Sub New()
        ' With no file, the list starts empty and xDoc remains an empty document until the next
        ' save creates the file.
        If My.Computer.FileSystem.FileExists(Path.Combine(DDM.exeDir, filePath)) Then
            Dim SCodesFile As New FileStream(Path.Combine(DDM.exeDir, filePath), FileMode.Open)
            Dim ms As MemoryStream = New MemoryStream
            IMAPI2.Interop.FileEncryption.DecryptMemoryStream(SCodesFile, ms, FileKey)
            SCodesFile.Close()
            sfpFile = System.Text.Encoding.Default.GetString(ms.ToArray())
            ms.Dispose()
            Using xml As IO.StringReader = New IO.StringReader(sfpFile)
                xDoc = XDocument.Load(xml)
                xml.Dispose()
            End Using

            DDMPrepList = getDDMPreparerList()
        Else
            DDMPrepList = New List(Of SFPPreparer)

        End If
    End Sub


    Public Function getDDMPreparerList() As List(Of SFPPreparer)
        Dim spList As List(Of SFPPreparer) = New List(Of SFPPreparer)
        Try
            ' If any Preparer lacks one of the four attributes, .Value throws. The catch then
            ' leaves spList as the empty list, dropping every entry, not only the bad one.
            spList = (From xp In xDoc.Descendants("Preparer")
                      Select New SFPPreparer(xp.Attribute("name").Value, xp.Attribute("login").Value, xp.Attribute("pwd").Value, xp.Attribute("acctnum").Value)).ToList
        Catch ex As Exception
        End Try
        Return spList
    End Function

    ''' <summary>
    ''' Returns the first preparer whose name matches, or Nothing. With no return type declared, the
    ''' result is Object.
    ''' </summary>
    Public Function LookupSFPPreparer(ByVal prepName As String)
        Try
            Dim SFP As SFPPreparer = DDMPrepList.Find( _
        Function(n As SFPPreparer) _
            n.name = prepName _
            )
            Return SFP
        Catch endit As Exception
            MsgBox(endit.Message)
        End Try

    End Function

    Public Sub RemoveSFPPreparer(ByVal pName As String)
        Dim rSFPPrep As SFPPreparer = LookupSFPPreparer(pName)
        If rSFPPrep IsNot Nothing Then DDMPrepList.Remove(rSFPPrep)
        ' Saves even when no entry was removed.
        Call SaveSFPPrepList()


    End Sub


    Public Sub AddSFPPreparer(ByVal newPrep As SFPPreparer)
        ' An existing preparer with the same name is removed and the new one is appended. A
        ' replaced entry therefore moves to the end of the list and the file.
        Dim aSFPPrep As SFPPreparer = LookupSFPPreparer(newPrep.name)

        If aSFPPrep Is Nothing Then
            DDMPrepList.Add(newPrep)
        Else
            DDMPrepList.Remove(aSFPPrep)
            DDMPrepList.Add(newPrep)
        End If

        Call SaveSFPPrepList()

    End Sub

    Public Sub SaveSFPPrepList()
        Dim xml As XElement

        Dim PrepSFPList = From d In DDMPrepList
                          Select New XElement("Preparer", _
                                              New XAttribute("name", d.name), _
                                              New XAttribute("login", d.login), _
                                              New XAttribute("pwd", d.pwd), _
                                              New XAttribute("acctnum", d.acct))

        xml = New XElement("Preparers", PrepSFPList)

        ' Encodes with the same default encoding the constructor decodes with, so the round trip
        ' keeps the text as it was.
        Dim ms As New MemoryStream(System.Text.Encoding.Default.GetBytes(xml.ToString()))

        ' Receives the same path and FileKey that the constructor decrypts with.
        IMAPI2.Interop.FileEncryption.EncryptMemoryStream(ms, Path.Combine(DDM.exeDir, filePath), FileKey)

    End Sub
    
End Class
