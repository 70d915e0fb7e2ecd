' Shows a progress form that pushes appointments from the main window's calendar to the external
' calendar chosen in Setup, either every qualifying item or one item passed in. The Shown handler
' picks the path: PushAll when no item was given, PushOne otherwise. Both build one PushPullArgs
' with direction 1, hand it with each item to a PushPull, and call its Google or Outlook send
' method according to otherProduct. A successful send flags the item exported and saves it through
' the main window. For product 3, sending is handed to an external executable after checking the
' OS version and the installed .NET release.
Imports System.Windows.Forms.Calendar
Imports Microsoft.Win32


Public Class PushAppts

    ''' <summary>
    ''' Resolved from a window handle; both push paths read its settings, loggedUser, items and
    ''' exeDir, and call its SaveRecord.
    ''' </summary>
    Dim mainWindow As Form1
    ''' <summary>
    ''' Stays Nothing when the first constructor is used, which makes the Shown handler run PushAll
    ''' instead of PushOne.
    ''' </summary>
    Dim passedCi As CalendarItem

    Sub New(pHandle As IntPtr)
        InitializeComponent()
        ' The handle must belong to a Form1 window, because the later settings and items lookups
        ' go through this field.
        mainWindow = FromHandle(pHandle)
    End Sub

    Sub New(ci As CalendarItem, pHandle As IntPtr)
        InitializeComponent()
        mainWindow = FromHandle(pHandle)
        passedCi = ci
    End Sub


    ''' <summary>
    ''' The push runs here rather than in the constructor so the form and its progress bar are on
    ''' screen first. It runs on the UI thread, so the form is blocked until the push finishes.
    ''' </summary>
    Private Sub PushAppts_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        If IsNothing(passedCi) Then

            PushAll()

        Else

            PushOne(passedCi)

        End If

    End Sub

    Private Sub PushAll()

        ' rec counts items that pass the filter and tot counts those sent successfully. For
        ' example, 5 matches with 3 successes give "Sent 3 of 5 found to send."
        Dim rec = 0
        Dim tot = 0

        Dim args = New PushPullArgs

        Dim result As Boolean = False

        args.direction = 1 ' do not change this value - Push
        args.product = mainWindow.settings.ExportCal  ' external calendar as set in Setup
        args.loggedInUser = mainWindow.loggedUser    ' user logged on at the time
        args.googleCalendarId = "ASKWHICH"  ' to be set for each record, if needed
        args.userName = ""  ' initializes, will be set for each record imported
        args.password = ""  ' initializes, will be set for each record imported

        ' A product below 1 means no calendar is set, so the form closes before any item is
        ' touched.
        If args.product < 1 Then

            MsgBox("An external calendar has not been selected.  Please go to Setup and select an external calendar.", MsgBoxStyle.Information, "Scheduler")
            Me.Close()

            Return

        End If

        ' Maximum is the count of all items because PerformStep runs for every item, sent or
        ' skipped, so the bar reaches its end.
        ProgressBar1.Maximum = mainWindow.items.Count

        For Each ci In mainWindow.items

            ' Only future appointments prepared by the logged-in user that were neither imported
            ' nor already exported are pushed.
            If ci.StartDate > Now And ci.preparer = mainWindow.loggedUser And (ci.imported = False And ci.exported = False) Then

                rec += 1

                Dim pp = New PushPull(args, ci)

                Select Case pp.otherProduct

                    Case 1

                        SendingLBL.Text = "Sending appointments to Google"
                        result = pp.SendAppt2Google()
                        args.googleCalendarId = pp.googleCalendarId

                    Case 2

                        SendingLBL.Text = "Sending appointments to Outlook"
                        result = pp.SendAppt2Outlook()

                    Case 3

                        SendingLBL.Text = "Sending appointments to Outlook.com"

                        ' Major version 5 is the Windows XP and Server 2003 family.
                        If System.Environment.OSVersion.Version.Major = 5 Then
                            MsgBox("Push/pull to Outlook.com requires .Net Framework 4.5, which is not available on computers with XP operating system.  You will need to use a computer with Windows Vista Service Pack 2 or later to use Outlook.com", MsgBoxStyle.Information, "Windows XP")
                            Me.Close()

                            Return

                        End If

                        Dim regkey As Microsoft.Win32.RegistryKey
                        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full")

                        ' A Release value of 378389 marks .NET Framework 4.5, so anything lower
                        ' stops the push here.
                        If Val(regkey.GetValue("Release")) < 378389 Then
                            Dim whoops = New LessThan4
                            whoops.ShowDialog()
                            Me.Close()

                            Return

                        End If

                        ' launch executable
                        Dim oProcess As System.Diagnostics.Process = System.Diagnostics.Process.Start(System.IO.Path.Combine(mainWindow.exeDir, "DorriRen.exe"), mainWindow.loggedUser & " 1")


                        ' Process.Start may return Nothing. WaitForExit blocks until the external
                        ' program ends. This case returns on the first matching item, so the loop
                        ' stops and no summary message is shown.
                        If Not IsNothing(oProcess) Then

                            oProcess.WaitForExit()
                            Me.Close()

                        Else

                            MsgBox("Could not start Outlook.com process.", MsgBoxStyle.Information, "Scheduler")

                        End If

                        Me.Close()

                        Return

                    Case Else

                        MsgBox("An external calendar has not been selected.  Please go to Setup and select an external calendar.", MsgBoxStyle.Information, "Scheduler")
                        Me.Close()

                        Return

                End Select

                ' Only a successful send is counted, flagged exported and saved. A failed item
                ' stays unflagged and will match the filter again on a later push.
                If result Then

                    tot += 1

                    ci.exported = True

                    mainWindow.SaveRecord(ci.recordNumber)

                End If

            End If

            ProgressBar1.PerformStep()

            ' Sleep(0) gives up the rest of the time slice between items.
            Threading.Thread.Sleep(0)

        Next

        MsgBox("Sent " & tot.ToString & " of " & rec.ToString & " found to send.", MsgBoxStyle.Information, "Scheduler")

        Me.Close() ' close progress display

    End Sub

    ''' <summary>
    ''' Works like PushAll for a single item, but applies no date, preparer or flag filter. The item
    ''' is pushed as given.
    ''' </summary>
    Private Sub PushOne(ci As CalendarItem)

        Dim rec = 0
        Dim tot = 0

        Dim args = New PushPullArgs

        Dim result = False

        args.direction = 1 ' do not change this value - Push
        args.product = mainWindow.settings.ExportCal  ' external calendar as set in Setup
        args.loggedInUser = mainWindow.loggedUser    ' user logged on at the time
        args.googleCalendarId = "ASKWHICH"  ' to be set for each record, if needed
        args.userName = ""  ' initializes, will be set for each record imported
        args.password = ""  ' initializes, will be set for each record imported

        If args.product < 1 Then

            MsgBox("An external calendar has not been selected.  Please go to Setup and select an external calendar.", MsgBoxStyle.Information, "Scheduler")
            Me.Close()

            Return

        End If

        ' A single item means one step fills the bar.
        ProgressBar1.Maximum = 1

        ' all reporting done at end - can't happen if process is terminated 

        rec += 1

        Dim pp = New PushPull(args, ci)

        Select Case pp.otherProduct

            Case 1

                SendingLBL.Text = "Sending appointments to Google"
                result = pp.SendAppt2Google()
                args.googleCalendarId = pp.googleCalendarId

            Case 2

                SendingLBL.Text = "Sending appointments to Outlook"
                result = pp.SendAppt2Outlook()

            Case 3

                SendingLBL.Text = "Sending appointments to Outlook.com"

                If System.Environment.OSVersion.Version.Major = 5 Then
                    MsgBox("Push/pull to Outlook.com requires .Net Framework 4.5, which is not available on computers with XP operating system.  You will need to use a computer with Windows Vista Service Pack 2 or later to use Outlook.com", MsgBoxStyle.Information, "Windows XP")
                    Me.Close()

                    Return

                End If

                Dim regkey As Microsoft.Win32.RegistryKey
                regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full")

                If Val(regkey.GetValue("Release")) < 378389 Then
                    Dim whoops = New LessThan4
                    whoops.ShowDialog()
                    Me.Close()

                    Return

                End If

                ' launch executable
                Dim oProcess As System.Diagnostics.Process = System.Diagnostics.Process.Start(System.IO.Path.Combine(mainWindow.exeDir, "DorriRen.exe"), mainWindow.loggedUser & " 1 " & ci.recordNumber.ToString)

                ' The record number is appended to the executable's arguments here, unlike in
                ' PushAll. The form closes once the process exits or fails to start.
                If Not IsNothing(oProcess) Then

                    oProcess.WaitForExit()

                Else

                    MsgBox("Could not start Outlook.com process.", MsgBoxStyle.Information, "Scheduler")

                End If

                Me.Close()

                Return

            Case Else

                MsgBox("An external calendar has not been selected.  Please go to Setup and select an external calendar.", MsgBoxStyle.Information, "Scheduler")
                Me.Close()

                Return

        End Select

        If result Then

            tot += 1

            ci.exported = True

            mainWindow.SaveRecord(ci.recordNumber)

        End If

        ProgressBar1.PerformStep()

        Threading.Thread.Sleep(0)

        ' rec is always 1 here, so the message reads "Sent 1 of 1" or "Sent 0 of 1".
        MsgBox("Sent " & tot.ToString & " of " & rec.ToString & " found to send.", MsgBoxStyle.Information, "Scheduler")

        Me.Close() ' close progress display

    End Sub

End Class
