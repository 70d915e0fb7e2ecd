' Pulls appointments from the external calendar chosen in the main window's settings, covering now
' through one year ahead, and lists the ones not already imported as checkable rows. The Shown
' handler builds the pull request, branches on the product and fills the ListView and apptsInLV
' together. The fourth column of each row holds that appointment's index in apptsInLV, which
' ImportBTN_Click reads back. The import handler turns each checked row into a new main-window
' item and saves it. The Outlook.com branch instead runs an external helper and closes without
' listing anything.
Imports System.Windows.Forms.Calendar
Imports Microsoft.Win32

Public Class PullAppts

    ''' <summary>
    ''' Form1 resolved in the constructor; supplies settings, the logged-in user, the items
    ''' collection, Calendar1, exeDir and SaveRecord.
    ''' </summary>
    Dim mainWindow As Form1
    ''' <summary>
    ''' Appointments in the same order as the ListView rows, so a row's id column is its index here.
    ''' </summary>
    Dim apptsInLV As List(Of PushPull)

    ''' <summary>
    ''' pHandle must be the handle of a Form1 window, because the FromHandle result is stored in a
    ''' Form1 field.
    ''' </summary>
    Public Sub New(ByVal pHandle As IntPtr)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mainWindow = FromHandle(pHandle)

    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        Me.Close()
    End Sub

    Private Sub SelectAllBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllBTN.Click
        For Each itm As ListViewItem In ListView1.Items
            itm.Checked = True
        Next
    End Sub

    Private Sub UnselectAllBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnselectAllBTN.Click
        For Each itm As ListViewItem In ListView1.Items
            itm.Checked = False
        Next
    End Sub

    Private Sub PullAppts_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        'check if appt is already in mainWindow.items


        Dim ptPullArgs As New PushPullArgs
        Dim params(0) As String
        ' Direction 2 is the pull code. The same value is passed to DorriRen.exe below.
        ptPullArgs.direction = 2
        ' Only GoogleCalendar and OutlookCalendar reach the listing code below; every other branch
        ' closes the dialog and exits.
        ptPullArgs.product = mainWindow.settings.ExportCal
        ptPullArgs.loggedInUser = mainWindow.loggedUser
        ptPullArgs.location = ""
        ptPullArgs.userName = ""
        ptPullArgs.password = ""
        ' The start and end dates of this item set the pull range: from now until one year later.
        Dim reqCompItem As New System.Windows.Forms.Calendar.CalendarItem(mainWindow.Calendar1)
        reqCompItem.StartDate = Now()
        reqCompItem.EndDate = Now.AddYears(1)
        Dim ptPullItems As New PushPull(ptPullArgs, reqCompItem)
        Dim apptsToImport As IList(Of PushPull)
        Select Case ptPullArgs.product
            Case MibeRexExportImportProduct.GoogleCalendar
                apptsToImport = ptPullItems.GetGoogleAppts()
            Case MibeRexExportImportProduct.OutlookCalendar
                apptsToImport = ptPullItems.getOutlookAppts()
            Case MibeRexExportImportProduct.OutlookDotCom
                ' The message treats a major OS version of 5 as Windows XP.
                If Environment.OSVersion.Version.Major = 5 Then
                    MsgBox("Push/pull to Outlook.com requires .Net Framework 4.5, which is not available on computers with XP operating system.  You will need to use a computer with Windows Vista Service Pack 2 or later to use Outlook.com", MsgBoxStyle.Information, "Windows XP")
                    Me.Close()
                    Exit Sub
                End If
                Dim dotnetKey As RegistryKey
                dotnetKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full")
                ' A Release value below 378389 shows the LessThan4 dialog and stops.
                If Val(dotnetKey.GetValue("Release")) < 378389 Then
                    Dim NET34error As New LessThan4
                    NET34error.ShowDialog()
                    Me.Close()
                    Exit Sub
                End If
                Dim helperProcess As Process
                ' The helper receives the logged-in user and the same pull code 2. The dialog
                ' waits for the helper to exit and then closes.
                helperProcess = Process.Start(System.IO.Path.Combine(mainWindow.exeDir, "DorriRen.exe"), mainWindow.loggedUser & " 2")
                If Not IsNothing(helperProcess) Then
                    helperProcess.WaitForExit()
                Else
                    MsgBox("Could not start Outlook.com process.", MsgBoxStyle.Information, "Scheduler")
                End If
                Me.Close()
                Exit Sub
            Case Else
                MsgBox("An external calendar has not been selected.  Please go to Setup and select an external calendar.", MsgBoxStyle.Information, "Scheduler")
                apptsToImport = New List(Of PushPull)
                Me.Close()
                Exit Sub
        End Select

        ' An empty result gets its own message, so the Item(0) checks below always have an
        ' element.
        If apptsToImport.Count = 0 Then
            MsgBox("No appointments found.  Please check scheduler setup.", MsgBoxStyle.Information, "Scheduler")
            Me.Close()
            Exit Sub
        End If

        ' The pull signals failure by putting a title that starts with "*ERROR" in the first item.
        ' That title is then shown as the message.
        If Not String.IsNullOrWhiteSpace(apptsToImport.Item(0).title) Then 'see if first item in list was an error message passed back.  Display message if so.
            If apptsToImport.Item(0).title.StartsWith("*ERROR") Then
                MsgBox(apptsToImport.Item(0).title, MsgBoxStyle.Information, "Scheduler")
                Me.Close()
                Exit Sub
            End If
        End If

        Dim i As Long = 0
        Dim apptid As Integer = 0

        apptsInLV = New List(Of PushPull)
        For i = 0 To apptsToImport.Count - 1
            Dim appt As PushPull = apptsToImport.Item(CInt(i))
            Dim addIt As Boolean = True
            ' Appointments with a blank title are never listed.
            If Not appt.title = "" Then 'filter out already imported
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' Determine if this appointment was previously imported
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                Dim itm As New ListViewItem(appt.title)
                Dim thisStartDate As Date = appt.startdate

                'Skip the item unless its end date is after the start date and no more than one day after it
                If appt.enddate > appt.startdate.Date.AddDays(1) Or appt.enddate <= appt.startdate Then
                    Continue For
                End If
                ' An appointment counts as already present when an item with the same start and
                ' end exists and that item is not deleted. Its preparer must also match the
                ' logged-in user, ignoring case, and it must be flagged imported or exported.
                For Each checkItem As CalendarItem In mainWindow.items.Where(Function(checkci) checkci.StartDate = thisStartDate)
                    If Not checkItem.deleted And checkItem.preparer.ToLower = mainWindow.loggedUser.ToLower And
                             checkItem.EndDate = appt.enddate And (checkItem.imported Or checkItem.exported) Then
                        addIt = False
                    End If
                Next
                If addIt = True Then
                    itm.SubItems.Add(thisStartDate.Date.ToString)
                    itm.SubItems.Add(thisStartDate.TimeOfDay.ToString)
                    ' apptid counts the rows added so far. Because apptsInLV gets the appointment
                    ' in the same step, this value is its index there.
                    itm.SubItems.Add(apptid.ToString)
                    apptid += 1
                    apptsInLV.Add(appt)
                    ListView1.Items.Add(itm)
                End If
            End If
        Next
        ' This line is reached only after the full loop, because every early exit closes the form.
        ProgressLBL.Visible = False
    End Sub

    Private Sub ImportBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportBTN.Click

        For Each chkItm As ListViewItem In ListView1.CheckedItems
            ' Reads the id written into the fourth column back as an index into apptsInLV.
            Dim apptIndex As Long = CLng(Val(chkItm.SubItems(3).Text))
            Dim Delimter(0) As String
            Delimter(0) = "||"
            ' The count taken before Add equals the new item's position in items. That position is
            ' used as its record number and passed to SaveRecord.
            Dim newRecNum As Integer = mainWindow.items.Count
            Dim eciItem As New CalendarItem(mainWindow.Calendar1)
            eciItem.StartDate = apptsInLV.Item(CInt(apptIndex)).startdate
            eciItem.EndDate = apptsInLV.Item(CInt(apptIndex)).enddate
            eciItem.companyName = apptsInLV.Item(CInt(apptIndex)).title
            eciItem.comment = apptsInLV.Item(CInt(apptIndex)).description
            eciItem.street = apptsInLV.Item(CInt(apptIndex)).location
            eciItem.preparer = mainWindow.loggedUser
            ' The imported flag set here makes the Shown handler's duplicate check skip this
            ' appointment on later pulls.
            eciItem.imported = True
            eciItem.recordNumber = newRecNum
            eciItem.clientStat = "X"
            eciItem.apptType = "I"
            eciItem.eXTDay = ""
            mainWindow.items.Add(eciItem)
            mainWindow.SaveRecord(newRecNum)
        Next
        MsgBox("Appointments have been imported.", MsgBoxStyle.Information, "MibeRex")
        Me.Close()
    End Sub
End Class
