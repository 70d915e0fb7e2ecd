' Turns lists of objects, DataTables or DataSets into spreadsheet or HTML output. The generic list
' overloads first flatten the objects into a DataTable through reflection. Each DataTable overload
' then wraps its table in a new DataSet and hands off to the DataSet version, which does the
' actual writing. One path drives a live Excel instance over COM interop and leaves the filled
' workbook open and unsaved. Another builds Open XML worksheet parts with a title row, a header
' row and striped data rows whose style numbers come from WhatStyle, and a third writes an HTML
' table with embedded CSS; OpenExcelDocument and DisplayExcelFile reopen an existing file in
' Excel.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports System.Xml
Imports System.Xml.Linq
Imports System.IO
Imports System.Reflection

Public Class CreateExcelFile

    ''' <summary>
    ''' Flattens the list into one DataTable through ListToDataTable, so the columns are T's public
    ''' properties, then delegates to the DataSet overload.
    ''' </summary>
    Public Shared Function CreateExcelDocument(Of T)(ByVal list As List(Of T), xlsxFilePath As String, sH1text As String) As Boolean
        Dim ds As New DataSet()
        ds.Tables.Add(ListToDataTable(list))

        Return CreateExcelFile.CreateExcelDocument(ds, xlsxFilePath, sH1text)
    End Function


    ''' <summary>
    ''' Builds one column per public property of T, typed by GetNullableType, then one row per item
    ''' filled from the property getters. An empty list yields a table with columns and no rows.
    ''' Properties are read from T itself, not from each item's runtime type, and their order as
    ''' returned by GetProperties sets the column order of every output built from this table.
    ''' </summary>
    Public Shared Function ListToDataTable(Of T)(ByVal list As List(Of T)) As DataTable
        Dim dt As New DataTable()

        For Each info As System.Reflection.PropertyInfo In GetType(T).GetProperties()
            ' DataColumn does not accept a Nullable(Of X) type, so the column uses X instead; for
            ' example, an Integer? property gives an Integer column.
            dt.Columns.Add(New DataColumn(info.Name, GetNullableType(info.PropertyType)))
        Next
        For Each item As T In list
            Dim row As DataRow = dt.NewRow()
            For Each info As System.Reflection.PropertyInfo In GetType(T).GetProperties()
                If Not IsNullableType(info.PropertyType) Then
                    row(info.Name) = info.GetValue(item, Nothing)
                Else
                    row(info.Name) = info.GetValue(item, Nothing)
                End If
            Next
            dt.Rows.Add(row)
        Next
        Return dt
    End Function

    ''' <summary>
    ''' Unwraps Nullable(Of X) to X and returns every other type unchanged, e.g. Date? gives Date
    ''' while String stays String.
    ''' </summary>
    Public Shared Function GetNullableType(ByVal t As Type) As Type
        Dim returnType As Type = t
        If t.IsGenericType AndAlso t.GetGenericTypeDefinition() = GetType(Nullable(Of )) Then
            returnType = Nullable.GetUnderlyingType(t)
        End If
        Return returnType
    End Function

    ''' <summary>
    ''' True for String, any array type and any Nullable(Of X); Or evaluates all three operands, but
    ''' GetGenericTypeDefinition is still reached only through the AndAlso guard.
    ''' </summary>
    Public Shared Function IsNullableType(ByVal type As Type) As Boolean
        Return type = GetType(String) Or type.IsArray Or _
               (type.IsGenericType AndAlso type.GetGenericTypeDefinition() = GetType(Nullable(Of )))
    End Function


    ''' <summary>
    ''' Adding the table to a fresh DataSet requires that it not already belong to another DataSet,
    ''' or ADO.NET throws an ArgumentException. An unnamed table gets a default name from the
    ''' DataSet, which the interop writer then uses as the sheet name.
    ''' </summary>
    Public Shared Function CreateExcelDocument(dt As DataTable, xlsxFilePath As String, sH1text As String) As Boolean
        Dim ds As New DataSet()
        ds.Tables.Add(dt)

        Return CreateExcelFile.CreateExcelDocument(ds, xlsxFilePath, sH1text)
    End Function
    ''' <summary>
    ''' The success path returns True and the catch returns False, so the result tells the caller
    ''' whether the export worked.
    ''' </summary>
    Public Shared Function CreateExcelDocument(ds As DataSet, excelFilename As String, sH1text As String) As Boolean

        ' Everything from starting Excel to the last cell write shares one catch, so a failure
        ' part way through leaves whatever was already created, and the caller only sees False.
        Try
            ' The Excel interop Application (no COM activation by CLSID on Mono: it aborts); if
            ' creation fails, the exception lands in the catch.
            Dim oExcel As Microsoft.Office.Interop.Excel.Application = New Microsoft.Office.Interop.Excel.Application()
            ' Workbooks.Add starts a workbook that already holds Excel's default sheets; each
            ' table's sheet is added alongside them.
            Dim oBook As Microsoft.Office.Interop.Excel.Workbook = oExcel.Workbooks.Add

            For Each dt As DataTable In ds.Tables
                ' Sheet names must be unique within a workbook and are limited by Excel in length
                ' and characters, so a clashing or unacceptable TableName throws here and the
                ' method returns False.
                Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet = oBook.Sheets.Add
                oSheet.Name = dt.TableName

                ' Copy the DataTable to the worksheet
                With oSheet

                    ' Copy the column names to the first row of the worksheet
                    For iCol As Integer = 1 To dt.Columns.Count
                        ' Worksheet cells are 1-based while DataColumnCollection is 0-based, hence
                        ' iCol - 1; the headers fill row 1.
                        .Cells(1, iCol) = dt.Columns(iCol - 1).ColumnName()
                    Next

                    For iRow As Integer = 0 To dt.Rows.Count - 1
                        For iCol As Integer = 0 To dt.Columns.Count - 1
                            ' Data starts at row 2 below the headers, so DataTable row 0, column 0
                            ' lands in worksheet cell (2, 1). Each value is sent as text from
                            ' ToString, so a DBNull becomes an empty string and numbers arrive in
                            ' the current culture's format.
                            .Cells(iRow + 2, iCol + 1) = dt.Rows(iRow).ItemArray(iCol).ToString()
                        Next
                    Next
                End With
            Next

            ' An Excel instance created through interop starts hidden, so showing it is what hands
            ' the populated workbook to the user.
            oExcel.Visible = True

            ' Now do not save - just open it.

            Return True
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine("Failed, exception thrown: " + ex.Message)
            Return False
        End Try
    End Function


#Region "Old Version w/ openXML"
    ''' <summary>
    ''' Adds one WorksheetPart per table to an already opened SpreadsheetDocument and registers each
    ''' under the workbook's Sheets list. The caller must have created the WorkbookPart and its
    ''' Workbook beforehand, since both are dereferenced directly. x counts tables from 1 and
    ''' becomes each sheet's SheetId.
    ''' </summary>
    Private Shared Sub CreateParts(ds As DataSet, spreadsheet As SpreadsheetDocument, sH1text As String)
        Dim x As UInt64 = 1

        For Each dt As DataTable In ds.Tables
            Dim rId As String = "rId" + x.ToString
            Dim sheetName As String = dt.TableName

            Dim worksheetPart As WorksheetPart = spreadsheet.WorkbookPart.AddNewPart(Of WorksheetPart)()
            worksheetPart.Worksheet = New Worksheet()

            Dim wch As Integer = 25
            Dim sr As New Columns
            ' The loop runs to Columns.Count inclusive, so a 3-column table gets 4 Column entries
            ' (Min/Max 1 to 4), each 25 characters wide.
            For col As Integer = 0 To dt.Columns.Count
                Dim xemNewCol As DocumentFormat.OpenXml.Spreadsheet.Column = CustomColumnWidth(col, wch)
                sr.Append(xemNewCol)
            Next

            ' Columns goes in before SheetData because the worksheet schema requires cols to
            ' precede sheetData. SheetData must also exist before the write below, which finds it
            ' with GetFirstChild.
            worksheetPart.Worksheet.Append(sr)
            worksheetPart.Worksheet.AppendChild(New SheetData())

            WriteDataTableToExcelWorksheet(dt, worksheetPart, sH1text)
            worksheetPart.Worksheet.Save()

            ' The Sheets container is created only while handling the first table; later tables
            ' find it with GetFirstChild.
            If (x = 1) Then spreadsheet.WorkbookPart.Workbook.AppendChild(Of Sheets)(New Sheets())

            Dim sheet As New DocumentFormat.OpenXml.Spreadsheet.Sheet
            ' The sheet entry links to its part through the relationship id that AddNewPart
            ' assigned.
            sheet.Id = spreadsheet.WorkbookPart.GetIdOfPart(worksheetPart)
            sheet.SheetId = x
            sheet.Name = dt.TableName
            spreadsheet.WorkbookPart.Workbook.GetFirstChild(Of Sheets)().Append(sheet)
            x += 1
        Next
    End Sub

    ''' <summary>
    ''' Writes a title row, a header row and then one row per DataRow into the SheetData that
    ''' CreateParts appended. Cell references are a name from GetExcelColumnName plus the running
    ''' row number, so column index 2 on row 3 gives "C3".
    ''' </summary>
    Private Shared Sub WriteDataTableToExcelWorksheet(dt As DataTable, worksheetPart As WorksheetPart, sH1text As String)
        Dim worksheet As Worksheet = worksheetPart.Worksheet
        Dim sheetData As SheetData = worksheet.GetFirstChild(Of SheetData)()
        Dim cellValue As String = ""

        '//get max length of columns
        Dim columnCount As Integer = dt.Columns.Count
        ' New Boolean(columnCount) declares an upper bound in VB, so each array holds columnCount
        ' + 1 entries. The extra name lets the title go into column B even for a one-column table.
        Dim isNumericColumn As Boolean() = New Boolean(columnCount) {}
        Dim excelColumnNames As String() = New String(columnCount) {}
        For n As Integer = 0 To columnCount
            excelColumnNames(n) = CreateExcelFile.GetExcelColumnName(n)
        Next

        '//Exploring all columns, setting value and style.
        '// ALSO establish titles
        Dim rowIndex As UInt32 = 1

        Dim hdrRow As New Row
        hdrRow.RowIndex = rowIndex
        sheetData.Append(hdrRow)
        ' Row 1 holds only the sH1text title, placed at B1 with the Header style.
        CreateExcelFile.AppendTextCell(excelColumnNames(1) + rowIndex.ToString(), sH1text, hdrRow, True, WhatStyle.Header)

        Dim headerRow As New Row
        rowIndex += 1
        headerRow.RowIndex = rowIndex
        sheetData.Append(headerRow)

        For col As Integer = 0 To columnCount - 1
            Dim dtColumn As DataColumn = dt.Columns(col)
            CreateExcelFile.AppendTextCell(excelColumnNames(col) + rowIndex.ToString(), dtColumn.ColumnName, headerRow, True, WhatStyle.Header)
            ' Only Decimal and Int32 columns count as numeric; Double, Int64 and every other type
            ' are written as text cells.
            isNumericColumn(col) = (dtColumn.DataType.FullName = "System.Decimal") Or (dtColumn.DataType.FullName = "System.Int32")
        Next

        Dim numericValue As Double = 0
        Dim alt As Boolean

        '//Exploring all row, setting value and style.
        For Each dr As DataRow In dt.Rows
            rowIndex += 1
            Dim newExcelRow As New Row
            newExcelRow.RowIndex = rowIndex
            sheetData.Append(newExcelRow)

            ' Odd row numbers select OddRow and even ones EvenRow. The first data row, number 3,
            ' is therefore OddRow, row 4 is EvenRow, and so on.
            alt = If(rowIndex And 1, True, False)
            For col As Integer = 0 To columnCount - 1
                cellValue = dr.ItemArray(col).ToString()
                '// ... create the cell that will contain the text ...
                If isNumericColumn(col) Then
                    '// ...... and, if the cell contains numeric data ...
                    numericValue = 0
                    ' The value is parsed with the current culture and rewritten with the
                    ' invariant culture, since a numeric cell's value is stored in dot-decimal
                    ' form. A value that fails to parse, including the empty string from DBNull,
                    ' produces no cell, leaving that position empty in the row.
                    If Double.TryParse(cellValue, numericValue) Then
                        cellValue = numericValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
                        '// ......... append a new numeric cell ...
                        CreateExcelFile.AppendNumericCell(excelColumnNames(col) + rowIndex.ToString(), cellValue, newExcelRow)
                    End If
                Else
                    ' Column 0 of a text column gets the Header style, so each data row starts
                    ' with a label cell styled like the headers, while the other text cells
                    ' alternate between OddRow and EvenRow.
                    If col = 0 Then
                        CreateExcelFile.AppendTextCell(excelColumnNames(col) + rowIndex.ToString(), cellValue, newExcelRow, True, WhatStyle.Header)

                    ElseIf alt Then
                        CreateExcelFile.AppendTextCell(excelColumnNames(col) + rowIndex.ToString(), cellValue, newExcelRow, alt, WhatStyle.OddRow)
                    Else
                        CreateExcelFile.AppendTextCell(excelColumnNames(col) + rowIndex.ToString(), cellValue, newExcelRow, alt, WhatStyle.EvenRow)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds a Column element covering exactly one column: zero-based index 0 becomes Min = Max =
    ''' 1, column A, since Open XML column numbers start at 1.
    ''' </summary>
    Private Shared Function CustomColumnWidth(columnIndex As Integer, columnWidth As Double) As Column
        Dim col As Column = New Column()
        col.Min = columnIndex + 1
        col.Max = columnIndex + 1
        col.Width = columnWidth
        col.CustomWidth = True
        Return col
    End Function

    ''' <summary>
    ''' The text is stored directly in the cell's CellValue with type String rather than through a
    ''' shared string table. The style is the WhatStyle value used as a cell format index.
    ''' </summary>
    Public Shared Sub AppendTextCell(cellReference As String, cellStringValue As String, excelRow As Row, IsHeader As Boolean, iStyleIndex As WhatStyle)
        '//Add a new Excel Cell to our Row 
        Dim cell As New Cell() With {
            .CellReference = cellReference,
            .DataType = CellValues.String,
            .StyleIndex = CUInt(iStyleIndex)
        }
        Dim v As New CellValue()
        v.Text = cellStringValue
        cell.AppendChild(v)
        excelRow.AppendChild(cell)
    End Sub

    ''' <summary>
    ''' The caller must pass an invariant-culture number string. No StyleIndex is set, so the cell
    ''' falls back to cell format 0.
    ''' </summary>
    Public Shared Sub AppendNumericCell(cellReference As String, cellStringValue As String, excelRow As Row)
        '//Add a new Excel Cell to our Row 
        Dim cell As New Cell() With {
        .CellReference = cellReference,
        .DataType = CellValues.Number
        }
        Dim v As New CellValue()
        v.Text = cellStringValue
        cell.AppendChild(v)
        excelRow.AppendChild(cell)
    End Sub

    Public Shared Function GetExcelColumnName(columnIndex As Integer) As String
        ' //Convert a zero based column Index into a cell reference 
        'eg GetExcelColumnName(0) should return "A" 
        ' GetExcelColumnName(1) should return "B" 
        ' GetExcelColumnName(25) should return "Z" 
        ' GetExcelColumnName(26) should return "AA" 

        If (columnIndex < 26) Then
            '// 65 is ascii 'A' 
            Return Chr(65 + columnIndex)
        End If

        ' Two-letter names take the first letter from columnIndex \ 26 - 1 and the second from
        ' columnIndex Mod 26. For 27 that gives 'A' (27 \ 26 = 1, minus 1 = 0) and 'B' (27 Mod 26
        ' = 1), so "AB"; index 701 gives "ZZ", the last two-letter name.
        Dim c1 As Char = Chr(65 + (columnIndex \ 26) - 1)
        Dim c2 As Char = Chr((65 + columnIndex Mod 26))
        Return c1 & c2
    End Function

    ''' <summary>
    ''' Opens an existing file in a newly started Excel, shows it, then asks the user where to save
    ''' it. Returns True only when the user confirms the dialog and SaveAs succeeds, and False on
    ''' cancel or on any exception.
    ''' </summary>
    Public Shared Function OpenExcelDocument(excelFilename As String) As Boolean
        Dim bolOK As Boolean = True
        Dim excelApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim objBook As Microsoft.Office.Interop.Excel.Workbook = Nothing

        Try
            ' The COM type is resolved from the CLSID in the Guid and created through Activator,
            ' then used late-bound as an Excel Application. If the class cannot be created, the
            ' exception goes to the catch.
            Dim excelClsid As New Guid("00024500-0000-0000-C000-000000000046")
            Dim typ As Type = Type.GetTypeFromCLSID(excelClsid)

            excelApp = Activator.CreateInstance(typ)
            objBook = excelApp.Workbooks.Open(excelFilename)
            excelApp.Visible = True

            'Ask for file location and SaveAs excel document
            Using dialogSaveFile = New SaveFileDialog()
                dialogSaveFile.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                dialogSaveFile.Filter = "Microsoft Excel Worksheet (*.xlsx)|*.xlsx|All files (*.*)|*.*"
                ' The default file name is a fixed prefix plus the current local time as digits
                ' for month, day, two-digit year, 12-hour hour, minutes and seconds.
                Dim sDefaultFileName As String = "AppointExportOn_" + Now.ToString("MMddyyhhmmss")
                dialogSaveFile.FileName = sDefaultFileName
                dialogSaveFile.FilterIndex = 1
                dialogSaveFile.RestoreDirectory = True
                ' OverwritePrompt is set to False here and not changed afterwards, so the branch
                ' below always takes the opened file's name for the window lookup.
                dialogSaveFile.OverwritePrompt = False

                Dim filesaved As String
                If dialogSaveFile.ShowDialog() = DialogResult.OK Then
                    ' Code to save the file

                    If Not dialogSaveFile.OverwritePrompt Then
                        ' The Excel window title shows the workbook that was opened, not the path
                        ' picked in the dialog, which is why the original file name is matched.
                        filesaved = System.IO.Path.GetFileNameWithoutExtension(excelFilename)
                    Else
                        filesaved = System.IO.Path.GetFileNameWithoutExtension(dialogSaveFile.FileName)
                    End If
                    ' Brings the matching Excel process window to the foreground before the
                    ' workbook is activated and saved.
                    Call ActivateDocumentWindow(filesaved)

                    objBook.Activate()
                    ' SaveAs writes to the path chosen in the dialog, and the open workbook then
                    ' refers to that file. xlNoChange keeps the current access mode.
                    objBook.SaveAs(dialogSaveFile.FileName, AccessMode:=Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange)
                Else
                    MessageBox.Show("The Excel export document has not been saved. If you want to save the document, please select from the menu 'File->Save As' in Excel.")
                    filesaved = System.IO.Path.GetFileNameWithoutExtension(excelFilename)
                    Call ActivateDocumentWindow(filesaved)
                    objBook.Activate()

                    ' Cancelling still leaves the workbook open in Excel, but the result is False
                    ' because nothing was saved.
                    bolOK = False
                End If
            End Using
            Return bolOK

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine("Failed, exception thrown: " + ex.Message)
            Return False
        Finally
            ' Clearing the references leaves Excel itself running, since Quit is not called on
            ' either path, so the workbook stays open for the user.
            objBook = Nothing
            excelApp = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Scans every running process for a main window title containing both the document name and
    ''' "Microsoft Excel". It activates the first match by process id and stops; processes without a
    ''' window have an empty title and are skipped, and if nothing matches, nothing happens.
    ''' </summary>
    Private Shared Sub ActivateDocumentWindow(strDocName As String)
        Dim processlist As Process() = Process.GetProcesses()
        For Each theprocess As Process In processlist
            If theprocess.MainWindowTitle.ToString <> "" Then
                If theprocess.MainWindowTitle.ToString.Contains(strDocName) And theprocess.MainWindowTitle.ToString.Contains("Microsoft Excel") Then
                    Dim theprocessID As Integer = theprocess.Id
                    AppActivate(theprocessID)
                    Exit Sub
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Opens the file in a new visible Excel and leaves it open for the user; unlike
    ''' OpenExcelDocument, it returns nothing and rethrows failures.
    ''' </summary>
    Public Shared Sub DisplayExcelFile(excelFilename As String)
        Dim excelApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim excelWkBk As Microsoft.Office.Interop.Excel.Workbook
        Dim excelWkBks As Microsoft.Office.Interop.Excel.Workbooks = Nothing
        excelWkBk = Nothing

        Try
            Dim excelClsid As New Guid("00024500-0000-0000-C000-000000000046")
            Dim typ As Type = Type.GetTypeFromCLSID(excelClsid)

            excelApp = Activator.CreateInstance(typ)
            excelApp.Visible = True
            excelWkBks = excelApp.Workbooks
            excelWkBk = excelWkBks.Open(excelFilename)
        Catch ex As Exception
            ' On failure, whatever was already created is closed or quit, and the bare Throw then
            ' rethrows the exception with its original stack.
            If excelWkBk IsNot Nothing Then excelWkBk.Close()
            If excelApp IsNot Nothing Then excelApp.Quit()
            System.Diagnostics.Trace.WriteLine("Failed, exception thrown: " + ex.Message)
            Throw

        Finally
            excelWkBk = Nothing
            excelApp = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Uses the same DataSet wrapping as the DataTable CreateExcelDocument overload, so the table
    ''' must not already belong to another DataSet.
    ''' </summary>
    Public Shared Function CreateXMLDocument(dt As DataTable, xlsxFilePath As String, sDir As String, sH1text As String) As Boolean
        Dim ds As New DataSet()
        ds.Tables.Add(dt)

        Return CreateExcelFile.CreateXMLDocument(ds, xlsxFilePath, sDir, sH1text)
    End Function

    ''' <summary>
    ''' Builds an HTML page as an XmlDocument: a head with a title and the style text from
    ''' CreateCSS, and a body with an h1 of sH1text and one table that receives the rows of each
    ''' DataTable in turn. Returns True after saving to excelFilename, or False after logging any
    ''' exception.
    ''' </summary>
    Public Shared Function CreateXMLDocument(ds As DataSet, excelFilename As String, sDir As String, sH1text As String) As Boolean
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'generate xml
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim doc As New Xml.XmlDocument

        'Path of the css file for the Print view.
        Dim sPrintCSS = sDir + "SchedPrint.css"

        Try
            Dim documentRoot As XmlElement = doc.CreateElement("html")
            doc.AppendChild(documentRoot)

            '<link rel="stylesheet" type="text/css" href="theme.css">
            Dim sb As New System.Text.StringBuilder()
            sb.Append("rel")
            sb.Append(String.Format("{0}stylesheet{1} type={2}text/css{3} ", """"c, """"c, """"c, """"c))
            sb.Append(String.Format("href={0}{1}{2} ", """"c, sPrintCSS, """"c))


            '=== HEAD ===
            Dim headElt As XmlElement = doc.CreateElement("head")
            documentRoot.AppendChild(headElt)

            Dim titleElt As XmlElement = doc.CreateElement("title")
            titleElt.AppendChild(doc.CreateTextNode("Appointments"))
            headElt.AppendChild(titleElt)

            Dim CSS = New CreateCSS()
            Dim sCSS As String = CSS.GetMyCSS()

            Dim cssStyle As XmlElement = doc.CreateElement("style")
            ' The style text goes in as a text node, so markup characters in it are escaped on
            ' save rather than interpreted.
            cssStyle.AppendChild(doc.CreateTextNode(sCSS))
            headElt.AppendChild(cssStyle)

            '=== BODY ===
            Dim bodyElt As XmlElement = doc.CreateElement("body")
            documentRoot.AppendChild(bodyElt)

            'Create the Header
            Dim header As XmlElement = doc.CreateElement("h1")
            header.AppendChild(doc.CreateTextNode(sH1text))
            bodyElt.AppendChild(header)

            'Create the table
            Dim tbl As XmlElement = doc.CreateElement("table")
            tbl.SetAttribute("class", "t1")
            bodyElt.AppendChild(tbl)

            Dim x As UInt64 = 1
            Dim wch As Integer = 25

            ' All DataTables share the one table element; each adds its own header row of th cells
            ' followed by its data rows.
            For Each dt As DataTable In ds.Tables

                Dim colCount As UInt32 = 1
                Dim colmax As Integer = dt.Columns.Count
                Dim sr As XmlElement
                'create header tr
                sr = doc.CreateElement("tr")
                tbl.AppendChild(sr)

                For col As Integer = 0 To colmax - 1
                    Dim dtColumn As DataColumn = dt.Columns(col)

                    Dim theval As String = ""
                    If Not IsDBNull(dtColumn.ColumnName) Then
                        theval = dtColumn.ColumnName
                    End If

                    '// ... create th element.
                    Dim th As XmlElement = doc.CreateElement("th")

                    th.AppendChild(doc.CreateTextNode(theval))

                    '// Add the cell to the header row
                    sr.AppendChild(th)
                Next

                '// ====================================================
                '// MAIN PROCESS TO create the rows in the table
                Dim altSet As Boolean = False
                ' altSet and altcounter are declared with initializers inside the loop body, so
                ' striping restarts for each DataTable. The first data row is plain, the second
                ' gets class alt, the third is plain again, and so on.
                Dim altcounter As Integer = 1 'This is for alternating rows.

                For Each dr As DataRow In dt.Rows

                    Dim tr As XmlElement

                    '//Create tr elements
                    tr = doc.CreateElement("tr")
                    tbl.AppendChild(tr)

                    If altSet Then
                        ' Rows marked alt are coloured by the table tr.alt td rule in CreateCSS.
                        tr.SetAttribute("class", "alt")
                    End If

                    '//Setting the value and style
                    For Each itm As Object In dr.ItemArray
                        Dim cellValue As String = ""

                        If Not IsDBNull(itm) Then
                            ' Non-string values pass through VB's conversion to String, so numbers
                            ' and dates come out in the current culture. A value it cannot convert
                            ' throws, and the whole export ends in the catch with False; DBNull
                            ' leaves an empty cell.
                            cellValue = CType(itm, String)
                        End If

                        Dim td As XmlElement = doc.CreateElement("td")
                        td.AppendChild(doc.CreateTextNode(cellValue))
                        tr.AppendChild(td)
                    Next


                    '// Alternating for css
                    If altcounter = 1 Then
                        altSet = True  'This will be added on the next loop
                        altcounter = altcounter + 1
                    Else
                        altSet = False
                        altcounter = 1
                    End If
                Next

            Next


            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            doc.Save(excelFilename)

            Trace.WriteLine("Successfully created: " + excelFilename)

            Return True
        Catch ex As Exception
            Trace.WriteLine("Failed, exception thrown: " + ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Re-indents an XML string with four spaces per level by loading it into an XmlDocument and
    ''' saving it through an indenting XmlTextWriter into a StringWriter. Malformed input makes
    ''' LoadXml throw, and nothing here catches it.
    ''' </summary>
    Private Shared Function PrettyXML(XMLString As String) As String
        Dim stringWriter = New StringWriter()
        Dim xmlTextWriter = New XmlTextWriter(stringWriter)
        xmlTextWriter.Formatting = Formatting.Indented
        xmlTextWriter.Indentation = 4 'This is optional. Defaults to 2

        Dim xmlDoc As New XmlDocument()
        xmlDoc.LoadXml(XMLString)

        xmlDoc.Save(xmlTextWriter)
        Return stringWriter.ToString()
    End Function

    ''' <summary>
    ''' Holds the fixed print style sheet that CreateXMLDocument embeds in the page head.
    ''' </summary>
    Private Class CreateCSS
        Public Property MyCSS
        ''' <summary>
        ''' Returns the same literal style text on every call and also stores it in the property's
        ''' backing field, so MyCSS holds the text only after the first call.
        ''' </summary>
        Public Function GetMyCSS() As String
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'create targeted print style for the xml
            Dim sCss As String = "  body {background-color:white} " + _
            "  h1   {color:blue} " + _
            "  p    {color:green} table { " & _
                "    font-family: ""Trebuchet MS"", Arial, Helvetica, sans-serif; " & _
                "    width: 100%; " & _
                "    border-collapse: collapse; " & _
                "} " & _
            "table td, #customers th { " & _
                "    font-size: 1em; " & _
                "    border: 1px solid #98bf21; " & _
                "    width: 125px; " & _
                "    padding: 3px 7px 2px 7px; " & _
                "} " & _
            "table th { " & _
                "    font-size: 1.1em; " & _
                "    text-align: left; " & _
                "    padding-top: 5px; " & _
                "    padding-bottom: 4px; " & _
                "    background-color: #A7C942; " & _
                "    color: #ffffff; " & _
                "} " & _
                "table tr.alt td { " & _
                "    color: #000000; " & _
                "    background-color: #EAF2D3; " & _
            "} "

            ' _MyCSS is the backing field VB generates for the MyCSS auto-property.
            _MyCSS = sCss

            Return sCss

        End Function

    End Class
#End Region

#Region "Newinterop library"
    ''' <summary>
    ''' Works like ListToDataTable, but DeclaredOnly, Instance and Public limit the columns to
    ''' public instance properties declared on T itself, leaving out inherited and static ones. The
    ''' row loop uses the same flags, so values stay aligned with their columns.
    ''' </summary>
    Public Shared Function ListToDataTableWHeaders(Of T)(ByVal list As List(Of T)) As DataTable
        Dim dt As New DataTable()

        For Each info As System.Reflection.PropertyInfo In GetType(T).GetProperties(BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.Public)
            dt.Columns.Add(New DataColumn(info.Name, GetNullableType(info.PropertyType)))
        Next
        For Each item As T In list
            Dim row As DataRow = dt.NewRow()
            For Each info As System.Reflection.PropertyInfo In GetType(T).GetProperties(BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.Public)
                If Not IsNullableType(info.PropertyType) Then
                    row(info.Name) = info.GetValue(item, Nothing)
                Else
                    row(info.Name) = info.GetValue(item, Nothing)
                End If
            Next
            dt.Rows.Add(row)
        Next
        Return dt
    End Function

    ''' <summary>
    ''' Opens Sample.xlsx from the current working directory for editing, adds a header and footer
    ''' to its first worksheet part and saves the workbook; leaving the Using block disposes the
    ''' document.
    ''' </summary>
    Private Shared Sub MainOne(ByVal args As String())
        Using excelDoc As SpreadsheetDocument = SpreadsheetDocument.Open("Sample.xlsx", True)
            AddHeader(excelDoc)
            excelDoc.WorkbookPart.Workbook.Save()
        End Using
    End Sub

    Private Shared Sub AddHeader(excelDoc As SpreadsheetDocument)
        ' ElementAt(0) throws when the workbook has no worksheet parts.
        Dim workSheet = excelDoc.WorkbookPart.WorksheetParts.ElementAt(0).Worksheet
        AddHeader(workSheet)
    End Sub

    ''' <summary>
    ''' The header and footer strings use Excel's codes: &amp;C centres the section,
    ''' &amp;"font,style" picks the typeface, and &amp;10 or &amp;9 sets the point size before the
    ''' text. The element is appended after everything already in the worksheet.
    ''' </summary>
    Private Shared Sub AddHeader(sheet As Worksheet)
        Dim headerFooter As DocumentFormat.OpenXml.Spreadsheet.HeaderFooter = New DocumentFormat.OpenXml.Spreadsheet.HeaderFooter()

        Dim oddHeader As OddHeader = New OddHeader()
        oddHeader.Text = "&C&""Verdana,Bold""&10brand new header !"

        Dim oddFooter As OddFooter = New OddFooter()
        oddFooter.Text = "&C&""Algerian,Bold""&9this is footer area"

        headerFooter.Append(oddHeader)
        headerFooter.Append(oddFooter)

        sheet.Append(headerFooter)
    End Sub


    ''' <summary>
    ''' Builds a stylesheet whose CellFormats list supplies the style indices that cells refer to.
    ''' Positions 8, 9 and 10 are the ones named in WhatStyle: each is left/top aligned with
    ''' wrapping and the thin border, using fills 3, 4 and 5 respectively, with font 3 for position
    ''' 8.
    ''' </summary>
    Private Shared Function GenerateStyleSheet() As DocumentFormat.OpenXml.Spreadsheet.Stylesheet
        ' Fonts are 0 regular, 1 bold and 2 italic, all 11-point Calibri, and 3 is 12-point Times
        ' New Roman. Fills 0 (None) and 1 (Gray125) are the two entries spreadsheet readers
        ' reserve at those positions, so the solid fills start at index 2. Border 0 is empty and
        ' border 1 is thin on all four sides. Reordering any list shifts every index that refers
        ' to it, including WhatStyle.
        Return New Stylesheet(New Fonts(New Font(New FontSize() With {.Val = 11},
                                    New Color() With {.Rgb = New HexBinaryValue() With {.Value = "000000"}},
                                    New FontName() With {.Val = "Calibri"}),
                                    New Font(New Bold(),
                                    New FontSize() With {.Val = 11},
                                    New Color() With {.Rgb = New HexBinaryValue() With {.Value = "000000"}},
                                    New FontName() With {.Val = "Calibri"}),
                                    New Font(New Italic(),
                                    New FontSize() With {.Val = 11},
                                    New Color() With {.Rgb = New HexBinaryValue() With {.Value = "000000"}},
                                    New FontName() With {.Val = "Calibri"}),
                                    New Font(New FontSize() With {.Val = 12},
                                    New Color() With {.Rgb = New HexBinaryValue() With {.Value = "000000"}},
                                    New FontName() With {.Val = "Times New Roman"})),
                    New Fills(New Fill(New PatternFill() With {.PatternType = PatternValues.None}),
         New Fill(New PatternFill() With {.PatternType = PatternValues.Gray125}),
         New Fill(New PatternFill(New ForegroundColor() With {.Rgb = New HexBinaryValue() With {.Value = "FFFFFF9A"}}) With {.PatternType = PatternValues.Solid}),
         New Fill(New PatternFill(New ForegroundColor() With {.Rgb = New HexBinaryValue() With {.Value = "FF89A489"}}) With {.PatternType = PatternValues.Solid}),
         New Fill(New PatternFill(New ForegroundColor() With {.Rgb = New HexBinaryValue() With {.Value = "FFC2F0C2"}}) With {.PatternType = PatternValues.Solid}),
         New Fill(New PatternFill(New ForegroundColor() With {.Rgb = New HexBinaryValue() With {.Value = "FFFFFFFF"}}) With {.PatternType = PatternValues.Solid})),
                    New Borders(New Border(New LeftBorder(), New RightBorder(), New TopBorder(), New BottomBorder(), New DiagonalBorder()), New Border(New LeftBorder(New Color() With {.Auto = True}) With {.Style = BorderStyleValues.Thin}, New RightBorder(New Color() With {.Auto = True}) With {.Style = BorderStyleValues.Thin}, New TopBorder(New Color() With {.Auto = True}) With {.Style = BorderStyleValues.Thin}, New BottomBorder(New Color() With {.Auto = True}) With {.Style = BorderStyleValues.Thin}, New DiagonalBorder())), New CellFormats(
            New CellFormat() With {.FontId = 0, .FillId = 0, .BorderId = 0},
            New CellFormat() With {.FontId = 1, .FillId = 0, .BorderId = 0, .ApplyFont = True},
            New CellFormat() With {.FontId = 2, .FillId = 0, .BorderId = 0, .ApplyFont = True},
            New CellFormat() With {.FontId = 3, .FillId = 0, .BorderId = 0, .ApplyFont = True},
            New CellFormat() With {.FontId = 0, .FillId = 2, .BorderId = 0, .ApplyFill = True},
            New CellFormat(New Alignment() With {
                    .Horizontal = HorizontalAlignmentValues.Center,
                    .Vertical = VerticalAlignmentValues.Center}) With {.FontId = 0, .FillId = 0, .BorderId = 0, .ApplyAlignment = True},
            New CellFormat() With {.FontId = 0, .FillId = 0, .BorderId = 1, .ApplyBorder = True},
            New CellFormat(New Alignment() With {
                .Horizontal = HorizontalAlignmentValues.Left,
                .Vertical = VerticalAlignmentValues.Top,
                .WrapText = True}) With {.FontId = 0, .FillId = 2, .BorderId = 1, .ApplyAlignment = True},
            New CellFormat(New Alignment() With {.Horizontal = HorizontalAlignmentValues.Left,
                                                .Vertical = VerticalAlignmentValues.Top,
                                                .WrapText = True}) With {.FontId = 3, .FillId = 3, .BorderId = 1, .ApplyAlignment = True},
        New CellFormat(New Alignment() With {.Horizontal = HorizontalAlignmentValues.Left,
                     .Vertical = VerticalAlignmentValues.Top,
                     .WrapText = True}) With
            {.FontId = 0, .FillId = 4, .BorderId = 1, .ApplyAlignment = True},
            New CellFormat(New Alignment() With {.Horizontal = HorizontalAlignmentValues.Left,
                     .Vertical = VerticalAlignmentValues.Top,
                     .WrapText = True}) With
            {.FontId = 0, .FillId = 5, .BorderId = 1, .ApplyAlignment = True})
        )

    End Function

#End Region

    ''' <summary>
    ''' The values are positions in the CellFormats list built by GenerateStyleSheet and are written
    ''' as StyleIndex by AppendTextCell; they pick those formats only when that stylesheet is the
    ''' workbook's.
    ''' </summary>
    Public Enum WhatStyle As Integer
        Header = 8
        OddRow = 9
        EvenRow = 10
    End Enum

End Class
