' Provides a progress form that submits a batch of jobs to the DorteMex PrimaryServicesClient
' service. Either constructor fills _gwJobs, one from a list and the other from a "<"-separated
' string. Showing the form starts BKWorker, whose DoWork handler sends each job's zip file with
' the stored login, asks before resubmitting when the service returns code 308, and appends each
' accepted job to GW.CFG. Progress and completion events update TotalPB and UploadingLBL, and
' uploaded returns the accepted client IDs.
Imports System.ServiceModel
Imports System.Security.Cryptography.X509Certificates
Imports System.IO
Imports System.ComponentModel

Public Class GWUpload
    Dim gwJobs As String
    Dim login As String
    Dim pw As String
    Dim uploadedJobs() As String

    Dim _gwJobs() As GWJobToSend

    Public Sub New(ByVal gwJobs As List(Of GWJobToSend), ByVal plogin As String, ByVal ppw As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The worker loops over this array copy, so later changes to the caller's list do not
        ' affect the upload.
        _gwJobs = gwJobs.ToArray
        login = plogin
        pw = ppw
    End Sub
    Public ReadOnly Property uploaded() As String()
        Get
            ' Stays Nothing until a job is accepted, because uploadedJobs is only sized when a job
            ' succeeds.
            Return uploadedJobs
        End Get
    End Property
    ''' <summary>
    ''' The callers' "<"-separated records, "client|folder|job type|zip file|tokens|e-mail|client ID"
    ''' (DorteMexJob's); DorteMexBatch's end after the tokens, and its client's name stands for its ID.
    ''' </summary>
    Public Sub New(ByVal passedS As String, ByVal userName As String, ByVal password As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        login = userName
        pw = password
        gwJobs = passedS
        _gwJobs = (From rec In gwJobs.Split("<"c) Where rec.Trim <> "" Let f = rec.Split("|"c)
                   Select New GWJobToSend With {.encSSN = If(f.Length > 6, f(6), f(0)), .clientName = f(0), .jobType = f(2), .ZipFile = f(3),
                                                .downloadFolder = Path.GetDirectoryName(f(3)), .emailAddress = f(5).Trim}).ToArray
       
    End Sub
    Private Sub UploadGWJobs(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BKWorker.DoWork
        Dim ro As DorteMex.DorteMex.job
        Dim ps As New DorteMex.DorteMex.PrimaryServicesClient
        Dim preferences As DorteMex.DorteMex.preferenceTemplate
        Dim docs() As DorteMex.DorteMex.originalDocument
        Dim results As DorteMex.DorteMex.submitJobRsp
        Dim documentbytes() As Byte
        Dim doc As DorteMex.DorteMex.originalDocument
        Dim cancel As MsgBoxResult
        ' Credentials are set before the first submitJob call.
        ps.ClientCredentials.UserName.UserName = login
        ps.ClientCredentials.UserName.Password = pw
        Try
        'Just use the object array.
        Dim i As Long = 0
        Dim j As Integer = 0
        For Each job As GWJobToSend In _gwJobs
            ' Checked once, at the start of each job. CloseBTN's CancelAsync, or an e.Cancel set
            ' by a caught error, stops the loop before the next job, and RunWorkerCompleted then
            ' sees Cancelled.
            If e.Cancel OrElse BKWorker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If
            'Make the job (rest of it)
            ro = New DorteMex.DorteMex.job
            ro.clientId = job.encSSN
            ro.clientName = job.clientName
            ro.firmName = "Fabrikam"

            ' jobType is text compared against numeric cases by conversion. A value outside 0 to 3
            ' leaves ro.type unset.
            Select Case job.jobType
                Case 0
                    ro.type = "ORGANIZE"
                Case 1
                    ro.type = "ORGANIZE_TRADES"
                Case 2
                    ro.type = "POPULATE"
                Case 3
                    ro.type = "POPULATE_TRADES"
            End Select
            'Get the zip file and convert it to a byte array

            ReDim docs(0)
            ' This read is outside the inner Try, so a missing or locked zip ends the worker and
            ' reaches RunWorkerCompleted as e.Error.
            documentbytes = File.ReadAllBytes(job.ZipFile)
            'Make the doc
            doc = New DorteMex.DorteMex.originalDocument
            doc.id = Path.GetFileName(job.ZipFile)
            doc.document = documentbytes
            doc.clientId = ro.clientId
            docs(0) = doc
            'Make the preferences
            Try
                preferences = New DorteMex.DorteMex.preferenceTemplate
                If job.emailAddress <> "" Then
                    preferences.emailFlag = True
                    preferences.email = job.emailAddress
                End If
                'Send the job.
                BKWorker.ReportProgress((i + 0.5) * 100 / _gwJobs.Count)

                results = ps.submitJob(ro, docs, preferences)

                ' Code 308 is the case the prompt describes as a job already submitted for this
                ' client.
                If results.errorCode = 308 Then
                    cancel = MsgBox("A job for " & job.clientName & " has already been submitted.  Are you sure you want to submit a new job?", _
                                    vbQuestion + vbYesNo + vbMsgBoxSetForeground, "Already Submitted")
                    If cancel = vbNo Then

                        ' Jumping to nextjob still reports progress and advances i, so later
                        ' percentages count this job.
                        GoTo nextjob
                    Else
                        Dim iTimes As Integer = 0
                        ' Each retry sends the upper-cased encSSN with a counter, so "abc" becomes
                        ' "ABC (1)", then "ABC (2)", until the service returns another code.
                        ' docs(0).clientId keeps the original value.
                        While results.errorCode = 308

                            iTimes = iTimes + 1
                            ro.clientId = job.encSSN.ToUpper & " (" & iTimes.ToString & ")"
                            results = ps.submitJob(ro, docs, preferences)

                        End While
                    End If

                End If

                ' Also checked after the retries, so a resubmission that ends in a different error
                ' is reported here.
                If results.error = True Then
                    MsgBox("Error code: " & results.errorCode.ToString & " Error Summary: " & _
                           results.errorSummary.ToString & " Error Detail: " & results.errorDetails.ToString)
                Else

                    'Add this job to the GW.Cfg file so we can check the status later
                    Dim aWriter As StreamWriter
                    ' TrimEnd makes "C:\data\" and "C:\data" open the same file, and True opens it
                    ' for appending.
                    aWriter = My.Computer.FileSystem.OpenTextFileWriter(DDM.dbfPath.TrimEnd("\"c) & "\GW.CFG", True)
                    ' Writes one line per accepted job with fields joined by "><": service job id,
                    ' download folder, "Pending", submit time, "Not Downloaded" and the job type.
                    aWriter.WriteLine(results.job.id.ToString & "><" & job.downloadFolder & _
                                      "><" & "Pending" & "><" & System.DateTime.Now.ToString & "><Not Downloaded><" & ro.type & "><")
                    aWriter.Close()

                    ' Grows the array by one per accepted job. j counts acceptances, so it differs
                    ' from i when jobs are skipped or fail, and the stored ID includes any retry
                    ' suffix.
                    ReDim Preserve uploadedJobs(j)
                    uploadedJobs(j) = ro.clientId
                    j = j + 1


                End If

            Catch ex As TimeoutException
                MsgBox("Upload failed to complete because the process timed out.", MsgBoxStyle.Critical, "Timeout Error")
                e.Cancel = True
            Catch ex As Exception
                MsgBox(ex.Message)
                e.Cancel = True
            End Try
' Reached after success, failure or a No answer, so every job advances i and the bar; 4 jobs give
' 25, 50, 75 and 100.
nextjob:
            BKWorker.ReportProgress(((i + 1) * 100) / _gwJobs.Count)
            i += 1

        Next
        Finally
            ' Close can throw on a faulted channel, so Abort is the fallback that still releases
            ' it.
            Try
                ps.Close()
            Catch ex As Exception
                ps.Abort()
            End Try
        End Try
    End Sub
    Private Sub backgroundWorker1_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BKWorker.ProgressChanged
        ' The form may already be closed while the worker is still reporting, and values above 100
        ' are kept out of the bar.
        If Not Me.IsDisposed AndAlso e.ProgressPercentage < 101 Then TotalPB.Value = e.ProgressPercentage
    End Sub

    Private Sub backgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BKWorker.RunWorkerCompleted

        ' Cancelled covers both the Close button and errors caught inside the loop.
        If e.Cancelled Then
            Me.WindowState = FormWindowState.Normal
            UploadingLBL.Text = "Upload Failed"
            CloseBTN.Text = "&Close"
        ElseIf e.Error IsNot Nothing Then
            Me.WindowState = FormWindowState.Normal
            UploadingLBL.Text = "Upload Failed"
            CloseBTN.Text = "&Close"
            MsgBox(e.Error.Message)
        Else
            Me.WindowState = FormWindowState.Normal
            TotalPB.Value = TotalPB.Maximum
            UploadingLBL.Text = "Upload Complete"
            CloseBTN.Text = "&Close"
        End If
    End Sub

    Private Sub GWUpload_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        If True Then
            Try


                Dim dummy As String
                'Use this for the backgroundworker.
                dummy = "String"
                ' Starting from Shown means the form is visible before the first job is sent.
                ' RunWorkerAsync throws if the worker is already busy, and the Catch reports that.
                BKWorker.RunWorkerAsync()
            Catch ex As Exception
                MsgBox(ex.Message & "1")
            End Try
        Else
            UploadGWJobsA()

            Me.WindowState = FormWindowState.Normal
            TotalPB.Value = TotalPB.Maximum
            UploadingLBL.Text = "Upload Complete"

        End If

    End Sub

    Private Sub CloseBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBTN.Click
        ' CancelAsync only requests a stop, so a job already being sent still finishes. The
        ' IsDisposed check in ProgressChanged covers reports that arrive after Close.
        BKWorker.CancelAsync()
        Me.Close()
    End Sub
    Private Sub UploadGWJobsA()


    End Sub


End Class
