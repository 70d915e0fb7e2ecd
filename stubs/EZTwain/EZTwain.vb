' Stand-in for EZTwain, the TWAIN toolkit's static wrapper that the scan dialog, the scanner picker
' and the cabinets call. There is no TWAIN and no scanner here: this is a plain scanner that
' "acquires" white pages (an image of the page at the set resolution, marked with its source,
' number and side) into the file it is given, in the format of its extension: .pdf (a page per
' image, through PDFsharp; any number of pages), .tif, .bmp, .gif, .jpg, .png (one page: Mono's
' GDI+ writes no multi-frame TIFF).
' Its sources come from EZTwain.txt beside the program, one source a line, "name" or
' "name;sheets" (sheets: how many sheets its document feeder holds; 0 = a flatbed without a
' feeder). Without that file there is one source, "EZTwain Stand-in Scanner;1".
' The feeder gives every sheet it holds (both sides with duplex), the flatbed one page. With the
' append flag set, pages are added to an existing .pdf. AcquireCount tells the pages of the
' last acquisition. Error codes (LastErrorCode): 0 none, 1 no source open, 2 the file could not be
' written, 3 the format holds one page only, 4 the source name is unknown.
' Members answer as the callers read them: non-zero for yes or success.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO

Public Class EZTwain

    Public Const DefaultSourceName As String = "EZTwain Stand-in Scanner"

    Private Shared ReadOnly gate As New Object
    Private Shared sourceNames As New List(Of String)
    Private Shared sourceSheets As New List(Of Integer)
    Private Shared nextSource As Integer
    Private Shared openSourceIndex As Integer = -1
    Private Shared appendFlag As Boolean
    Private Shared duplexOn As Boolean
    Private Shared useFeeder As Boolean
    Private Shared xferCount As Integer = -1
    Private Shared resolution As Integer = 100
    Private Shared hideUI As Boolean
    Private Shared logFolder As String = ""
    Private Shared logOn As Boolean
    Private Shared errorCode As Integer
    Private Shared pagesAcquired As Integer

    ' The toolkit's registration; the stand-in needs none and keeps nothing of it.
    Public Shared Sub SetVendorKey(ByVal vendorName As String, ByVal key As Integer)
    End Sub

    Public Shared Function IsAvailable() As Integer
        Return If(ReadSources() > 0, 1, 0)
    End Function

    Public Shared Sub SetLogFolder(ByVal folder As String)
        logFolder = If(folder, "").TrimEnd(Chr(0))
    End Sub

    Public Shared Sub LogFile(ByVal onOff As Integer)
        logOn = onOff <> 0
    End Sub

    Public Shared Sub SetHideUI(ByVal hide As Long)
        hideUI = hide <> 0
    End Sub

    ' Reads the source list; GetNextSourceName then hands out one name a call.
    Public Shared Function GetSourceList() As Boolean
        SyncLock gate
            ReadSources()
            nextSource = 0
            Return sourceNames.Count > 0
        End SyncLock
    End Function

    Public Shared Function GetNextSourceName(ByVal name As StringBuilder) As Boolean
        SyncLock gate
            If nextSource >= sourceNames.Count Then Return False
            name.Length = 0
            name.Append(sourceNames(nextSource))
            nextSource += 1
            Return True
        End SyncLock
    End Function

    Public Shared Function OpenDefaultSource() As Integer
        If ReadSources() = 0 Then
            errorCode = 1
            Return 0
        End If
        Return OpenAt(0)
    End Function

    Public Shared Function OpenSource(ByVal sourceName As String) As Integer
        ReadSources()
        Dim wanted As String = If(sourceName, "").Trim()
        For i As Integer = 0 To sourceNames.Count - 1
            If String.Equals(sourceNames(i), wanted, StringComparison.OrdinalIgnoreCase) Then Return OpenAt(i)
        Next
        errorCode = 4
        Log("OpenSource: no source named """ & wanted & """")
        Return 0
    End Function

    Public Shared Sub CloseSource()
        openSourceIndex = -1
    End Sub

    Public Shared Sub SetFileAppendFlag(ByVal append As Integer)
        appendFlag = append <> 0
    End Sub

    Public Shared Function EnableDuplex(ByVal enable As Long) As Integer
        duplexOn = enable <> 0
        Return 1
    End Function

    Public Shared Function HasFeeder() As Integer
        Return If(openSourceIndex >= 0 AndAlso sourceSheets(openSourceIndex) > 0, 1, 0)
    End Function

    Public Shared Function IsFeederLoaded() As Integer
        Return HasFeeder()
    End Function

    ' Units are fixed at inches (0), the only unit the callers ask for.
    Public Shared Function SetUnits(ByVal units As Integer) As Integer
        Return If(units = 0, 1, 0)
    End Function

    Public Shared Function SetResolutionInt(ByVal dpi As Integer) As Integer
        If dpi < 50 OrElse dpi > 600 Then Return 0
        resolution = dpi
        Return 1
    End Function

    ' Every page is black text on white, whatever the pixel type.
    Public Shared Function SetPixelType(ByVal pixelType As Integer) As Integer
        Return 1
    End Function

    Public Shared Function SelectFeeder(ByVal feeder As Integer) As Integer
        useFeeder = feeder <> 0 AndAlso HasFeeder() <> 0
        Return If(feeder = 0 OrElse useFeeder, 1, 0)
    End Function

    Public Shared Function SetXferCount(ByVal count As Integer) As Integer
        xferCount = count
        Return 1
    End Function

    Public Shared Function SetAutoScan(ByVal autoScan As Integer) As Integer
        Return 1
    End Function

    ' Every page the open source gives into one file. 0 on success, -1 on failure.
    Public Shared Function AcquireMultipageFile(ByVal hwnd As IntPtr, ByVal fileName As String) As Integer
        Return Acquire(fileName, True)
    End Function

    ' One page (the flatbed's, or the feeder's first sheet) into the file. 0 on success, -1 on failure.
    Public Shared Function AcquireToFilename(ByVal hwnd As IntPtr, ByVal fileName As String) As Integer
        Return Acquire(fileName, False)
    End Function

    Public Shared Function AcquireCount() As Integer
        Return pagesAcquired
    End Function

    Public Shared Function LastErrorCode() As Integer
        Return errorCode
    End Function

    Public Shared Sub ReportLastError(ByVal message As String)
        MessageBox.Show(message & Environment.NewLine & ErrorText(errorCode), "EZTwain", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Shared Function ErrorText(ByVal code As Integer) As String
        Select Case code
            Case 0 : Return "No error."
            Case 1 : Return "No scan source is open."
            Case 2 : Return "The file could not be written."
            Case 3 : Return "This file format holds one page only."
            Case 4 : Return "There is no scan source by that name."
            Case Else : Return "Error " & code
        End Select
    End Function

    Private Shared Function OpenAt(ByVal index As Integer) As Integer
        openSourceIndex = index
        errorCode = 0
        Log("OpenSource: " & sourceNames(index))
        Return 1
    End Function

    Private Shared Function ReadSources() As Integer
        SyncLock gate
            sourceNames = New List(Of String)
            sourceSheets = New List(Of Integer)
            Dim listFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EZTwain.txt")
            Dim lines() As String
            If File.Exists(listFile) Then
                lines = File.ReadAllLines(listFile)
            Else
                lines = {DefaultSourceName & ";1"}
            End If
            For Each line As String In lines
                Dim parts() As String = line.Split(";"c)
                If parts(0).Trim() = "" Then Continue For
                Dim sheets As Integer = 1
                If parts.Length > 1 AndAlso Not Integer.TryParse(parts(1).Trim(), sheets) Then sheets = 1
                sourceNames.Add(parts(0).Trim())
                sourceSheets.Add(Math.Max(0, sheets))
            Next
            Return sourceNames.Count
        End SyncLock
    End Function

    Private Shared Function Acquire(ByVal fileName As String, ByVal multipage As Boolean) As Integer
        pagesAcquired = 0
        errorCode = 0
        If openSourceIndex < 0 Then
            errorCode = 1
            Return -1
        End If
        Dim sheets As Integer = If(useFeeder, sourceSheets(openSourceIndex), 1)
        If Not multipage Then sheets = 1
        If xferCount > 0 AndAlso multipage Then sheets = Math.Min(sheets, xferCount)
        Dim sides As Integer = If(duplexOn AndAlso useFeeder, 2, 1)
        Dim pages As New List(Of Bitmap)
        For sheet As Integer = 1 To sheets
            For side As Integer = 1 To sides
                pages.Add(MakePage(sourceNames(openSourceIndex), sheet, side, sides))
            Next
        Next
        Try
            Dim ext As String = Path.GetExtension(fileName).ToLowerInvariant()
            Dim append As Boolean = appendFlag AndAlso File.Exists(fileName)
            Select Case ext
                Case ".pdf"
                    WritePdf(fileName, pages, append)
                Case Else
                    If pages.Count > 1 OrElse append Then
                        errorCode = 3
                        Log("Acquire: " & fileName & ": " & ErrorText(errorCode))
                        Return -1
                    End If
                    pages(0).Save(fileName, FormatOf(ext))
            End Select
            pagesAcquired = pages.Count
            Log("Acquire: " & pages.Count & " page(s) into " & fileName & If(append, " (appended)", ""))
            Return 0
        Catch ex As Exception
            errorCode = 2
            Log("Acquire: " & fileName & ": " & ex.Message)
            Return -1
        Finally
            For Each p As Bitmap In pages
                p.Dispose()
            Next
        End Try
    End Function

    ' A letter-size white page at the set resolution, with a line that tells what it is.
    Private Shared Function MakePage(ByVal source As String, ByVal sheet As Integer, ByVal side As Integer, ByVal sides As Integer) As Bitmap
        Dim page As New Bitmap(CInt(8.5 * resolution), 11 * resolution)
        page.SetResolution(resolution, resolution)
        Using g As Graphics = Graphics.FromImage(page)
            g.Clear(Color.White)
            Dim text As String = source & " - sheet " & sheet & If(sides > 1, If(side = 1, " front", " back"), "") & " - " & Date.Now.ToString("yyyy-MM-dd HH:mm:ss")
            Try
                Using f As New Font(FontFamily.GenericSansSerif, 10)
                    g.DrawString(text, f, Brushes.Black, resolution \ 2, resolution \ 2)
                End Using
            Catch ex As Exception
                ' No font here: the page stays blank.
            End Try
        End Using
        Return page
    End Function

    Private Shared Sub WritePdf(ByVal fileName As String, ByVal pages As List(Of Bitmap), ByVal append As Boolean)
        Dim doc As PdfDocument = If(append, PdfReader.Open(fileName, PdfDocumentOpenMode.Modify), New PdfDocument())
        For Each bmp As Bitmap In pages
            Dim page As PdfPage = doc.AddPage()
            page.Width = XUnit.FromInch(bmp.Width / bmp.HorizontalResolution)
            page.Height = XUnit.FromInch(bmp.Height / bmp.VerticalResolution)
            Using ms As New MemoryStream()
                bmp.Save(ms, ImageFormat.Png)
                ms.Position = 0
                Using img As XImage = XImage.FromStream(ms), gfx As XGraphics = XGraphics.FromPdfPage(page)
                    gfx.DrawImage(img, 0, 0, page.Width.Point, page.Height.Point)
                End Using
            End Using
        Next
        doc.Save(fileName)
    End Sub

    Private Shared Function FormatOf(ByVal ext As String) As ImageFormat
        Select Case ext
            Case ".bmp" : Return ImageFormat.Bmp
            Case ".gif" : Return ImageFormat.Gif
            Case ".jpg", ".jpeg" : Return ImageFormat.Jpeg
            Case ".tif", ".tiff" : Return ImageFormat.Tiff
            Case Else : Return ImageFormat.Png
        End Select
    End Function

    Private Shared Sub Log(ByVal line As String)
        If Not logOn OrElse logFolder = "" OrElse Not Directory.Exists(logFolder) Then Return
        Try
            File.AppendAllText(Path.Combine(logFolder, "EZTwain.log"), Date.Now.ToString("s") & " " & line & Environment.NewLine)
        Catch ex As IOException
        End Try
    End Sub

End Class
