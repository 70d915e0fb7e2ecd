' Uploads a batch of client jobs to a web service from a progress dialog, sending each job's zip
' file from a background worker. Either constructor fills _gwJobs and stores the credentials, and
' showing the form starts the worker. The worker's DoWork handler submits the jobs one at a time,
' appends each accepted job to a GW.CFG status file and collects accepted client IDs for the
' uploaded property. Progress events drive the bar, and the completion handler sets the label for
' cancellation, error or success.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports GWService = DorteMex.DorteMex

Public Class GWUpload
    Private gwJobs As String
    Private login As String
    Private pw As String
    ''' <summary>
    ''' Stays Nothing until the first job is accepted, so uploaded returns Nothing when no job
    ''' succeeds.
    ''' </summary>
    Private uploadedJobs() As String
    Private _gwJobs As GWJobToSend()

    Public Sub New(ByVal gwJobs As System.Collections.Generic.List(Of GWJobToSend), ByVal plogin As String, ByVal ppw As String)
        MyBase.New()
        InitializeComponent()
        ' Only the list is copied to an array here; the gwJobs string field is left unset by this
        ' constructor.
        Me._gwJobs = gwJobs.ToArray
        login = plogin
        pw = ppw
    End Sub

    ReadOnly Property uploaded() As String()
        Get
            Return uploadedJobs
        End Get
    End Property

    ''' <summary>
    ''' Builds the jobs by parsing one delimited string instead of taking a ready-made list.
    ''' </summary>
    Sub New(ByVal passedS As String, ByVal userName As String, ByVal password As String)

        ' This call is required by the designer.
        InitializeComponent()

        login = userName
        pw = password
        gwJobs = passedS
        ' DorteMexBatch's records, "<"-separated: "client|folder|job type|zip file|tokens| ". The
        ' client's name stands for its ID, as the batch list matches uploaded() by name.
        _gwJobs = (From rec In gwJobs.Split("<"c) Where rec.Trim <> "" Let f = rec.Split("|"c)
                   Select New GWJobToSend With {.encSSN = f(0), .clientName = f(0), .jobType = f(2), .ZipFile = f(3),
                                                .downloadFolder = Path.GetDirectoryName(f(3)), .emailAddress = ""}).ToArray

    End Sub

    Private Sub UploadGWJobs(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BKWorker.DoWork
        Dim svc As New GWService.PrimaryServicesClient
        svc.ClientCredentials.UserName.UserName = login
        svc.ClientCredentials.UserName.Password = pw
        Dim x As Integer = 0
        Dim total As Long = 0
        Dim jobReturn As GWService.submitJobRsp
        Try
        For Each gwJ As GWJobToSend In _gwJobs
            ' e.Cancel is set by the catch blocks below, so after a timeout or other exception the
            ' current job still reports progress and the loop stops at the next job.
            If e.Cancel = True Then
                Exit Sub
            End If
            ' Cancellation from the Close button is noticed only here, between jobs, never during
            ' a submission.
            If BKWorker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If
            Dim j As New GWService.job
            j.clientId = gwJ.encSSN
            j.clientName = gwJ.clientName
            j.firmName = "Belritec"
            ' Any job type code other than "0" to "4" leaves j.type unassigned.
            Select Case gwJ.jobType
                Case "0"
                    j.type = "ORGANIZE"
                Case "1"
                    j.type = "ORGANIZE_TRADES"
                Case "2"
                    j.type = "POPULATE"
                Case "3"
                    j.type = "POPULATE_TRADES"
                Case "4"
                    j.type = "ORGANIZE_LITE"
            End Select
            Dim output As GWService.originalDocument()
            ReDim output(0)
            ' This read is outside the inner Try, so a missing or unreadable zip file ends the
            ' whole run and reaches the completion handler as e.Error.
            Dim imageFileBytes As Byte() = IO.File.ReadAllBytes(gwJ.ZipFile)
            Dim o As New GWService.originalDocument
            o.id = Path.GetFileName(gwJ.ZipFile)
            o.document = imageFileBytes
            o.clientId = j.clientId
            output(0) = o
            Try
                Dim pt As New GWService.preferenceTemplate
                If gwJ.emailAddress <> "" Then
                    pt.emailFlag = True

                    pt.email = gwJ.emailAddress
                End If
                ' Reports a half step before the blocking call; with 4 jobs and total = 0 this is
                ' 0.5 * 100 / 4 = 12.5, passed as 12 after rounding to even.
                BKWorker.ReportProgress((total + 0.5) * 100 / _gwJobs.Count)
                jobReturn = svc.submitJob(j, output, pt)
                If jobReturn.errorCode = 308 Then
                    Dim result As MsgBoxResult = MsgBox("A job for " & gwJ.clientName & " has already been submitted.  Are you sure you want to submit a new job?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.MsgBoxSetForeground, "Already Submitted")
                    ' Declining counts the job as finished for progress, but it is neither
                    ' recorded nor added to uploadedJobs.
                    If result = vbNo Then
                        BKWorker.ReportProgress((total + 1) * 100 / _gwJobs.Count)
                        total = total + 1
                        Continue For
                    Else
                        Dim y As Integer = 0
                        ' Retries with a numbered client ID, such as the upper-cased ID plus "
                        ' (1)", then " (2)", until the service stops returning 308.
                        Do While jobReturn.errorCode = 308
                            y += 1
                            j.clientId = gwJ.encSSN.ToUpper() & " (" & y.ToString & ")"
                            jobReturn = svc.submitJob(j, output, pt)
                        Loop

                    End If
                End If
                ' A rejected job is shown to the user and skipped, and the loop goes on to the
                ' next job.
                If jobReturn.error = True Then
                    MsgBox("Error code: " & jobReturn.errorCode.ToString & " Error Summary: " & jobReturn.errorSummary.ToString & " Error Detail: " & jobReturn.errorDetails.ToString)
                Else
                    ' Appends one "><"-separated line per accepted job: the service job ID,
                    ' download folder, "Pending", the submit time, "Not Downloaded" and the job
                    ' type.
                    Dim txt As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(Path.Combine(DortemexStatus.dbfPath, "GW.CFG"), True)
                    txt.WriteLine(jobReturn.job.id.ToString & "><" & gwJ.downloadFolder & "><Pending><" & DateTime.Now.ToString & "><Not Downloaded><" & j.type & "><")
                    txt.Close()
                    ' Grows the array by one per accepted job; it stores the upper-cased encSSN
                    ' without any numbered suffix from a duplicate retry.
                    ReDim Preserve uploadedJobs(x)
                    uploadedJobs(x) = gwJ.encSSN.ToUpper()
                    x = x + 1
                End If
            Catch ex As System.TimeoutException
                MsgBox("Upload failed to complete because the process timed out.", MsgBoxStyle.Critical, "Timeout Error")
                e.Cancel = True
            Catch ex As Exception
                MsgBox(ex.Message)
                e.Cancel = True
            End Try
            BKWorker.ReportProgress((total + 1) * 100 / _gwJobs.Count)
            total = total + 1
        Next
        Finally
            Try
                ' If closing the client throws, Abort is used so the channel is still released.
                svc.Close()
            Catch ex As Exception
                svc.Abort()
            End Try
        End Try
    End Sub

    Private Sub backgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BKWorker.ProgressChanged
        ' Only percentages below 101 reach the bar.
        If Not Me.IsDisposed AndAlso e.ProgressPercentage < 101 Then
            TotalPB.Value = e.ProgressPercentage
        End If
    End Sub

    Private Sub backgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BKWorker.RunWorkerCompleted
        ' All three outcomes restore the window and turn the button into Close; only success fills
        ' the bar.
        If e.Cancelled = True Then
            Me.WindowState = FormWindowState.Normal
            Me.UploadingLBL.Text = "Upload Failed"
            Me.CloseBTN.Text = "&Close"
        ElseIf Not (e.Error Is Nothing) Then
            Me.WindowState = FormWindowState.Normal
            Me.UploadingLBL.Text = "Upload Failed"
            Me.CloseBTN.Text = "&Close"
            MsgBox(e.Error.Message, MsgBoxStyle.Critical, "Upload Failed")
        Else
            Me.WindowState = FormWindowState.Normal
            Me.TotalPB.Value = Me.TotalPB.Maximum
            Me.UploadingLBL.Text = "Upload Complete"
            Me.CloseBTN.Text = "&Close"
        End If
    End Sub

    ''' <summary>
    ''' This handles Shown, so the dialog is visible before the upload starts.
    ''' </summary>
    Private Sub GWUpload_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        If True Then
            Try
                Dim s As String = "String"
                BKWorker.RunWorkerAsync()
            Catch ex As Exception
                MsgBox(ex.Message & "1")
            End Try
        Else
            UploadGWJobsA()
            Me.WindowState = FormWindowState.Normal
            Me.TotalPB.Value = Me.TotalPB.Maximum
            Me.UploadingLBL.Text = "Upload Complete"
        End If

    End Sub

    Private Sub CloseBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBTN.Click
        ' Requests cancellation before closing; the worker sees it only at the start of its next
        ' job.
        BKWorker.CancelAsync()
        Me.Close()
    End Sub

    Private Sub UploadGWJobsA()
    End Sub
End Class
