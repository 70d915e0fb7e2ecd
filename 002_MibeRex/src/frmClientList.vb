' Shows a dialog that lists client records read from a fixed-width binary name file and hands the
' chosen record back through public fields. On load, the form fills a drive combo box from
' ListDrives and picks the entry whose path matches the parent of the main window's pdataPath.
' LoadClientList then reads that entry's file through LoadNameFile into clList, and setLVData
' writes one list view row per record. Typing in txtFind rebuilds the rows from clList through
' SearchItem, and column clicks re-sort the view. OK or a double click runs ProcessSelection,
' which copies the selected row's cells into the public fields and closes the form.
Imports System.IO
Imports System.Text

Public Class FrmClientList

#Region " Enums, Structures "
    ''' <summary>
    ''' The values 0 to 5 follow the order of the headers made in LoadClientList, so each member
    ''' doubles as an index into lvwItemsFound.Columns.
    ''' </summary>
    Public Enum Client
        IDMaskedNumberColumn
        ClientNameColumn
        ClientEmailColumn
        IDNumberColumn
        ItemIndexColumn
        RecordTypeColumn
    End Enum

    ''' <summary>
    ''' One decoded 127-byte record of the name file, plus its position in the file (Index) and a
    ''' display form of the number (MaskedSSN).
    ''' </summary>
    Private Class ClientList
        Public ClientName As String
        Public Recordtype As String
        Public ClientSSN As String
        Public Email As String
        Public ExtraData As String
        Public Index As Integer
        Public MaskedSSN As String

        ''' <summary>
        ''' Joins the text fields with no separator, so a search term can match across the end of
        ''' one field and the start of the next.
        ''' </summary>
        Public Function ToSearchString() As String
            Dim searchingString As String = ""

            searchingString &= ClientName
            searchingString &= ClientSSN
            searchingString &= Email
            searchingString &= ExtraData
            searchingString &= MaskedSSN

            Return searchingString
        End Function

    End Class

