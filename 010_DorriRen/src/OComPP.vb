' Loads fixed-width appointment records from appts.sch into the in-memory items list, runs a push
' or pull dialog chosen by the command line, then closes the form. Form1_Load parses the
' arguments, sets exeDir, resolves schedDir (from a config file when present), builds ItemsFile
' and calls LoadSCH before any dialog opens. SaveRecord writes a single item back in place, at an
' offset derived from its index, through WriteRecord with retries.
Imports System.Text
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports FileHelpers
Imports OComCal
Public Class OComPP
    Dim iAmSaving As Boolean
    Public ItemsFile As FileInfo
    Public loggedUser As String
    Public items As New List(Of CalendarItem)
    Public extCal As Long = 2 'make menu point to outlook regardless
    Private pdataPath As String
    Public exeDir As String
    Public schedDir As String
    Public Shared settings As SchedulerSettings

    Sub StartupNextInstance(ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs)

    End Sub
    Public Sub SaveRecord(recordNumber As Short)
        ' The engine writes arrays, so the single appointment is wrapped in a one-element array.
        Dim fhl As Appointment() = {items(recordNumber).GetAppointment}
        Dim engineL As New FileHelperEngine(Of Appointment)()
        engineL.NewLineForWrite = vbCrLf   ' records are CRLF-ended (fixed width) on every system
        Dim fileStringL As String = engineL.WriteString(fhl)
        'attempt to write appointment 20 times in over 2 seconds
        For i As Long = 0 To 20
            If WriteRecord(recordNumber, fileStringL) Then
                Return
            Else
                System.Threading.Thread.Sleep(100)
                ' The prompt appears only after the attempt at i = 20 fails; resetting i to 0 lets
                ' Next advance it to 1, so each later round makes 20 more attempts with 100 ms
                ' sleeps.
                If i = 20 Then
                    If MsgBoxResult.Yes = MsgBox("Appointment file is in use would you like to continue waiting?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "File In Use") Then
                        i = 0 'give it another 2 seconds
                    Else
                        ' Declining keeps the item in the in-memory list; the file is left
                        ' as it was.
                        Return
                    End If

                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Any exception from opening, seeking or writing returns False, which makes SaveRecord retry;
    ''' FileShare.ReadWrite lets other handles keep the file open meanwhile.
    ''' </summary>
    Private Function WriteRecord(recordNumber As Short, fileString As String) As Boolean
        If IsNothing(fileString) Then
            MsgBox("FileString was blank.")
        End If
        Dim contents As Byte() = System.Text.Encoding.ASCII.GetBytes(fileString)
        Dim stream As Stream = Nothing
        Try

            stream = ItemsFile.Open(FileMode.OpenOrCreate, FileAccess.Write, FileShare.ReadWrite)
            ' Every record is assumed to have the same length, and ASCII gives one byte per
            ' character, so for example record 3 with a 120-character record starts at byte 360.
            stream.Seek(recordNumber * fileString.Length, SeekOrigin.Begin)

            stream.Write(contents, 0, contents.Length)

            Return True
        Catch exStream As Exception

            Return False
        Finally
            Try
                If Not IsNothing(stream) Then
                    stream.Flush()
                    stream.Close()
                    stream.Dispose()

                End If
            Catch ex As Exception
                WriteRecord = False
            End Try


        End Try
    End Function

    Private Sub LoadSCH()
        ' When the file is missing, items keeps whatever it held before.
        If ItemsFile.Exists Then
            items.Clear()
            iAmSaving = True
            Dim engine = New FileHelpers.FileHelperEngine(Of Appointment)
            ' SaveAndContinue collects bad records in ErrorManager instead of throwing, so
            ' allAppts holds only the records that parsed.
            engine.ErrorManager.ErrorMode = ErrorMode.SaveAndContinue

            Dim allAppts = engine.ReadFile(ItemsFile.FullName)
            'save with no errors
            If engine.ErrorManager.HasErrors Then
                'look for errors

                For Each err As ErrorInfo In engine.ErrorManager.Errors
                    Dim errMsg As New StringBuilder()
                    errMsg.Append("There was an error reading record number ")
                    errMsg.Append(err.LineNumber.ToString & " This appointment will need to be re-entered.  ")
                    errMsg.Append(" record contents: ")
                    errMsg.Append(vbNewLine)
                    ' Null characters are replaced with spaces so the record text shows in the
                    ' message box.
                    errMsg.Append(err.RecordString.Replace(vbNullChar, " ").Trim)
                    MsgBox(errMsg.ToString)
                Next

                ' Rewriting with only the parsed records drops the bad lines, so each list index
                ' again matches the file position that SaveRecord seeks to.
                engine.WriteFile(ItemsFile.FullName, allAppts)
            End If
            For Each cappt In allAppts
                Dim record As New CalendarItem(Calendar1, cappt)
                items.Add(record)
            Next

            iAmSaving = False
        End If
    End Sub
    ''' <summary>
    ''' The config file is read at fixed positions, the first 256 characters and the two at offset
    ''' 1224, so it must be at least 1226 characters long or Substring throws.
    ''' </summary>
    Public Sub ReadTaxSetupFile(ByVal taxsetupPath As String)
        Dim sr As StreamReader = FileIO.FileSystem.OpenTextFileReader(taxsetupPath)
        Dim taxSetup = sr.ReadToEnd
        sr.Close()
        pdataPath = taxSetup.Substring(0, 256).Trim()
        If pdataPath.Contains("#") Then
            ' The backslash is trimmed before the '#', so a value ending in "#\" loses both
            ' characters.
            pdataPath = pdataPath.TrimEnd("\"c)
            pdataPath = pdataPath.TrimEnd("#"c)
        End If
        If pdataPath.StartsWith("\") Then
            ' A rooted path without a drive takes the drive of exeDir, so exeDir must be set
            ' before this method runs.
            pdataPath = System.IO.Path.GetPathRoot(exeDir).TrimEnd("\"c) & pdataPath
        End If
        ' If the two characters are blank, the result starts with a backslash and the next check
        ' prefixes the root of exeDir's drive.
        schedDir = (taxSetup.Substring(1224, 2).Trim & "\BELRITEC14\SCHEDULE\").Replace("\"c, Path.DirectorySeparatorChar)
        If schedDir.StartsWith("\") Then
            schedDir = System.IO.Path.GetPathRoot(exeDir).TrimEnd("\"c) & schedDir
        End If

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim runMode As Long
        Dim guser As Integer = 0
        Dim username As String = ""
        Dim userArg As String = ""
        Dim args As String() = Environment.GetCommandLineArgs
        If args.Count > 1 Then
            If args(1) <> "" Then
                userArg = args(1).ToLower
            End If
            If args.Count > 2 Then
                If args(2) <> "" Then
                    runMode = Val(args(2).ToLower)
                End If
            End If
        End If

        ' userArg is already lowercased, so any casing of SHUTDOWN closes the form.
        If userArg.ToUpper = "SHUTDOWN" Then
            Me.Close()
            Return
        End If


        ' Set before the config file is read, because ReadTaxSetupFile derives drive roots from
        ' exeDir.
        exeDir = Windows.Forms.Application.StartupPath
        If userArg <> "" Then
            loggedUser = userArg
        End If
        ' schedDir comes from this config file, relative to the working directory; without it, the
        ' scheduler's own default (MibeRex's Form1_Load).
        If My.Computer.FileSystem.FileExists(Path.Combine("..", "cf", "Config.14")) Then
            ReadTaxSetupFile(Path.Combine("..", "cf", "Config.14"))
        Else
            schedDir = (System.IO.Path.GetPathRoot(exeDir).TrimEnd("\"c) & "\BELRITEC14\SCHEDULE\").Replace("\"c, Path.DirectorySeparatorChar)
        End If
        ItemsFile = New FileInfo(Path.Combine(schedDir, "appts.sch"))
        iAmSaving = False
        LoadSCH()  'load appoints

        ' Run mode 1 with an index pushes that one item, mode 1 without one pushes through the
        ' send button, and any other mode, including none (0), pulls.
        If runMode = 1 Then
            If args.Count > 3 Then
                If args(3) <> "" Then
                    Dim i As Long = Val(args(3).Trim)
                    ' The index comes from Val, so it must fall within the items loaded by
                    ' LoadSCH.
                    Dim setAppt = New PushAppts(items(i), Me.Handle)
                    setAppt.ShowDialog()
                End If
            Else
                SendApptsBTN.PerformClick()
            End If
        Else
            PullApptsBTN.PerformClick()
        End If
        ' The dialogs are modal, so the form closes only after they return.
        Me.Close()
    End Sub

    Private Sub ExitBTN_Click(sender As Object, e As EventArgs) Handles ExitBTN.Click
        Me.Close()
    End Sub

    Private Sub SendApptsBTN_Click(sender As Object, e As EventArgs) Handles SendApptsBTN.Click
        ' The dialog gets this form's window handle.
        Dim send = New PushAppts(Me.Handle)
        send.ShowDialog()


    End Sub

    Private Sub PullApptsBTN_Click(sender As Object, e As EventArgs) Handles PullApptsBTN.Click



        Dim pull = New PullAppts(Me.Handle)
        pull.ShowDialog()


    End Sub

End Class
