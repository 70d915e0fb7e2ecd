''' <summary>
''' A form that, once shown, asks the external calendar for appointments from now until one year
''' ahead and lists them in ListView1 with checkboxes. Entries with no title are left out, as are
''' entries the logged-in user already has in the main window as an imported or exported item. The
''' Shown handler fills both the list view and apptsInLV, keeping them in step. ImportBTN_Click
''' reads that shared state, so it only has data after Shown has run. It copies each checked
''' appointment into the main window's items and saves it through the main window.
''' </summary>
Public Class PullAppts

    ''' <summary>
    ''' The main form found from the window handle given to the constructor; it supplies Calendar1,
    ''' loggedUser, items and SaveRecord.
    ''' </summary>
    Private mainWindow As DorriRen.OComPP
    ''' <summary>
    ''' Appointments in the order their rows were added to ListView1; each row's fourth column holds
    ''' its position here.
    ''' </summary>
    Private apptsInLV As List(Of OComCal.PushPull)

    Sub New(ByVal pHandle As IntPtr)
        MyBase.New()
        Me.InitializeComponent()
        ' The handle must belong to the main form, because the Control returned is converted
        ' implicitly to OComPP.
        Me.mainWindow = Control.FromHandle(pHandle)

    End Sub

    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click
        Me.Close()
    End Sub

    Private Sub SelectAllBTN_Click(sender As Object, e As EventArgs) Handles SelectAllBTN.Click
        For Each LVitem As ListViewItem In Me.ListView1.Items
            LVitem.Checked = True
        Next

    End Sub

    Private Sub UnselectAllBTN_Click(sender As Object, e As EventArgs) Handles UnselectAllBTN.Click
        For Each LVitem As ListViewItem In Me.ListView1.Items
            LVitem.Checked = False
        Next

    End Sub

    Private Sub PullAppts_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim imporantCalendarInfo As New OComCal.PushPullArgs
        Dim outlookAppts As IList(Of OComCal.PushPull)

        Dim loopTarget As Long = 0
        Dim apptsFound As Integer = 0

        Dim aryDateString(0) As String
        ' This item is never listed or saved; it only carries the query's date range, now to one
        ' year ahead, into PushPull.
        Dim fakeCalItem As New OComCal.CalendarItem(mainWindow.Calendar1)

        imporantCalendarInfo.direction = 2  '1 push, 2 update
        imporantCalendarInfo.product = 3    '1 is google, 2 is outlook, 3 is outlook.com
        imporantCalendarInfo.loggedInUser = mainWindow.loggedUser
        imporantCalendarInfo.location = ""
        imporantCalendarInfo.userName = ""
        imporantCalendarInfo.password = ""


        fakeCalItem.StartDate = Now
        fakeCalItem.EndDate = Now.AddYears(1)

        Dim calendarMgr As New OComCal.PushPull(imporantCalendarInfo, fakeCalItem)

        ' The product is set to 3 just above, so GetOutlookComAppts supplies the appointments.
        Select Case imporantCalendarInfo.product
            Case 1
            Case 2
                outlookAppts = calendarMgr.getOutlookAppts
            Case 3
                outlookAppts = calendarMgr.GetOutlookComAppts

            Case Else
                'other product
                outlookAppts = New List(Of OComCal.PushPull)
        End Select

        If outlookAppts.Count = 0 Then
            MsgBox("No appointments found.  Please check scheduler setup.", MsgBoxStyle.Information, "Scheduler")
            Me.Close()
        Else
            'check for error reading the appointments
            If outlookAppts.Item(0).title.StartsWith("*ERROR") Then
                MsgBox(outlookAppts.Item(0).title, MsgBoxStyle.Information, "Scheduler")
                Me.Close()
            Else

                loopTarget = 0
                apptsFound = 0
                apptsInLV = New List(Of OComCal.PushPull)
                For loopTarget = 0 To outlookAppts.Count - 1

                    Dim aPush_Pull As OComCal.PushPull
                    aPush_Pull = outlookAppts.Item(loopTarget)
                    Dim addAppt As Boolean = True
                    If aPush_Pull.title <> "" Then
                        ' Check if aPush_Pull is already in mainWindow.items
                        ' if so then assume this is a call back and do not import
                        Dim targetStartDate As Date = aPush_Pull.startdate
                        'Using LINQ to find if aPush_Pull is already in the list.
                        For Each ci As OComCal.CalendarItem In mainWindow.items.Where(Function(checkci) checkci.StartDate = targetStartDate)

                            If Not ci.deleted And ci.preparer.ToLower = mainWindow.loggedUser.ToLower And ci.EndDate = aPush_Pull.enddate And (ci.imported Or ci.exported) Then
                                addAppt = False
                            End If
                        Next
                        If addAppt = True Then
                            Dim LVitem As New ListViewItem(aPush_Pull.title)

                            LVitem.SubItems.Add(aPush_Pull.startdate.Date.ToString)
                            LVitem.SubItems.Add(aPush_Pull.startdate.TimeOfDay.ToString)
                            ' apptsFound equals the apptsInLV index the item is about to get. If
                            ' the third and fourth results are skipped, the fifth result still
                            ' gets "2" and sits at apptsInLV(2).
                            LVitem.SubItems.Add(apptsFound.ToString)
                            apptsFound = apptsFound + 1
                            apptsInLV.Add(aPush_Pull)
                            ListView1.Items.Add(LVitem)
                        End If

                    End If

                Next

                Me.ProgressLBL.Visible = False
            End If
        End If
    End Sub

    Private Sub ImportBTN_Click(sender As Object, e As EventArgs) Handles ImportBTN.Click

        For Each LVitem As ListViewItem In Me.ListView1.CheckedItems
            ' Val turns the hidden column text back into the index into apptsInLV, not into the
            ' original result list.
            Dim index As Long = Val(LVitem.SubItems(3).Text)
            Dim aryDateString(0) As String

            aryDateString(0) = "||"

            ' Reading Count before Add makes recordNumber the new item's position in items; with
            ' 10 existing items the new record is 10, which SaveRecord then receives.
            Dim recordNumber = mainWindow.items.Count
            Dim tmpCalItem As New OComCal.CalendarItem(mainWindow.Calendar1)
            tmpCalItem.StartDate = apptsInLV.Item(index).startdate
            tmpCalItem.EndDate = apptsInLV.Item(index).enddate
            ' The appointment's title, description and location go into firstName, comment and
            ' street.
            tmpCalItem.firstName = apptsInLV.Item(index).title
            tmpCalItem.comment = apptsInLV.Item(index).description
            tmpCalItem.street = apptsInLV.Item(index).location
            tmpCalItem.preparer = mainWindow.loggedUser
            ' Imported items are skipped by the duplicate check on later pulls and by PushAll's
            ' filter.
            tmpCalItem.imported = True
            tmpCalItem.recordNumber = recordNumber
            tmpCalItem.clientStat = "X"
            tmpCalItem.apptType = "I"

            mainWindow.items.Add(tmpCalItem)

            mainWindow.SaveRecord(recordNumber)
        Next
        Me.Close()
    End Sub

End Class