#End Region

    Private mainWindow As Form1

    ''' <summary>
    ''' Holds every record from the current file and is replaced on each LoadClientList; GoFind and
    ''' setLVData build rows from it.
    ''' </summary>
    Private clList As List(Of ClientList)
    ''' <summary>
    ''' Refers to the same list object as clList, not to a copy.
    ''' </summary>
    Private clSearchList As List(Of ClientList)

    Private ToolTip1 As New ToolTip
    Private sDrivesList As List(Of ListDrives.ClientFileList)

    ''' <summary>
    ''' Filled by ProcessSelection just before Close; being public, these stay readable on the form
    ''' object after it closes.
    ''' </summary>
    Public SelectedSSN As String
    Public SelectedName As String
    Public selectedEmail As String
    Public selectedRetType As String


    ''' <summary>
    ''' pHnd must be the handle of the main Form1, because the control found there is stored as
    ''' mainWindow and its schedDir and pdataPath are read during Load.
    ''' </summary>
    Public Sub New(ByVal pHnd As IntPtr)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mainWindow = Control.FromHandle(pHnd)

    End Sub

    Private Sub FrmClientList_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim drives As New ListDrives
        Dim pDefaultYear = drives.GetDefaultYear(LCase(mainWindow.schedDir))

        ' The folder names and index paths have to be set before ListAllDrives runs, since that
        ' call builds sDrivesList.
        With drives
            .BelritecPrevYear = "Belritec13"
            .BelritecCurrentYear = "Belritec14"
            .BelritecPrevYearFile = "\dbf\name13.ndx"
            .BelritecCurrentYearFile = "\dbf\name14.ndx"
        End With

        sDrivesList = Nothing
        sDrivesList = drives.ListAllDrives()

        Dim sBelritecPath As New System.IO.DirectoryInfo(mainWindow.pdataPath)
        ' The default entry is the parent folder of pdataPath; for example, a pdataPath of
        ' C:\X\data gives C:\X.
        Dim sBelritecDefault As String = sBelritecPath.Parent.FullName

        For Each drv As ListDrives.ClientFileList In sDrivesList
            DriveCMB.Items.Add(drv.DrivePath)
            ' drv.Index is used as a combo position, so it has to equal the entry's place in
            ' sDrivesList, which is also the order the items are added. Setting SelectedIndex
            ' raises DriveCMB_SelectedIndexChanged, which loads that entry's file at once.
            If drv.DrivePath.ToLower = sBelritecDefault.ToLower Then DriveCMB.SelectedIndex = drv.Index
        Next

        ' Get belritec installation directory where name file resides.
        If DriveCMB.SelectedIndex = -1 Then DriveCMB.SelectedIndex = 0
        ' If no entry matched, the first drive is used.
        Dim nameFilePath As String = sDrivesList.ElementAt(DriveCMB.SelectedIndex).DrivePathFile

        ' Read record strucure from file, and
        ' populate listview control.

        LoadClientList(nameFilePath)

        ' Set focus to client listview.
        Me.ActiveControl = Me.lvwItemsFound

    End Sub

    ''' <summary>
    ''' Reads the whole file into memory and splits it into 127-byte records. A missing file, or one
    ''' that fails while reading, returns whatever records were collected so far, possibly none; a
    ''' read error also shows a warning.
    ''' </summary>
    Private Function LoadNameFile(ByVal sFileName As String) As List(Of ClientList)
        Dim badRead As Boolean = False

        Const CHAR_ARRAY_LENGTH As Short = 50
        Const BYTE_ARRAY_LENGTH As Short = 4

        Dim tempList As New List(Of ClientList)
        Dim itemd As ClientList

        Dim cc(CHAR_ARRAY_LENGTH - 1) As Byte
        Dim ve(BYTE_ARRAY_LENGTH - 1) As Byte

        If My.Computer.FileSystem.FileExists(sFileName) Then

            Try

                Using mStream As New MemoryStream() 'the using block will close the stream (thus disposing the stream and the file handle)
                    Using mFile As New FileStream(sFileName, FileMode.Open, FileAccess.Read)
                        Dim bBuffer() As Byte 'could use a literal instead of a variable should your file is always the same size
                        ReDim bBuffer(mFile.Length - 1)
                        mFile.Read(bBuffer, 0, mFile.Length) ' -> populate the byte array

                        Dim bData() As Byte
                        ReDim bData(127)
                        Dim idxStart As Integer = 0 'this one holds the offset into the buffer (data already read)
                        Dim recordLength As Integer = 127   'just to hold the length later on

                        ' The record count comes from rounding length/127, minus one, to get the
                        ' last index. A 254-byte file gives 2 - 1 = 1, so records 0 and 1 are
                        ' read; a 300-byte file gives round(1.36) = 1, so its last 46 bytes are
                        ' skipped. An empty file gives -1, so no record is read.
                        Dim intMax As Integer = System.Math.Round((mFile.Length / recordLength) - 1)
                        Dim sYY As String

                        For ii As Integer = 0 To intMax
                            itemd = New ClientList

                            ' Copy record to buffer variable, byte by byte, for the length of the record.
                            Array.ConstrainedCopy(bBuffer, idxStart, bData, 0, recordLength)
                            sYY = System.Text.Encoding.ASCII.GetString(bData)

                            ' Client name.
                            Array.ConstrainedCopy(bData, 0, cc, 0, CHAR_ARRAY_LENGTH)
                            ' Bytes 0 to 49 of the record hold the name. Padding bytes stay in the
                            ' string, since nothing trims them.
                            itemd.ClientName = System.Text.Encoding.ASCII.GetString(cc)

                            ' Record type
                            Array.ConstrainedCopy(bData, 50, cc, 0, 1)
                            ' Only byte 50 is copied, but cc still holds the rest of the name, so
                            ' only the first decoded character is kept.
                            itemd.Recordtype = System.Text.Encoding.ASCII.GetString(cc).Substring(0, 1)

                            ' SSN/EIN.  NOTE: encrypted number!
                            Array.ConstrainedCopy(bData, 51, ve, 0, BYTE_ARRAY_LENGTH)
                            ' Bytes 51 to 54 are read as an unsigned 32-bit integer in the
                            ' machine's byte order and kept as decimal text.
                            Dim numm As UInt32 = BitConverter.ToUInt32(ve, 0)
                            itemd.ClientSSN = numm.ToString()

                            ' Keeps only the last four digits behind five '#' signs: "123456789"
                            ' becomes "#####6789", while a short value such as "42" becomes
                            ' "#####42".
                            If itemd.ClientSSN.Length > 4 Then
                                itemd.MaskedSSN = "#####" & itemd.ClientSSN.Substring(itemd.ClientSSN.Length - 4, 4)
                            Else
                                itemd.MaskedSSN = "#####" & itemd.ClientSSN
                            End If

                            ' Email address.
                            Array.ConstrainedCopy(bData, 55, cc, 0, CHAR_ARRAY_LENGTH)
                            itemd.Email = System.Text.Encoding.ASCII.GetString(cc)

                            ' Extra Data: other info.
                            Array.ConstrainedCopy(bData, 105, cc, 0, 22)
                            ' Bytes 105 to 126 are the last 22 bytes of the 127-byte record.
                            itemd.ExtraData = System.Text.Encoding.ASCII.GetString(cc)
                            itemd.Index = ii

                            ' Add record to List<> object.
                            tempList.Add(itemd)
                            ' Moves to the start of the next record; record ii begins at ii * 127.
                            idxStart = idxStart + recordLength

                        Next

                    End Using
                End Using
            Catch ex As Exception
                Console.WriteLine("The file could not be read:")
                Console.WriteLine(ex.Message)
                MessageBox.Show("The client list could not be read completely:" & vbCrLf & ex.Message, "Belritec Lookup", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End If

        ' Index always equals the record's position in the returned list, counting from zero.
        Return tempList
    End Function

    ''' <summary>
    ''' Adds 235, writes the result as hex padded to eight digits, then reverses the characters. For
    ''' example, "1" gives 236, then "EC", then "000000EC", then "CE000000". Non-numeric input gives
    ''' Val = 0 and so "BE000000".
    ''' </summary>
    Public Shared Function encryptSSN(ByVal ssn As String) As String
        ' Encrypt number to convert back to file.
        ' String to Val: to convert to hex value.
        ' Add same # to number before encrypting: 235.
        Dim bHex As Long = Val(ssn) + 235
        ' Convert value to hex.
        Dim ssnHexStr As String = Hex(bHex)
        ' If result is missing leading zeros, add them.
        ssnHexStr = ssnHexStr.PadLeft(8, "0"c)
        ' Reverse the order of the hex characters.
        Dim chrToArr As Char() = ssnHexStr.ToCharArray()
        Array.Reverse(chrToArr)
        ' Return new string.
        Dim newStr As String = New String(chrToArr)
        Return newStr
    End Function

    ''' <summary>
    ''' Undoes encryptSSN step by step in reverse order: "CE000000" is reversed to "000000EC", read
    ''' as hex 236, and 235 is subtracted to give "1".
    ''' </summary>
    Private Function decryptSSN(ByVal encSSN As String) As String
        ' Number: convert and reverse.
        Dim chrToArr As Char() = encSSN.ToCharArray()
        Array.Reverse(chrToArr)
        ' Convert number to string.
        Dim newStr As String = New String(chrToArr)
        ' Convert hex to string.
        Return (Val("&H" & newStr) - 235).ToString()
    End Function

    Private Sub txtFind_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFind.KeyPress
    End Sub

    Private Sub txtFind_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFind.KeyUp
    End Sub

    Private Sub txtFind_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtFind.TextChanged
        ' Every keystroke rebuilds the visible rows from the full clList.
        GoFind(True)
    End Sub

    ''' <summary>
    ''' Looks for the first record in clList that FindClient accepts. FindIndex already scans the
    ''' whole list, so the loop ends on the first pass where a match exists.
    ''' </summary>
    Private Sub FindText()
        For Each element As ClientList In clList
            Dim index As Integer = clList.FindIndex(AddressOf Me.FindClient)

            If index <> -1 Then
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Searches only the records after position iCurrentIndex and selects the first match by that
    ''' record's Index. For example, with iCurrentIndex = 2, records 0 to 2 are dropped first.
    ''' </summary>
    Private Sub FindNext(ByVal iCurrentIndex As Integer)
        Dim tmpClList As New List(Of ClientList)(clSearchList)

        tmpClList.RemoveRange(0, iCurrentIndex + 1)

        For Each element As ClientList In tmpClList
            Dim client As ClientList = tmpClList.Find(AddressOf FindClient)
            If client IsNot Nothing AndAlso client.Index <> -1 Then
                Me.lvwItemsFound.SelectedIndices.Add(client.Index)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Keeps the records before iCurrentIndex and reverses them, so Find returns the nearest
    ''' earlier match first.
    ''' </summary>
    Private Sub FindPrev(ByVal iCurrentIndex As Integer)
        Dim tmpClList As New List(Of ClientList)(clList)

        tmpClList.RemoveRange(iCurrentIndex, tmpClList.Count - iCurrentIndex)
        tmpClList.Reverse()

        For Each element As ClientList In tmpClList
            Dim client As ClientList = tmpClList.Find(AddressOf FindClient)
            If client IsNot Nothing AndAlso client.Index <> -1 Then
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Case-insensitive test of whether the whole txtFind text appears in the number, name and
    ''' email run together. Unlike SearchItem, it does not split the text on spaces.
    ''' </summary>
    Private Function FindClient(ByVal cl As ClientList) As Boolean
        Dim usString As String = LCase(cl.ClientSSN & cl.ClientName & cl.Email)

        If usString.Contains(LCase(Me.txtFind.Text)) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' When several rows are selected, the last one in the collection is used; with none selected,
    ''' the search starts after row 0.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim selectedIndices As ListView.SelectedIndexCollection = Me.lvwItemsFound.SelectedIndices
        Dim selectedIndex As Integer = 0
        Dim selectedInt As Double = 0

        For Each selected As Integer In selectedIndices
            selectedIndex = selected
        Next

        FindNext(selectedIndex)
    End Sub

    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub FrmClientList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Control Then
            Select Case e.KeyCode
                Case Windows.Forms.Keys.C

                Case Windows.Forms.Keys.H

            End Select
        End If

        If e.Alt Then
            Select Case e.KeyCode
                Case Windows.Forms.Keys.F3

                Case Windows.Forms.Keys.H

            End Select
        End If

        If e.Shift Then
            Select Case e.KeyCode
                Case Windows.Forms.Keys.F3

            End Select
        End If

        ' Escape and F1 return at once; the other key branches take no action.
        Select Case e.KeyCode
            Case Windows.Forms.Keys.Escape
                Exit Sub
            Case Windows.Forms.Keys.F1
                Exit Sub
            Case Windows.Forms.Keys.F3

        End Select

    End Sub

    ''' <summary>
    ''' Clears the view, reloads clList from the given file, rebuilds the six column headers and
    ''' repopulates the rows.
    ''' </summary>
    Private Sub LoadClientList(ByVal sSelectedPathFile As String)
        Dim tmpLater As String

        Dim lvwSorter As New ListViewComparer

        ' Clear listview.
        Me.lvwItemsFound.Items.Clear()

        ' Read name file and populate list object.
        Dim tempClList As List(Of ClientList) = LoadNameFile(sSelectedPathFile)
        clList = tempClList

        clSearchList = clList

        ' Create Column headings.
        lvwSorter.ListViewMakeColumnHeaders(Me.lvwItemsFound, _
                "SSN/EIN", HorizontalAlignment.Left, _
                "Client Name", HorizontalAlignment.Left, _
                "Client Email", HorizontalAlignment.Left, _
                "ID Number", HorizontalAlignment.Left, _
                "Item Index", HorizontalAlignment.Left, _
                "Record Type", HorizontalAlignment.Left)

        ' Number, index and type stay as zero-width columns so ProcessSelection can read them from
        ' SubItems 3 and 5 without showing them.
        Me.lvwItemsFound.Columns(Client.IDNumberColumn).Width = 0
        Me.lvwItemsFound.Columns(Client.ItemIndexColumn).Width = 0
        Me.lvwItemsFound.Columns(Client.RecordTypeColumn).Width = 0
        Me.lvwItemsFound.Columns(Client.IDMaskedNumberColumn).Width = 100
        Me.lvwItemsFound.Columns(Client.ClientNameColumn).Width = 225
        Me.lvwItemsFound.Columns(Client.ClientEmailColumn).Width = 200

        setLVData()

    End Sub

    ''' <summary>
    ''' sender is the combo box, and its SelectedIndex picks the matching sDrivesList entry, in the
    ''' same order as the items.
    ''' </summary>
    Private Sub DriveCMB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DriveCMB.SelectedIndexChanged
        ' Retrieve selected drive/file consatant.
        Dim nameFilePath As String = sDrivesList.ElementAt(sender.selectedindex).DrivePathFile
        LoadClientList(nameFilePath)

        ' Set focus to client listview.
        Me.ActiveControl = Me.lvwItemsFound
    End Sub

    Private Sub OkBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkBTN.Click
        ProcessSelection()
    End Sub

    Private Sub ClientListLB_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ProcessSelection()
    End Sub

    ''' <summary>
    ''' Needs exactly one selected row; otherwise a prompt is shown and the form stays open.
    ''' </summary>
    Private Sub ProcessSelection()
        If lvwItemsFound.SelectedItems.Count = 1 Then
            ' SubItem 3 is the hidden ID number column. Val turns it into a number and drops
            ' leading zeros.
            SelectedSSN = Val(lvwItemsFound.SelectedItems(0).SubItems(3).Text)

            ' An eight-digit value gets one leading zero to make nine: "12345678" becomes
            ' "012345678". Shorter values are left as they are.
            If SelectedSSN.Length = 8 Then
                SelectedSSN = "0" & SelectedSSN
            End If

            SelectedName = lvwItemsFound.SelectedItems(0).SubItems(1).Text
            selectedEmail = lvwItemsFound.SelectedItems(0).SubItems(2).Text
            selectedRetType = lvwItemsFound.SelectedItems(0).SubItems(5).Text
            Me.Close()
        Else
            MessageBox.Show("Please select a client from the list.", "Belritec Lookup", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

#Region " LISTVIEW METHODS TO HANDLE SORTING "

    ''' <summary>
    ''' The column currently sorted on. Its header text carries a two-character "&gt; " or "&lt; "
    ''' prefix.
    ''' </summary>
    Private m_SortingColumn As ColumnHeader


    ''' <summary>
    ''' Clicking a new column sorts it ascending. Clicking the same column again flips the order: a
    ''' header shown as "&gt; Name" becomes "&lt; Name" and sorts descending, then back again.
    ''' </summary>
    Private Sub lvwItemsFound_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwItemsFound.ColumnClick
        Dim new_sorting_column As ColumnHeader = lvwItemsFound.Columns(e.Column)

        Dim sort_order As SortOrder
        If m_SortingColumn Is Nothing Then
            sort_order = SortOrder.Ascending
        Else
            If new_sorting_column.Equals(m_SortingColumn) Then
                If m_SortingColumn.Text.StartsWith("> ") Then
                    sort_order = SortOrder.Descending
                Else
                    sort_order = SortOrder.Ascending
                End If
            Else
                sort_order = SortOrder.Ascending
            End If
            ' Strips the prefix from the old header before the new one gets its own, so prefixes
            ' never stack.
            m_SortingColumn.Text = m_SortingColumn.Text.Substring(2)
        End If

        m_SortingColumn = new_sorting_column

        If sort_order = SortOrder.Ascending Then
            m_SortingColumn.Text = "> " & m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " & m_SortingColumn.Text
        End If

        ' The comparer is given the column index and order, then Sort applies it to the current
        ' rows.
        lvwItemsFound.ListViewItemSorter = New ListViewComparer(e.Column, sort_order)

        lvwItemsFound.Sort()
    End Sub

    Private Sub setLVData()
        Dim iSpacer As Integer = 1
        Dim iRowIndex As Integer = 1
        Dim sbuilder As New StringBuilder
        Dim tempNumber As String


        Dim lvwSorter As New ListViewComparer
        lvwItemsFound.Items.Clear()

        ' An empty clList, for example when the file is missing or unreadable, shows a notice
        ' instead of rows.
        If clList.Count > 0 Then
            For Each cliA As ClientList In clList
                lvwSorter.ListViewMakeRow(lvwItemsFound, cliA.MaskedSSN, cliA.ClientName, cliA.Email, cliA.ClientSSN, cliA.Index, cliA.Recordtype)
            Next

        Else
            If lvwItemsFound.Items.Count <= 0 Then
                MsgBox("There are no available clients for this search.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "MibeRex")
            End If

        End If

    End Sub

    Private Sub GoFind(ByVal bAll As Boolean)
        Dim iSpacer As Integer = 25
        Dim iRowIndex As Integer = 1
        Dim lvwSorter As New ListViewComparer

        ' Blank or whitespace-only text leaves the view empty rather than showing all clients.
        If Me.txtFind.Text.Trim = "" Then
            Me.lvwItemsFound.Items.Clear()
        Else : Me.lvwItemsFound.Items.Clear()
            For Each itmd As ClientList In clList.FindAll(AddressOf SearchItem)
                lvwSorter.ListViewMakeRow(Me.lvwItemsFound, itmd.MaskedSSN, itmd.ClientName, itmd.Email, itmd.ClientSSN, itmd.Index, itmd.Recordtype)
            Next
        End If


    End Sub

    ''' <summary>
    ''' Splits the text on single spaces and needs every piece, ignoring case, somewhere in
    ''' ToSearchString. For example, "smi 6789" matches a client named Smith whose masked number
    ''' ends in 6789.
    ''' </summary>
    Private Function SearchItem(ByVal client As ClientList) As Boolean
        Dim stringToCheck As String = Me.txtFind.Text
        Dim stringSearch() As String = stringToCheck.Split(" "c)

        For Each Ssearch As String In stringSearch
            ' InStr returns 0 only when the piece is absent; an empty piece from a doubled space
            ' returns 1, so it never rejects a record.
            If InStr(client.ToSearchString().ToLower(), Ssearch.ToLower()) = 0 Then
                Return False
            End If
        Next

        Return True
    End Function

#End Region


    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click


    End Sub


    Private Sub lvwItemsFound_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lvwItemsFound.ColumnWidthChanged
        ' Because the lvwItemsFound_ColumnWidthChanging() handler sets Cancel = True
        ' you need to reset the width of the column here. Setting the width here
        ' raises the width events again, so guard against recursion:
        If e.ColumnIndex = 3 Then
            ' Static keeps the flag's value across calls, so the nested width event raised by the
            ' next lines finds it False and does nothing.
            Static resizing As Boolean = True
            If resizing Then
                resizing = False
                lvwItemsFound.Columns(e.ColumnIndex).Width = 0
                resizing = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancels every drag-resize of every column, so the widths set in LoadClientList stay as they
    ''' are.
    ''' </summary>
    Private Sub lvwItemsFound_ColumnWidthChanging(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangingEventArgs) Handles lvwItemsFound.ColumnWidthChanging
        e.Cancel = True
    End Sub

    Private Sub lvwItemsFound_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwItemsFound.DoubleClick
        ProcessSelection()
    End Sub
End Class
