Imports Google.Apis.Gmail.v1
Imports System.IO
Imports Google.Apis.Gmail.v1.Data
Imports Google.Apis.Auth
Imports Google.Apis.Util
Imports System.Security
Imports System.Security.Cryptography
Imports System.ServiceModel
Imports Google.Apis.Auth.OAuth2.Flows
Imports Google.Apis.Auth.OAuth2
Imports System.ComponentModel
Imports Ionic.Zip

''' <summary>
''' Form that downloads each selected job from the web service on a background worker, unpacks the
''' returned zip into the job's folder, copies the data file to a shared folder named by an encoded
''' SSN, and lists each job's download status.
''' </summary>
Public Class GWDownload
    ''' <summary>
    ''' The user name and password from the constructor, later set as the service client's user-name
    ''' credentials for every download call.
    ''' </summary>
    Dim login As String
    Dim pw As String

    ''' <summary>
    ''' Starts as the caller's checked rows, but the Load handler replaces it with this form's own
    ''' rows, so DoWork reads this form's column layout: 0 id, 1 client text, 3 folder.
    ''' </summary>
    Dim checkedlvi As ListViewItem()
    Public Sub New(checked() As ListViewItem, username As String, password As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        checkedlvi = checked
        login = username
        pw = password


    End Sub

    ''' <summary>
    ''' Starts as an empty array with upper bound -1; each successful job appends one
    ''' "rowText|tokensUsed" entry, which the caller can read after the form closes.
    ''' </summary>
    Public downloaded(-1) As String
    ''' <summary>
    ''' Processes the jobs in order, one service call each, and stops between jobs once cancellation
    ''' is requested; a failed job shows a message, and the loop still moves on to the next one.
    ''' </summary>
    Private Sub DownloadGWJobs(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim apiclient As DorteMex.DorteMex.PrimaryServicesClient
        apiclient = New DorteMex.DorteMex.PrimaryServicesClient()

        apiclient.ClientCredentials.UserName.UserName = login
        apiclient.ClientCredentials.UserName.Password = pw

        Dim cnt As Integer
        cnt = 0
        For Each checked As ListViewItem In checkedlvi
            If BackgroundWorker1.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If
            Dim newjob As DorteMex.DorteMex.job = New DorteMex.DorteMex.job()
            newjob.id = checked.SubItems(0).Text


            Dim dwn As DorteMex.DorteMex.downloadResult = New DorteMex.DorteMex.downloadResult()
            dwn.job = newjob
            Try
                Dim result As DorteMex.DorteMex.downloadResultRsp
                result = apiclient.downloadResult(newjob)
                ' On a service-side error the message is shown and Exit Try skips the rest of this
                ' job, so its row is never marked Downloaded, although cnt and the total progress
                ' still advance below.
                If result.error = True Then
                    MsgBox("Error code: " & result.errorCode.ToString & " Error Summary: " & result.errorSummary.ToString & " Error Detail: " & result.errorDetails.ToString)
                    Exit Try
                End If
                ' The job folder is the data path plus the folder text the Load handler copied
                ' into column 3, with trailing backslashes removed so the joins below never double
                ' them.
                Dim folderName As String = DDM.dataPath.TrimEnd("\") & "\" & checked.SubItems(3).Text.TrimEnd("\")
                Dim xmlFile As String
                Dim xlsFile As String
                If My.Computer.FileSystem.DirectoryExists(folderName) <> True Then
                    Dim sFile As String = ""
                    Dim lngCount As Long = 0
                    Dim folders() As String = folderName.Split("\")
                    For Each folder As String In folders
                        sFile = sFile & folder & "\"
                        ' Only path segments from the fifth onward are created, so the drive and
                        ' first three folders must already exist; for C:\a\b\c\d\e this makes
                        ' C:\a\b\c\d and then C:\a\b\c\d\e.
                        If lngCount > 3 Then
                            Try
                                MkDir(sFile.TrimEnd("\"))
                            Catch exc As Exception
                                'Directory already exists
                            End Try

                        End If
                        lngCount = lngCount + 1
                    Next
                    sFile = ""
                End If

                Dim zipPath As String
                zipPath = folderName & "\gwreturn.zip"
                ' The returned document bytes are written to gwreturn.zip inside the job folder,
                ' overwriting any earlier copy, before the zip is opened.
                File.WriteAllBytes(zipPath, result.completedJob.document)
                xmlFile = ""
                xlsFile = ""
                Using zip As ZipFile = ZipFile.Read(zipPath)
                    Dim entry As ZipEntry
                    Dim extractRoot As String = Path.GetFullPath(folderName).TrimEnd("\"c) & "\"
                    For Each entry In zip
                        Dim entryPath As String = Path.GetFullPath(Path.Combine(folderName, entry.FileName))
                        ' Any entry whose full path resolves outside the job folder, for example
                        ' one named ..\x.xml, is skipped and never extracted.
                        If Not entryPath.StartsWith(extractRoot, StringComparison.OrdinalIgnoreCase) Then
                            Continue For
                        End If
                        entry.Extract(folderName, ExtractExistingFileAction.OverwriteSilently)
                        ' If several entries match, the last XML entry and the last TRADESHEET.XLS
                        ' entry in zip order are the ones used below.
                        If System.IO.Path.GetExtension(entry.FileName).ToUpper = ".XML" Then
                            xmlFile = entry.FileName
                        End If
                        If entry.FileName.ToUpper.EndsWith("TRADESHEET.XLS") Then
                            xlsFile = entry.FileName
                        End If
                    Next
                End Using


                Dim SSN As String
                Dim xlsSSN As String
                ' The XML file takes precedence; the spreadsheet is read for an SSN only when the
                ' zip held no XML, though with an XML its spreadsheet is still copied under the
                ' same name.
                If xmlFile <> "" Then
                    SSN = readXML(folderName.TrimEnd("\") & "\" & xmlFile, checked.SubItems(1).Text)
                    If SSN <> "" Then


                        Try


                            ' readXML returns the number as written in the file, so dashes are
                            ' stripped here before encoding.
                            SSN = SSN.Replace("-", "")
                            SSN = encryptSSN(SSN)

                            If Not My.Computer.FileSystem.DirectoryExists(DDM.dataPath.TrimEnd("\") & "\DorteMex") Then
                                MkDir(DDM.dataPath.TrimEnd("\") & "\DorteMex")
                            End If

                            ' The copy is named by the encoded SSN plus a fixed -2014 suffix, so a
                            ' second job for the same SSN overwrites the earlier copy.
                            FileCopy(folderName.TrimEnd("\") & "\" & xmlFile, DDM.dataPath.TrimEnd("\") & "\DorteMex\" & SSN & "-2014.xml")
                            If xlsFile <> "" Then
                                FileCopy(folderName.TrimEnd("\") & "\" & xlsFile, DDM.dataPath.TrimEnd("\") & "\DorteMex\" & SSN & "-2014.xls")
                            End If

                        Catch exc As Exception
                            'Ignore errors copying data file in case xml is encrypted
                        End Try

                    End If
                Else
                    If xlsFile <> "" Then
                        xlsSSN = readXLS(folderName.TrimEnd("\") & "\" & xlsFile, checked.SubItems(1).Text)
                        ' "ERROR" means Excel failed to read the sheet, so nothing is copied; an
                        ' empty result means no matching SSN and leads to asking the user.
                        If xlsSSN <> "ERROR" Then
                            If xlsSSN <> "" Then
                                xlsSSN = encryptSSN(xlsSSN)
                            Else
                                Dim foundSSN As Boolean = False
                                ' The user gets up to three tries; an empty entry stops at once,
                                ' and only exactly nine numeric characters are accepted and
                                ' encoded.
                                For attemptcount As Integer = 1 To 3
                                    xlsSSN = InputBox("No SSN found in trades document.  In order for the Belritec Tax Software to automatically import the trades, please enter the SSN for " & checked.SubItems(1).Text & ".  If an SSN is not entered you can import the trades data by going to Import>DorteMex Trades from the Data Entry screen for this return.", "No SSN Found")
                                    If xlsSSN = "" Then
                                        Exit For
                                    End If
                                    If xlsSSN.Length = 9 And IsNumeric(xlsSSN) Then
                                        xlsSSN = encryptSSN(xlsSSN)
                                        foundSSN = True
                                        Exit For
                                    Else
                                        MsgBox("Invalid SSN.", MsgBoxStyle.Critical, "Invalid SSN")
                                    End If
                                Next
                                If foundSSN = False Then
                                    xlsSSN = ""
                                End If
                            End If
                            If xlsSSN <> "" Then
                                Try
                                    If Not My.Computer.FileSystem.DirectoryExists(DDM.dataPath.TrimEnd("\") & "\DorteMex") Then
                                        MkDir(DDM.dataPath.TrimEnd("\") & "\DorteMex")
                                    End If
                                    FileCopy(folderName.TrimEnd("\") & "\" & xlsFile, DDM.dataPath.TrimEnd("\") & "\DorteMex\" & xlsSSN & "-2014.xls")
                                Catch exc As Exception
                                    'Ignore errors copying data file in case xml is encrypted
                                End Try
                            End If
                        End If
                    End If
                End If

                Try
                    Kill(zipPath)
                    ' The same folder may also hold the outgoing gwtosend.zip, which is removed
                    ' along with the downloaded zip.
                    Kill(zipPath.Replace("gwreturn.zip", "gwtosend.zip"))
                Catch ex As Exception
                    'Ignore file in use errors
                End Try


                ' Values from 200 up tell ProgressChanged which row to mark, so row index 2 is
                ' sent as 202; this stays above the 0 to 100 percentage range as long as the
                ' values used here do.
                BackgroundWorker1.ReportProgress(200 + cnt)
                ReDim Preserve downloaded(downloaded.GetUpperBound(0) + 1)
                downloaded(downloaded.GetUpperBound(0)) = checked.Text & "|" & result.completedJob.tokensUsed.ToString
            Catch ex1 As ProtocolException
                MsgBox("Error downloading job (possibly because MTOM is not supported by this client yet))")

            Catch ex As Exception
                MsgBox("Error downloading job : " & ex.Message & " " & ex.StackTrace)

            End Try

            cnt = cnt + 1
            ' VB's / divides as floating point, and the result is rounded to an Integer; after 1
            ' of 3 jobs this is 33.33, reported as 33.
            BackgroundWorker1.ReportProgress((cnt * 100) / DownloadJobsLVW.Items.Count)
        Next
    End Sub


    ''' <summary>
    ''' Builds one row per checked item (id, client text, an "Initiated..." status, and the incoming
    ''' item's column 7 as the folder), then starts the worker.
    ''' </summary>
    Private Sub GWDownload_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lvi As ListViewItem
        For Each Chkd As ListViewItem In checkedlvi
            lvi = New ListViewItem
            lvi.Text = Chkd.SubItems(0).Text
            lvi.SubItems.Add(Chkd.SubItems(1).Text)
            lvi.SubItems.Add("Initiated...")
            lvi.SubItems.Add(Chkd.SubItems(7).Text)
            DownloadJobsLVW.Items.Add(lvi)
        Next

        ' The array is rebuilt from this form's rows so the worker and ProgressChanged index the
        ' same rows in the same order.
        ReDim checkedlvi(DownloadJobsLVW.Items.Count - 1)
        Dim cnt As Long
        cnt = 0
        For Each itm As ListViewItem In DownloadJobsLVW.Items
            checkedlvi(cnt) = itm
            cnt = cnt + 1
        Next

        BackgroundWorker1.RunWorkerAsync()
    End Sub


    Private Sub backgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ' 0 to 100 sets the total bar; anything higher is a row marker, and subtracting 200 gives
        ' the row whose status becomes Downloaded.
        If e.ProgressPercentage < 101 Then
            TotalPB.Value = e.ProgressPercentage
        Else
            DownloadJobsLVW.Items(e.ProgressPercentage - 200).SubItems(2).Text = "Downloaded"
        End If
    End Sub

    Private Sub backgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' The cancelled and error branches leave the bar, label and button as they were; only a
        ' normal finish fills the bar and turns the button into Close.
        If e.Cancelled = True Then
        ElseIf e.Error IsNot Nothing Then
        Else
            TotalPB.Value = TotalPB.Maximum
            DownloadLBL.Text = "Download Complete"
            CancelBTN.Text = "&Close"
        End If
    End Sub
    ''' <summary>
    ''' Opens the workbook in Excel and scans column 28 of the Trades sheet from row 2 down,
    ''' stopping at the first empty cell or at a nine-digit number ending in the client's four
    ''' characters.
    ''' </summary>
    Private Function readXLS(xmlFile As String, clientFolder As String) As String
        Dim trades As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            trades = New Microsoft.Office.Interop.Excel.Application
            Dim tradesWB As Microsoft.Office.Interop.Excel.Workbook
            Dim tradesWS As Microsoft.Office.Interop.Excel.Worksheet

            tradesWB = trades.Workbooks.Open(xmlFile)
            tradesWS = tradesWB.Worksheets("Trades")

            Dim SSN As String = ""
            Dim vsSSN As String = ""
            Dim counter As Long = 2
            Dim vsBelritecPin As String

            ' The four characters after " (" in the client text must match the SSN's last four
            ' digits; for "Client (1234)" they are 1234.
            If Not clientFolder.IndexOf("(") = -1 And clientFolder.Length - clientFolder.IndexOf("(") > 4 Then
                vsBelritecPin = clientFolder.Substring(clientFolder.IndexOf(" (") + 2, 4)
                vsSSN = tradesWS.Cells(counter, 28).value
                While vsSSN <> ""
                    vsSSN = vsSSN.Replace("-", "")
                    If vsSSN.EndsWith(vsBelritecPin) And vsSSN.Length = 9 And IsNumeric(vsSSN) Then
                        SSN = vsSSN
                        Exit While
                    Else
                        counter = counter + 1
                        vsSSN = tradesWS.Cells(counter, 28).value
                    End If
                End While
            End If
            tradesWB.Close()
            trades.Quit()
            releaseObject(tradesWS)
            releaseObject(tradesWB)
            releaseObject(trades)
            ' This returns the last cell read, which is the match with dashes removed if one was
            ' found, otherwise the empty cell that ended the scan, so the caller gets an empty
            ' value when nothing matched.
            Return vsSSN
        Catch exc As Exception
            If trades IsNot Nothing Then trades.Quit()
            ' Any failure, including a missing Trades sheet, quits Excel and returns the "ERROR"
            ' marker the caller tests for.
            Return "ERROR"
        End Try
    End Function
    ''' <summary>
    ''' Releases one COM reference and forces a garbage collection; called for the sheet, the
    ''' workbook and then the Excel application.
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
    ''' Scans every field element and returns the data of the first one whose dataType is Social
    ''' Security Number and whose digits, once dashes are removed, are nine numerals ending in the
    ''' client's four characters; otherwise returns an empty string.
    ''' </summary>
    Private Function readXML(xmlFile As String, clientFolder As String) As String
        Dim doc As New System.Xml.XmlDocument
        Dim SSN As String = ""
        Dim vsSSN As String
        Dim vsBelritecPin As String

        ' Client text with no parenthesis returns the empty result without loading the file.
        If Not clientFolder.IndexOf("(") = -1 And clientFolder.Length - clientFolder.IndexOf("(") > 4 Then
            vsBelritecPin = clientFolder.Substring(clientFolder.IndexOf(" (") + 2, 4)

            doc.Load(xmlFile)

            Dim SSNNodes As System.Xml.XmlNodeList = doc.SelectNodes("//field")

            For Each SSNNode As System.Xml.XmlNode In SSNNodes
                If SSNNode.SelectSingleNode("dataType").InnerText = "Social Security Number" Then
                    vsSSN = SSNNode.SelectSingleNode("data").InnerText
                    vsSSN = vsSSN.Replace("-", "")
                    If vsSSN.EndsWith(vsBelritecPin) And vsSSN.Length = 9 And IsNumeric(vsSSN) Then
                        SSN = SSNNode.SelectSingleNode("data").InnerText
                        Return SSN
                    End If
                End If
            Next
        End If
        Return SSN
    End Function


    ''' <summary>
    ''' Adds 235 to the number, writes it as hex padded to eight digits, and reverses the
    ''' characters: 123456789 becomes 123457024, hex 75BCE00, padded 075BCE00, reversed 00ECB570.
    ''' </summary>
    Private Function encryptSSN(ssn As String) As String
        Dim encrssn As Long
        Dim hexSSN As String
        Dim charArray() As Char
        Dim stringSSN As String
        encrssn = Val(ssn) + 235
        hexSSN = Hex(encrssn)
        ' Even the largest nine-digit input, 999999999 plus 235, is only eight hex digits, so the
        ' padding never has to cut anything.
        hexSSN = hexSSN.PadLeft(8, "0")
        charArray = hexSSN.ToCharArray()
        Array.Reverse(charArray)
        stringSSN = New String(charArray)
        Return stringSSN
    End Function

    Public Delegate Function UpdateDelegate() As Object
    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click
        ' The worker checks CancellationPending between jobs, so a download already running still finishes.
        BackgroundWorker1.CancelAsync()
    End Sub
End Class
