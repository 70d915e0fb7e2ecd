Imports Microsoft.Win32
Imports System.Environment
Imports System.IO
Imports Ionic.Zip
Imports DorteMex.DorteMex
Imports System.ComponentModel
Imports System.ServiceModel
Imports System.Xml

Public Class GWDownload

    Public Delegate Function UpdateDelegate() As Object
    ''' <summary>
    ''' Matches the signature of setTargetDIR so the worker thread can run it on the form's thread
    ''' through Invoke.
    ''' </summary>
    Public Delegate Function getPathDel(encSSN As String) As String

    ''' <summary>
    ''' The login and pw fields hold the credentials from the constructor, which are set on each
    ''' download client the worker creates.
    ''' </summary>
    Dim login As String
    Dim pw As String
    ''' <summary>
    ''' Holds the caller's checked rows until the form loads. After that it holds this form's own
    ''' list rows, so the worker reads columns in this form's layout.
    ''' </summary>
    Dim checkedlvi() As ListViewItem
    ''' <summary>
    ''' Starts as an empty array, so GetUpperBound(0) is -1 and the first growth makes it one
    ''' element long. Each successful job appends an entry of the form "rowText|tokensUsed".
    ''' </summary>
    Public downloaded() As String = {}


    Private Declare Function EDMMGR Lib "..\FT\EDMMGR.DLL" Alias _
    "EDMMGR" (ByVal idNum As String) _
    As String

    ''' <summary>
    ''' Only stores the rows and the credentials. Nothing starts here, because the list and the
    ''' worker are set up in the Load handler.
    ''' </summary>
    Public Sub New(ByVal checked As ListViewItem(), ByVal username As String, ByVal password As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        checkedlvi = checked
        login = username
        pw = password

    End Sub

    ''' <summary>
    ''' Set on the UI thread by setTargetDIR and read right after by the worker. The worker clears
    ''' it once it has copied it, so a job whose client folder is not found does not reuse the
    ''' previous job's folder.
    ''' </summary>
    Dim gTargetdir As String


    ''' <summary>
    ''' Stores the folder found for the encoded ID in gTargetdir. The caller reads that field rather
    ''' than a return value.
    ''' </summary>
    Function setTargetDIR(encSSN As String) As String
        gTargetdir = DortemexStatus.getPathFromSSN(encSSN)
    End Function


    ''' <summary>
    ''' Runs on the worker thread and handles the jobs one by one. For each job it fetches the
    ''' result, picks a folder, unzips the result, and copies any XML or trade sheet into the import
    ''' folder. It then reports progress. A failed job shows a message and the loop goes on to the
    ''' next job.
    ''' </summary>
    Private Sub DownloadGWJobs(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        ' A single client with the stored user name and password serves every job in this run.
        Dim GWClient As DorteMex.PrimaryServicesClient = New DorteMex.PrimaryServicesClient
        GWClient.ClientCredentials.UserName.UserName() = login 'User
        GWClient.ClientCredentials.UserName.Password() = pw 'Pwd

        ' Counts the jobs handled so far. It is also the row index used in the "200 + i" progress
        ' code, which only works because the rows keep the order of DownloadJobsLVW.
        Dim i As Integer = 0
        Dim folderPath As String

        For Each job In checkedlvi
            If BackgroundWorker1.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If
            Dim GWJob As New DorteMex.job
            ' The service only needs the job ID, which is taken from the first column of the row.
            GWJob.id = job.SubItems(0).Text

            Dim dlr As downloadResult = New downloadResult
            dlr.job = GWJob

            Try

                Dim gwr As downloadResultRsp = GWClient.downloadResult(GWJob)
                If gwr.error Then
                    MsgBox("Error code: " + gwr.errorCode.ToString() + " Error Summary: " + gwr.errorSummary.ToString() + " Error Detail: " + gwr.errorDetails.ToString())
                Else
                    Dim clientId As String = gwr.completedJob.clientId
                    ' Keeps only the part before the first space. InStr is 1-based, so for "AB12
                    ' Doe" it gives 5 and Substring(0, 5) is "AB12 ". Trim then leaves "AB12".
                    If InStr(clientId, " ") > 0 Then
                        clientId = clientId.Substring(0, InStr(clientId, " "))
                    End If
                    clientId = clientId.Trim
                    ' A cancelled window is closed by now, and Invoke would fail on it.
                    If BackgroundWorker1.CancellationPending Then
                        e.Cancel = True
                        Exit Sub
                    End If
                    ' Invoke blocks until setTargetDIR has run on the UI thread, so gTargetdir is
                    ' filled in when the next line reads it.
                    Invoke(New getPathDel(AddressOf setTargetDIR), clientId)
                    If gTargetdir <> "" Then
                        gTargetdir = Path.Combine(gTargetdir, "DorteMex")
                    End If

                    ' Takes a local copy and clears the shared field. When no client folder was
                    ' found, the path from the row's fourth column is used, without its trailing
                    ' separator.
                    Dim target_dir As String = gTargetdir
                    gTargetdir = ""
                    If target_dir = "" Then
                        'couldn't find the client folder, just get the 
                        'target dir from the job's path
                        target_dir = job.SubItems(3).Text.TrimEnd(Path.DirectorySeparatorChar)
                    End If
                    ' Builds the path one segment at a time and creates folders only from the
                    ' fifth segment on. For "C:\A\B\C\D\E" the first call is MkDir("C:\A\B\C\D").
                    ' An error on a folder that already exists is ignored.
                    If Not My.Computer.FileSystem.DirectoryExists(target_dir) Then
                        Dim j As Long = 0
                        For Each subdir As String In target_dir.Split(Path.DirectorySeparatorChar)
                            folderPath = folderPath & subdir & Path.DirectorySeparatorChar
                            If j > 3 Then
                                Try
                                    MkDir(folderPath.TrimEnd(Path.DirectorySeparatorChar))
                                Catch ex As Exception
                                    'directory already there.
                                End Try
                            End If
                            j += 1
                        Next
                        folderPath = ""
                    End If

                    ' The downloaded bytes are written as a zip file in the target folder. The
                    ' file is deleted again near the end of the job.
                    Dim gwr_doc As String = Path.Combine(target_dir, "gwreturn.zip")
                    File.WriteAllBytes(gwr_doc, gwr.completedJob.document) 'copy out downloaded binary data (zip file)

                    Dim xmlFile As String = ""
                    Dim xlsFile As String = ""
                    Dim pdfFile As String = ""
                    Dim xlsFileDiag As String = ""

                    'Extract zipped job results
                    Using zip As ZipFile = ZipFile.Read(gwr_doc)
                        ' An entry that is skipped is not extracted and cannot become one of the
                        ' result files. When several entries match the same kind, the last one in
                        ' the zip wins.
                        For Each e1 As ZipEntry In zip
                            ' Entries that would resolve outside target_dir, for example
                            ' "..\x.txt", are never written.
                            If Not IsInsideFolder(target_dir, e1.FileName) Then
                                Continue For
                            End If
                            e1.Extract(target_dir, ExtractExistingFileAction.OverwriteSilently)
                            If Path.GetExtension(e1.FileName).ToUpper() = ".XML" Then
                                xmlFile = e1.FileName
                            End If
                            If e1.FileName.ToUpper.EndsWith("TRADESHEET.XLS") Then
                                xlsFile = e1.FileName
                            End If
                            If e1.FileName.ToUpper.EndsWith("DIAGNOSTICS.XLS") Then
                                xlsFileDiag = e1.FileName
                            End If
                            If Path.GetExtension(e1.FileName).ToUpper() = ".PDF" Then
                                pdfFile = e1.FileName
                            End If
                        Next
                    End Using


                    ' Turns the data path into the import folder by replacing every "\DT" segment
                    ' text with "\IMPORT". For example "C:\P\DT\" is trimmed and becomes
                    ' "C:\P\IMPORT".
                    Dim datPath As String = DortemexStatus.dataPath.TrimEnd(Path.DirectorySeparatorChar).Replace(Path.DirectorySeparatorChar & "DT", Path.DirectorySeparatorChar & "IMPORT")
                    If xmlFile <> "" Then
                        'GW returned xml return (1040)
                        Dim acctSSN As String = decryptSSN(clientId)
                        ' The client ID is decoded and, with dashes removed, encoded again. The
                        ' result is used as the file name prefix in the import folder. Copy errors
                        ' are ignored.
                        If acctSSN <> "" Then
                            Try
                                acctSSN = acctSSN.Replace("-", "")
                                acctSSN = encryptSSN(acctSSN)
                                If Not My.Computer.FileSystem.DirectoryExists(datPath) Then
                                    MkDir(datPath)
                                End If
                                FileCopy(Path.Combine(target_dir, xmlFile), Path.Combine(datPath, acctSSN & "-2014.xml"))
                                If xlsFile <> "" Then
                                    FileCopy(Path.Combine(target_dir, xlsFile), Path.Combine(datPath, acctSSN & "-2014.xls"))
                                End If
                            Catch ex As Exception
                                'file is already there 
                            End Try
                        End If
                    ElseIf xlsFile <> "" Then
                        'GW returned xls return
                        createCSV(Path.Combine(target_dir, xlsFile), Path.Combine(target_dir, xlsFile.Replace(".xls", ".csv")))
                        ' "ERROR" skips the copy entirely. An empty value leads to up to three
                        ' prompts for the number.
                        Dim tsSSN As String = decryptSSN(clientId)
                        If tsSSN <> "ERROR" Then
                            If tsSSN = "" Then
                                'couldn't find SSN in GW client IDfield
                                Dim gotSSN As Boolean = False
                                ' An empty answer stops asking. A 9-character numeric answer is
                                ' encoded and accepted. Anything else, such as "12345678", shows
                                ' an error and asks again, until the third try.
                                For k = 1 To 3
                                    tsSSN = InputBox("No SSN found in trades document.  In order for the Contoso Tax Software to automatically import the trades, please enter the SSN for " & job.SubItems(1).Text & ".  If an SSN is not entered you can import the trades data by going to Import>DorteMex Trades from the Data Entry screen for this return.", "No SSN Found")
                                    If tsSSN = "" Then
                                        Exit For
                                    ElseIf tsSSN.Length = 9 And IsNumeric(tsSSN) Then
                                        tsSSN = encryptSSN(tsSSN)
                                        gotSSN = True
                                        Exit For
                                    Else
                                        MsgBox("Invalid SSN.", vbCritical, "Invalid SSN")
                                    End If
                                Next
                                ' After three bad answers the value is cleared, so no copy is
                                ' made.
                                If Not gotSSN Then
                                    tsSSN = ""
                                End If
                            Else
                                tsSSN = encryptSSN(tsSSN)
                            End If
                            ' Copies the trade sheet to the import folder, named by the encoded
                            ' number. Any failure is ignored.
                            If tsSSN <> "" Then
                                Try
                                    If Not My.Computer.FileSystem.DirectoryExists(datPath) Then
                                        MkDir(datPath)
                                    End If
                                    FileCopy(Path.Combine(target_dir, xlsFile), Path.Combine(datPath, tsSSN & "-2014.xls"))
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    End If
                    'Show file if returned:
                    If xlsFileDiag <> "" Then
                        ' Mono starts no document itself; on Linux the desktop's opener (xdg-open) does.
                        If Path.DirectorySeparatorChar = "/"c Then
                            System.Diagnostics.Process.Start("xdg-open", """" & Path.Combine(target_dir, xlsFileDiag) & """")
                        Else
                            System.Diagnostics.Process.Start(Path.Combine(target_dir, xlsFileDiag))
                        End If
                    End If
                    ' Both deletions are in one Try. If the first one fails, the second one is not
                    ' attempted.
                    Try
                        Kill(gwr_doc)
                        Kill(gwr_doc.Replace("gwreturn.zip", "gwtosend.zip"))
                    Catch ex As Exception
                        'couldn't find the file
                    End Try
                    ' Any code of 200 or more tells ProgressChanged to mark row i as downloaded.
                    BackgroundWorker1.ReportProgress(200 + i)
                    ' Grows the array by one element and fills in the new last slot.
                    ReDim Preserve downloaded(downloaded.GetUpperBound(0) + 1)
                    downloaded(downloaded.GetUpperBound(0)) = job.Text & "|" & gwr.completedJob.tokensUsed.ToString

                End If

            Catch exf As ProtocolException
                ' The job stays unmarked, and the loop still counts it below, so overall progress
                ' keeps advancing.
                MsgBox("Error downloading job (possibly because MTOM is not supported by this client yet))")
            Catch ex As Exception
                MsgBox("Error downloading job : " & ex.Message & " " & ex.StackTrace)
            End Try

            i += 1
            ' VB's "/" divides as floating point, and assigning to an Integer rounds the result.
            ' For example, 1 of 3 jobs gives 33.33, which becomes 33.
            Dim pct As Integer = ((i * 100) / DownloadJobsLVW.Items.Count)
            BackgroundWorker1.ReportProgress(pct)
        Next

    End Sub

    ''' <summary>
    ''' Copies each checked row's ID, column 1 and column 7 into this form's list, with the status
    ''' "Initiated...". It then points checkedlvi at the new rows. This has to happen before
    ''' RunWorkerAsync, because the worker reads column 3 and indexes rows by position.
    ''' </summary>
    Private Sub GWDownload_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        For Each ch As ListViewItem In checkedlvi
            Dim cl As New ListViewItem
            cl.Text = ch.SubItems(0).Text
            cl.SubItems.Add(ch.SubItems(1).Text)
            cl.SubItems.Add("Initiated...")
            cl.SubItems.Add(ch.SubItems(7).Text)
            DownloadJobsLVW.Items.Add(cl)
        Next
        ReDim checkedlvi(DownloadJobsLVW.Items.Count - 1)
        Dim j As Long = 0
        For Each lvi As ListViewItem In DownloadJobsLVW.Items
            checkedlvi(j) = lvi
            j += 1
        Next
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Decodes the progress value. 0 to 100 sets the bar, 101 passes UserState to setTargetDIR, and
    ''' 200 or more marks row value minus 200 as downloaded.
    ''' </summary>
    Private Sub backgroundWorker1_ProgressChanged(sender As System.Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        If e.ProgressPercentage < 101 Then
            TotalPB.Value = e.ProgressPercentage
        ElseIf e.ProgressPercentage = 101 Then
            setTargetDIR(e.UserState.ToString())
        Else

            DownloadJobsLVW.Items(e.ProgressPercentage - 200).SubItems(2).Text = "Downloaded"
        End If
    End Sub

    ''' <summary>
    ''' Only a normal finish fills the bar and relabels the button. A cancel or an error leaves the
    ''' form as it is.
    ''' </summary>
    Private Sub backgroundWorker1_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If e.Cancelled Then

        ElseIf e.Error IsNot Nothing Then

        Else
            TotalPB.Value = TotalPB.Maximum
            DownloadLBL.Text = "Download Complete"
            CancelBTN.Text = "&Close"
        End If
    End Sub

    ''' <summary>
    ''' Reads column 28 of the "Trades" sheet from row 2 down to the first blank cell. It looks for
    ''' a 9-digit value whose last four digits match the four characters after " (" in the folder
    ''' name. Any failure quits Excel and returns "ERROR".
    ''' </summary>
    Private Function readXLS(ByVal xlsFile As String, ByVal clientFolder As String) As String
        'Read xls
        'http://support.microsoft.com/kb/306022

        Dim ExcelApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Try

            'open spreadsheet
            ExcelApp = New Microsoft.Office.Interop.Excel.Application
            Dim xlsDoc As Microsoft.Office.Interop.Excel.Workbook = ExcelApp.Workbooks.Open(xlsFile)
            Dim sheet As Microsoft.Office.Interop.Excel.Worksheet = DirectCast(xlsDoc.Worksheets("Trades"), Microsoft.Office.Interop.Excel.Worksheet)
            Dim returnSS As String = ""
            Dim testSSN As String = ""
            Dim currentRow As Long = 2
            ' The folder name needs a "(" followed by at least four more characters. For "Doe, J
            ' (1234)", "(" is at index 7, so 13 - 7 = 6, and ssnPart is "1234".
            If clientFolder.IndexOf("(") > 0 And clientFolder.Length - clientFolder.IndexOf("(") > 4 Then
                Dim ssnPart As String = clientFolder.Substring(clientFolder.IndexOf(" (") + 2, 4)
                testSSN = sheet.Cells(currentRow, 28).value
                While testSSN <> ""
                    testSSN = testSSN.Replace("-", "")
                    If testSSN.EndsWith(ssnPart) Then
                        If testSSN.Length = 9 And IsNumeric(testSSN) Then
                            returnSS = testSSN
                            Exit While
                        End If
                    End If
                    currentRow += 1
                    testSSN = sheet.Cells(currentRow, 28).value
                End While
            End If
            xlsDoc.Close()
            ExcelApp.Quit()
            releaseObject(sheet)
            releaseObject(xlsDoc)
            releaseObject(ExcelApp)
            ' After an Exit While, this holds the matched value without dashes. If the scan
            ' reaches the blank cell that ends the loop, nothing matched.
            Return testSSN
        Catch
            If ExcelApp IsNot Nothing Then ExcelApp.Quit()
            Return "ERROR"
        End Try
    End Function

    ''' <summary>
    ''' Resolves both paths fully. The entry must lie under the base folder plus a separator,
    ''' compared without regard to case. A path that cannot be resolved counts as outside.
    ''' </summary>
    Private Shared Function IsInsideFolder(ByVal baseDir As String, ByVal entryName As String) As Boolean
        Try
            Dim basePath As String = Path.GetFullPath(baseDir).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim fullPath As String = Path.GetFullPath(Path.Combine(baseDir, entryName))
            Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Releases the COM reference and forces a garbage collection. A failed release is ignored.
    ''' </summary>
    Private Sub releaseObject(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Searches every "field" element for one whose dataType is "Social Security Number". Its data,
    ''' with dashes removed, must be 9 digits ending in the four characters after " (" in the folder
    ''' name. The first match is returned with its dashes. Otherwise the result is empty.
    ''' </summary>
    Private Function readXML(ByVal xmlFile As String, ByVal clientFolder As String) As String

        Dim xmlDoc As XmlDocument = New XmlDocument()
        Dim returnSSN As String = ""
        If clientFolder.IndexOf("(") > 0 And clientFolder.Length - clientFolder.IndexOf("(") > 4 Then
            Dim ssnPart As String = clientFolder.Substring(clientFolder.IndexOf(" (") + 2, 4)
            xmlDoc.Load(xmlFile)
            Dim xmlElemList As XmlNodeList = xmlDoc.SelectNodes("//field")
            For Each elm As XmlNode In xmlElemList
                If elm.SelectSingleNode("dataType").InnerText = "Social Security Number" Then
                    Dim testSSN As String = elm.SelectSingleNode("data").InnerText.Replace("-", "")
                    If testSSN.EndsWith(ssnPart) Then
                        If testSSN.Length = 9 And IsNumeric(testSSN) Then
                            returnSSN = elm.SelectSingleNode("data").InnerText
                            Return returnSSN
                        End If
                    End If
                End If
            Next
        End If
        Return returnSSN
    End Function

    ''' <summary>
    ''' Adds 235, writes the sum as hex padded to 8 digits, and reverses the digits. For example
    ''' "000000001" gives 236, which is "000000EC", which becomes "CE000000".
    ''' </summary>
    Public Shared Function encryptSSN(ssn As String) As String
        'ssn without dashes
        Dim l As Long = Val(ssn) + 235
        Dim hexStr As String = Hex(l)
        hexStr = hexStr.PadLeft(8, "0")
        Dim charr = hexStr.ToCharArray
        Array.Reverse(charr)
        Dim encSSN = New String(charr)
        Return encSSN
    End Function

    Private Sub CancelBTN_Click(sender As System.Object, e As System.EventArgs) Handles CancelBTN.Click
        ' The worker checks CancellationPending between jobs and before it saves a job's result.
        BackgroundWorker1.CancelAsync()
    End Sub

    ''' <summary>
    ''' Reverses encryptSSN: it reverses the characters, reads them as hex, subtracts 235 and pads
    ''' the result to 9 digits. For example "CE000000" becomes "000000EC", which is 236, which gives
    ''' "000000001".
    ''' </summary>
    Public Shared Function decryptSSN(encSSN As String) As String
        'ssn without dashes
        Dim charr = encSSN.ToCharArray
        Array.Reverse(charr)
        Dim hexStr = New String(charr)
        Dim returnSSN As String = (Val("&H" & hexStr) - 235).ToString("000000000")
        Return returnSSN
    End Function

    Private Sub createCSV(xlsIn As String, csvOut As String)

        ' The first sheet, every row (no header row), every cell as text in quotes. ExcelDataReader
        ' reads the sheet here, where the Jet OLE DB provider is not to be had.
        Dim excelReader As ExcelDataReader.IExcelDataReader = Nothing
        Try
            excelReader = ExcelDataReader.ExcelReaderFactory.CreateReader(File.OpenRead(xlsIn))
            Using sw As New IO.StreamWriter(csvOut)
                While excelReader.Read()
                    For col As Integer = 0 To excelReader.FieldCount - 1
                        If col > 0 Then sw.Write(",")
                        ' Empty cells are written as "" so each row keeps FieldCount columns.
                        Dim value As String = If(excelReader.GetValue(col), "").ToString()
                        sw.Write("""" & value & """")
                    Next
                    sw.WriteLine()
                End While
            End Using
        Catch ex As Exception
            MsgBox("An error occurd: " & ex.Message)
        Finally
            If excelReader IsNot Nothing Then excelReader.Close()
        End Try
    End Sub

End Class
