''' <summary>
''' A form that sends main-window appointments to an external calendar as soon as it is shown. Which
''' constructor is used sets the mode: given a CalendarItem it sends just that one, otherwise it
''' scans every item in the main window. Each send goes through an OComCal.PushPull built from push
''' arguments. A successful send sets the item's exported flag and saves its record through the main
''' window. A message box then reports sent versus found, and the form closes.
''' </summary>
Public Class PushAppts
    Private mainWindow As DorriRen.OComPP
    ''' <summary>
    ''' Set only by the two-argument constructor; left as Nothing it makes Shown call PushAll.
    ''' </summary>
    Private passedCi As OComCal.CalendarItem

    Sub New(ByVal pHandle As IntPtr)
        MyBase.New()
        Me.InitializeComponent()
        Me.mainWindow = Control.FromHandle(pHandle)

    End Sub

    Sub New(ByVal ci As OComCal.CalendarItem, ByVal pHandle As IntPtr)
        MyBase.New()
        Me.InitializeComponent()
        Me.mainWindow = Control.FromHandle(pHandle)
        Me.passedCi = ci

    End Sub

    Private Sub PushAppts_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        If IsNothing(passedCi) Then
            PushAll()
        Else
            PushOne(Me.passedCi)
        End If


    End Sub

    Private Sub PushOne(ByVal ci As OComCal.CalendarItem)
        Dim apptsPushed As Integer = 0
        Dim apptsFoundToPush As Integer = 0
        Dim imporantCalendarInfo As New OComCal.PushPullArgs
        Dim aPush_Pull As OComCal.PushPull

        apptsPushed = 0
        apptsFoundToPush = 0
        imporantCalendarInfo.direction = 1  '1 push, 2 update
        imporantCalendarInfo.product = 3    '1 is google, 2 is outlook, 3 is outlook.com
        imporantCalendarInfo.loggedInUser = Me.mainWindow.loggedUser
        imporantCalendarInfo.googleCalendarId = "ASKWHICH"
        imporantCalendarInfo.userName = ""
        imporantCalendarInfo.password = ""
        Dim haveSendStatus As Boolean = False

        If imporantCalendarInfo.product < 1 Then
            MsgBox("An external calendar has not been selected.  Please go to Setup and select an external calendar.", MsgBoxStyle.Information, "Scheduler")
            Me.Close()
            Exit Sub
        End If

        ' One item means one PerformStep fills the bar.
        Me.ProgressBar1.Maximum = 1

        apptsFoundToPush = apptsFoundToPush + 1

        aPush_Pull = New OComCal.PushPull(imporantCalendarInfo, ci)

        ' The branch comes from the PushPull object's otherProduct rather than the args above;
        ' case 1 only updates the label and calendar id, so haveSendStatus stays False and nothing
        ' is counted as sent.
        Select Case aPush_Pull.otherProduct
            Case 1
                Me.SendingLBL.Text = "Sending appointments to Google"
                imporantCalendarInfo.googleCalendarId = aPush_Pull.googleCalendarId

            Case 2
                Me.SendingLBL.Text = "Sending appointments to Outlook"

                haveSendStatus = aPush_Pull.SendAppt2Outlook()

            Case 3
                haveSendStatus = aPush_Pull.SendAppt2OutlookCom()
            Case Else
                'other product
                MsgBox("An external calendar has not been selected.  Please go to Setup and select an external calendar.", MsgBoxStyle.Information, "Scheduler")
                Me.Close()
                Exit Sub
        End Select
        ' Setting exported before saving keeps PushAll from choosing this item again.
        If haveSendStatus = True Then
            apptsPushed = apptsPushed + 1
            ci.exported = True
            mainWindow.SaveRecord(ci.recordNumber)
        End If

        Me.ProgressBar1.PerformStep()
        ' Sleep(0) gives up the rest of the thread's time slice.
        Threading.Thread.Sleep(0)

        MsgBox("Sent " & apptsPushed.ToString & " of " & apptsFoundToPush.ToString & " found to send.", MsgBoxStyle.Information, "Scheduler")
        Me.Close()

    End Sub

    Private Sub PushAll()
        Dim apptsPushed As Integer = 0
        Dim apptsFoundToPush As Integer = 0
        Dim imporantCalendarInfo As New OComCal.PushPullArgs
        Dim aPush_Pull As OComCal.PushPull

        apptsPushed = 0
        apptsFoundToPush = 0
        imporantCalendarInfo.direction = 1  '1 push, 2 update
        imporantCalendarInfo.product = 3    '1 is google, 2 is outlook, 3 is outlook.com
        imporantCalendarInfo.loggedInUser = Me.mainWindow.loggedUser
        imporantCalendarInfo.googleCalendarId = "primary"
        imporantCalendarInfo.userName = ""
        imporantCalendarInfo.password = ""
        Dim haveSendStatus As Boolean = False
        ' PerformStep runs for every item, chosen or not, so the bar ends full.
        Me.ProgressBar1.Maximum = mainWindow.items.Count
        For Each ci As OComCal.CalendarItem In mainWindow.items
            Dim myDate1 As Date = Now
            ' Only future appointments qualify, owned by the logged-in user and neither imported
            ' nor exported. The preparer match here is case-sensitive, unlike the lower-cased
            ' compare in PullAppts.
            If ci.StartDate > myDate1 And ci.preparer = Me.mainWindow.loggedUser And ci.imported = False And ci.exported = False Then

                apptsFoundToPush = apptsFoundToPush + 1

                ' One PushPull is built for the first chosen item, and SetCalendarItem points it
                ' at each later one.
                If IsNothing(aPush_Pull) = True Then
                    aPush_Pull = New OComCal.PushPull(imporantCalendarInfo, ci)
                Else
                    aPush_Pull.SetCalendarItem(ci)
                End If

                Select Case aPush_Pull.otherProduct
                    Case 1
                    Case 2
                        haveSendStatus = aPush_Pull.SendAppt2Outlook()

                    Case 3
                        haveSendStatus = aPush_Pull.SendAppt2OutlookCom()
                    Case Else
                        'other product
                End Select
                If haveSendStatus = True Then
                    apptsPushed = apptsPushed + 1
                    ci.exported = True
                    mainWindow.SaveRecord(ci.recordNumber)
                End If

            End If
            Me.ProgressBar1.PerformStep()
            Threading.Thread.Sleep(0)
        Next

        ' apptsFoundToPush counts only items that passed the filter, not all items scanned.
        MsgBox("Sent " & apptsPushed.ToString & " of " & apptsFoundToPush.ToString & " found to send.")
        Me.Close()

    End Sub

End Class
