' Stand-in for the Excel host program (Microsoft.Office.Interop.Excel), the members the suite calls:
' open a workbook (with its password), add a new one, save it (with a password, or none), close,
' quit, and the cells of a named sheet. A wrong password raises Excel's error 1004, as the callers
' expect. File form: OfficeFile.vb. Cells hold what the program puts in; a workbook read from
' disk has its bytes kept but its cells are not read (no spreadsheet reader here), so they start
' empty. Shown (Visible = True), each workbook not yet saved is written out as a real .xlsx of its
' sheets' cells, BookN.xlsx in the folder OFFICE_STANDIN_FOLDER names (else the temp folder), as
' Excel would show it to the user.
Imports System.IO
Imports System.IO.Compression
Imports System.Security

Namespace Excel

    Public Enum XlSaveAsAccessMode
        xlNoChange = 1
        xlShared = 2
        xlExclusive = 3
    End Enum

    Public Class Application
        Private shown As Boolean
        Public Property Visible As Boolean
            Get
                Return shown
            End Get
            Set(ByVal value As Boolean)
                shown = value
                ' Unlike Excel, which only shows its window, showing the application here writes
                ' each added workbook that has not been saved to a new BookN.xlsx, and that
                ' workbook then counts as saved at that path.
                If Not value Then Return
                Dim folder As String = If(Environment.GetEnvironmentVariable("OFFICE_STANDIN_FOLDER"), Path.GetTempPath())
                For Each wb As Workbook In Workbooks.Added.Where(Function(b) b.FullName = "")
                    Dim n As Integer = 1
                    While File.Exists(Path.Combine(folder, "Book" & n & ".xlsx"))
                        n += 1
                    End While
                    wb.FullName = Path.Combine(folder, "Book" & n & ".xlsx")
                    wb.WriteXlsx(wb.FullName)
                Next
            End Set
        End Property
        Public ReadOnly Property Workbooks As New Workbooks()

        ''' <summary>
        ''' Empty here, while Excel closes the application.
        ''' </summary>
        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Friend ReadOnly Added As New List(Of Workbook)

        Public Function Open(ByVal Filename As String, Optional ByVal UpdateLinks As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing,
                             Optional ByVal Format As Object = Nothing, Optional ByVal Password As Object = Nothing,
                             Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal IgnoreReadOnlyRecommended As Object = Nothing,
                             Optional ByVal Origin As Object = Nothing, Optional ByVal Delimiter As Object = Nothing, Optional ByVal Editable As Object = Nothing,
                             Optional ByVal Notify As Object = Nothing, Optional ByVal Converter As Object = Nothing, Optional ByVal AddToMru As Object = Nothing,
                             Optional ByVal Local As Object = Nothing, Optional ByVal CorruptLoad As Object = Nothing) As Workbook
            Dim wb As New Workbook()
            wb.Content = OfficeFile.Load(Filename, OfficeFile.Given(Password), 1004, "Excel")
            wb.FullName = Filename
            Return wb
        End Function

        Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
            Dim wb As New Workbook()
            Added.Add(wb)
            Return wb
        End Function

    End Class

    Public Class Workbook

        Friend Content As Byte() = New Byte() {}
        Friend FullName As String = ""

        Public ReadOnly Property Worksheets As New Sheets()

        ' The scheduler's export (002) adds its sheets through Sheets.
        Public ReadOnly Property Sheets As Sheets
            Get
                Return Worksheets
            End Get
        End Property

        Public Sub Activate()
        End Sub

        Public Sub SaveAs(Optional ByVal Filename As Object = Nothing, Optional ByVal FileFormat As Object = Nothing, Optional ByVal Password As Object = Nothing,
                          Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal ReadOnlyRecommended As Object = Nothing,
                          Optional ByVal CreateBackup As Object = Nothing, Optional ByVal AccessMode As XlSaveAsAccessMode = XlSaveAsAccessMode.xlNoChange)
            ' Unlike Excel, which writes the workbook's current contents in the format asked for,
            ' this saves the bytes read at Open (none for an added workbook), not the cells set
            ' since, and ignores FileFormat and AccessMode.
            Dim target As String = If(OfficeFile.Given(Filename), FullName)
            OfficeFile.Save(target, Content, OfficeFile.Given(Password))
            FullName = target
        End Sub

        ' The sheets' cells as an .xlsx package (text cells, inline strings).
        Friend Sub WriteXlsx(ByVal fileName As String)
            Dim sheetList As List(Of Worksheet) = Worksheets.All.ToList()
            Using zip As New ZipArchive(New FileStream(fileName, FileMode.Create), ZipArchiveMode.Create)
                Dim put = Sub(name As String, xml As String)
                              Using w As New StreamWriter(zip.CreateEntry(name).Open())
                                  w.Write("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & xml)
                              End Using
                          End Sub
                Const ns As String = "http://schemas.openxmlformats.org/"
                put("[Content_Types].xml", "<Types xmlns=""" & ns & "package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/>" &
                    String.Concat(sheetList.Select(Function(sh, i) "<Override PartName=""/xl/worksheets/sheet" & (i + 1) & ".xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/>")) & "</Types>")
                put("_rels/.rels", "<Relationships xmlns=""" & ns & "package/2006/relationships""><Relationship Id=""rId1"" Type=""" & ns & "officeDocument/2006/relationships/officeDocument"" Target=""xl/workbook.xml""/></Relationships>")
                put("xl/workbook.xml", "<workbook xmlns=""" & ns & "spreadsheetml/2006/main"" xmlns:r=""" & ns & "officeDocument/2006/relationships""><sheets>" &
                    String.Concat(sheetList.Select(Function(sh, i) "<sheet name=""" & SecurityElement.Escape(sh.Name) & """ sheetId=""" & (i + 1) & """ r:id=""rId" & (i + 1) & """/>")) & "</sheets></workbook>")
                put("xl/_rels/workbook.xml.rels", "<Relationships xmlns=""" & ns & "package/2006/relationships"">" &
                    String.Concat(sheetList.Select(Function(sh, i) "<Relationship Id=""rId" & (i + 1) & """ Type=""" & ns & "officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet" & (i + 1) & ".xml""/>")) & "</Relationships>")
                For i As Integer = 0 To sheetList.Count - 1
                    Dim rows = sheetList(i).Values.Where(Function(c) c.Value IsNot Nothing).OrderBy(Function(c) c.Key).GroupBy(Function(c) c.Key >> 16)
                    put("xl/worksheets/sheet" & (i + 1) & ".xml", "<worksheet xmlns=""" & ns & "spreadsheetml/2006/main""><sheetData>" &
                        String.Concat(rows.Select(Function(r) "<row r=""" & r.Key & """>" & String.Concat(r.Select(Function(c) "<c r=""" & ColumnName(CInt(c.Key And &HFFFF)) & r.Key & """ t=""inlineStr""><is><t>" & SecurityElement.Escape(CStr(c.Value)) & "</t></is></c>")) & "</row>")) &
                        "</sheetData></worksheet>")
                Next
            End Using
        End Sub

        Private Shared Function ColumnName(ByVal column As Integer) As String
            Dim name As String = ""
            While column > 0
                name = Chr(65 + (column - 1) Mod 26) & name
                column = (column - 1) \ 26
            End While
            Return name
        End Function

        ''' <summary>
        ''' Empty here: SaveChanges and Filename are ignored, while Excel saves the workbook when
        ''' SaveChanges is True.
        ''' </summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal Filename As Object = Nothing, Optional ByVal RouteWorkbook As Object = Nothing)
        End Sub

    End Class

    ' The workbook's sheets by name; a sheet is made on first use.
    Public Class Sheets
        Private ReadOnly byName As New Dictionary(Of String, Worksheet)(StringComparer.OrdinalIgnoreCase)

        Friend ReadOnly Property All As IEnumerable(Of Worksheet)
            Get
                Return byName.Values
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                Dim name As String = CStr(Index)
                ' Unlike Excel, which raises an error for a sheet name it lacks, this makes a
                ' sheet whose Name stays empty and keeps it under the name that was looked up.
                If Not byName.ContainsKey(name) Then byName(name) = New Worksheet()
                Return byName(name)
            End Get
        End Property

        ' A new sheet (Sheet1, Sheet2...; the caller may rename it).
        Public Function Add() As Worksheet
            Dim sheet As New Worksheet With {.Name = "Sheet" & (byName.Count + 1)}
            ' The sheet is kept under a unique key, so Item cannot find an added sheet by its
            ' name, before or after a rename, as Excel would; the number counts every sheet,
            ' including those Item made.
            byName(sheet.Name & "#" & Guid.NewGuid().ToString("N")) = sheet
            Return sheet
        End Function
    End Class

    Public Class Worksheet
        Public ReadOnly Property Cells As New Range(Me, 0, 0)
        Friend ReadOnly Values As New Dictionary(Of Long, Object)
        Public Property Name As String = ""
    End Class

    ' Cells(row, column) of a sheet, and the value of one cell.
    Public Class Range
        Private ReadOnly sheet As Worksheet
        Private ReadOnly row, column As Integer

        Friend Sub New(ByVal sheet As Worksheet, ByVal row As Integer, ByVal column As Integer)
            Me.sheet = sheet
            Me.row = row
            Me.column = column
        End Sub

        ' Read: the cell's range; assigned (Cells(r, c) = value, as the scheduler does): its value.
        Default Public Property Item(ByVal RowIndex As Object, ByVal ColumnIndex As Object) As Object
            Get
                ' There is no range check here, unlike Excel, which wants rows and columns from 1.
                Return New Range(sheet, CInt(RowIndex), CInt(ColumnIndex))
            End Get
            Set(ByVal v As Object)
                Dim cell As New Range(sheet, CInt(RowIndex), CInt(ColumnIndex))
                cell.Value = v
            End Set
        End Property

        Public Property Value As Object
            Get
                Dim v As Object = Nothing
                sheet.Values.TryGetValue(CLng(row) << 16 Or column, v)
                Return v
            End Get
            Set(ByVal v As Object)
                sheet.Values(CLng(row) << 16 Or column) = v
            End Set
        End Property
    End Class

End Namespace
