' Builds Excel workbooks with the Open XML SDK and streams row data into their worksheet parts.
' CreateSpreadsheetWorkbook makes a file with one sheet and a stylesheet, and InsertWorksheet adds
' further empty sheets, so the worksheet parts that the export paths fill must exist before export
' starts. ExportContentsToExcelUsingCSV reads a CSV file line by line, splits each line with
' SplitCsvLine and writes every field as a text cell. AppendDataFromGridView writes grid rows
' through a writer the class keeps open between calls, using shared counters and flags to write
' headers once and to move to the next sheet part when a sheet is full. The public methods catch
' exceptions and log them through WriteToLog.
Imports System.IO, System.Data, System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.Text, System.Windows.Forms
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Partial Public Class CustomExcelExport

    ''' <summary>
    ''' Creates a SpreadSheet WorkBook.
    ''' </summary>
    ''' <param name="filepath"></param>
    ''' <remarks></remarks>
    Public Sub CreateSpreadsheetWorkbook(ByVal filepath As String)
        ' Creates the file with a single worksheet part, registered in Sheets as id 1, then adds a
        ' stylesheet part; the package is written out when Close runs.
        Try
            ' Create a spreadsheet document by supplying the filepath.
            ' By default, AutoSave = true, Editable = true, and Type = xlsx.
            Dim spreadsheetDocument As SpreadsheetDocument =
                        SpreadsheetDocument.Create(filepath, SpreadsheetDocumentType.Workbook)

            ' Add a WorkbookPart to the document.
            Dim workbookpart As WorkbookPart = spreadsheetDocument.AddWorkbookPart()
            workbookpart.Workbook = New Workbook()

            ' Add a WorksheetPart to the WorkbookPart.
            Dim worksheetPart As WorksheetPart = workbookpart.AddNewPart(Of WorksheetPart)()
            worksheetPart.Worksheet = New Worksheet(New SheetData())

            ' Add Sheets to the Workbook.
            Dim sheets As Sheets = spreadsheetDocument.WorkbookPart.Workbook.AppendChild(Of Sheets)(New Sheets())

            ' Append a new worksheet and associate it with the workbook.
            Dim sheet As New Sheet()
            ' The Sheet entry links to the worksheet part only through this relationship id;
            ' without it the workbook would list a sheet that has no content part.
            sheet.Id = spreadsheetDocument.WorkbookPart.GetIdOfPart(worksheetPart)
            sheet.SheetId = 1
            ' SheetId.ToString gives "1", so the name is "Sheet1"; InsertWorksheet names later
            ' sheets with the same pattern.
            sheet.Name = "Sheet" & sheet.SheetId.ToString
            sheets.Append(sheet)

            workbookpart.Workbook.Save()

            Dim workbookStylesPart As WorkbookStylesPart = workbookpart.AddNewPart(Of WorkbookStylesPart)()
            workbookStylesPart.Stylesheet = CreateStylesheet()
            workbookStylesPart.Stylesheet.Save()

            'Close the document handle.
            spreadsheetDocument.Close()

        Catch ex As Exception
            ' In a VB Catch block Err is filled from the caught exception, so its number and
            ' description describe this failure; the method returns without rethrowing.
            WriteToLog(Err.Number, Err.Description, MODULE_NAME, "CreateSpreadsheetWorkbook")
        End Try
    End Sub

    ''' <summary>
    ''' Insert a Worksheet.
    ''' </summary>
    ''' <param name="docName"></param>
    ''' <remarks></remarks>
    Public Sub InsertWorksheet(ByVal docName As String)
        ' Opens the existing file for editing, adds an empty worksheet part and registers it in
        ' Sheets; the Using block saves and closes the package on exit.
        Try
            ' Open the document for editing.
            Using spreadSheet As SpreadsheetDocument = SpreadsheetDocument.Open(docName, True)
                ' Add a new worksheet part to the workbook.
                Dim newWorksheetPart As WorksheetPart = spreadSheet.WorkbookPart.AddNewPart(Of WorksheetPart)()
                newWorksheetPart.Worksheet = New Worksheet(New SheetData())
                newWorksheetPart.Worksheet.Save()

                Dim sheets As Sheets = spreadSheet.WorkbookPart.Workbook.GetFirstChild(Of Sheets)()
                Dim relationshipId As String = spreadSheet.WorkbookPart.GetIdOfPart(newWorksheetPart)

                ' Get a unique ID for the new worksheet.
                Dim sheetId As UInteger = 1
                ' The new id is one past the highest existing SheetId, not the count: with ids 1,
                ' 2 and 5 the new sheet gets 6 and the name "Sheet6", so ids stay unique even
                ' after sheets were removed. With no sheets the id stays 1.
                If sheets.Elements(Of Sheet).Count > 0 Then
                    sheetId = sheets.Elements(Of Sheet).Select(Function(s) s.SheetId.Value).Max() + 1
                End If

                ' Give the new worksheet a name.
                Dim sheetName As String = "Sheet" & sheetId

                ' Append the new worksheet and associate it with the workbook.
                Dim sheet As New Sheet() With {
                    .Id = relationshipId,
                    .SheetId = sheetId,
                    .Name = sheetName
                }
                sheets.Append(sheet)
                ' The worksheet itself was saved when created; this save stores the new entry in
                ' the Sheets list.
                spreadSheet.WorkbookPart.Workbook.Save()
            End Using
        Catch ex As Exception
            WriteToLog(Err.Number, Err.Description, MODULE_NAME, "InsertWorksheet")
        End Try
    End Sub

    ''' <summary>
    ''' Insert a row and Data into a Excel sheet
    ''' </summary>
    ''' <param name="CsvFileName">The CSV file whose lines become the rows of the workbook at
    ''' InputFileName.</param>
    ''' <remarks></remarks>
    Public Sub ExportContentsToExcelUsingCSV(ByVal CsvFileName As String)
        ' i counts CSV lines written to the current sheet and W is the index of the worksheet part
        ' being filled.
        Dim i As Long = 0
        Dim k As Long = 0
        Dim W As Long = 0
        Try
            ' The target is the workbook named by the class's InputFileName; its existing
            ' worksheet parts are filled in the order WorksheetParts returns them, starting at
            ' index 0.
            Using spreadsheetDocument As SpreadsheetDocument = SpreadsheetDocument.Open(InputFileName, True)
                Dim workbookPart As WorkbookPart = spreadsheetDocument.WorkbookPart
                Dim worksheetParts = New List(Of WorksheetPart)
                worksheetParts = workbookPart.WorksheetParts.Select(Function(p) p).ToList()
                Dim worksheetPart As WorksheetPart
                If (worksheetParts.Count > 0) Then
                    worksheetPart = worksheetParts(W)
                End If
                ' OpenXmlWriter.Create on a part replaces the part's content, so whatever the
                ' sheet held is overwritten by the streamed Worksheet and SheetData elements,
                ' which stay open until the end or a sheet switch.
                Dim writer As OpenXmlWriter = OpenXmlWriter.Create(worksheetPart)
                writer.WriteStartElement(New Worksheet)
                writer.WriteStartElement(New SheetData)

                Using sr As StreamReader = New StreamReader(CsvFileName)

                    While sr.EndOfStream = False
                        Dim row As Row = New Row
                        ' Each CSV line opens one Row element that is closed after its cells; an
                        ' empty line gives no fields and so writes an empty row.
                        writer.WriteStartElement(row)

                        Dim strLine As String = sr.ReadLine
                        ' Empty fields are kept, so a line "a,,b" gives three cells and "b" lands
                        ' in the third column. Commas inside quotes stay in the value.
                        Dim fields As IEnumerable(Of String) = SplitCsvLine(strLine)

                        For Each field As String In fields
                            Dim c As Cell = New Cell()
                            ' Every field is stored as a text cell, so numeric values in the CSV
                            ' appear as text in Excel.
                            c.DataType = CellValues.String
                            Dim v As CellValue = New CellValue()
                            v.Text = field
                            c.Append(v)
                            writer.WriteElement(c)
                        Next
                        i = i + 1
                        ' After 1,000,000 lines the output moves to the next worksheet part; if
                        ' there is none, the export logs and returns, and the remaining lines are
                        ' not written.
                        If i >= 1000000 Then
                            Dim idOfPart As String = workbookPart.GetIdOfPart(worksheetPart)
                            W = W + 1
                            i = 0
                            If (W > 0 AndAlso worksheetParts.Count > W) Then
                                i = 0
                                worksheetPart = worksheetParts(W)
                                writer.WriteEndElement()
                                writer.WriteEndElement()
                                writer.Close()
                                writer = OpenXmlWriter.Create(worksheetPart)
                                writer.WriteStartElement(New Worksheet)
                                writer.WriteStartElement(New SheetData)
                                ' A new Row is opened so that the end-element call after this
                                ' block, which closes the current line's row, has an element to
                                ' close on the new sheet.
                                writer.WriteStartElement(New Row())
                            Else
                                WriteToLog(Err.Number, "Exiting since there are no more sheets to fill data", MODULE_NAME, "ExportContentsToExcelUsingCSV")
                                writer.WriteEndElement()
                                writer.WriteEndElement()
                                writer.WriteEndElement()
                                writer.Close()
                                Return
                            End If
                        End If
                        writer.WriteEndElement()
                    End While

                End Using

                ' Closes SheetData and Worksheet; the writer is closed before the Using block
                ' disposes the document so the part's stream is complete.
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.Close()

            End Using
        Catch ex As Exception
            WriteToLog(Err.Number, Err.Description, MODULE_NAME, "ExportContentsToExcelUsingCSV")
        End Try
    End Sub

    ''' <summary>
    ''' Splits one CSV line on commas that are outside double quotes. Two quotes inside a quoted
    ''' section give one literal quote, so the line "x""y",z yields x"y and z. Empty fields are
    ''' kept, so a,  yields a and an empty string, while a null or empty line yields no fields at
    ''' all.
    ''' </summary>
    Private Shared Function SplitCsvLine(ByVal line As String) As List(Of String)
        Dim result As New List(Of String)
        If String.IsNullOrEmpty(line) Then
            Return result
        End If
        Dim current As New StringBuilder
        Dim inQuotes As Boolean = False
        Dim idx As Integer = 0
        While idx < line.Length
            Dim ch As Char = line(idx)
            If inQuotes Then
                If ch = """"c Then
                    If idx + 1 < line.Length AndAlso line(idx + 1) = """"c Then
                        current.Append(""""c)
                        idx += 1
                    Else
                        inQuotes = False
                    End If
                Else
                    current.Append(ch)
                End If
            ElseIf ch = """"c Then
                ' A quote outside a quoted section opens one even in mid-field, and the quote
                ' characters themselves are dropped: ab"c,d"e gives the single field abc,de.
                inQuotes = True
            ElseIf ch = ","c Then
                result.Add(current.ToString())
                current.Length = 0
            Else
                current.Append(ch)
            End If
            idx += 1
        End While
        ' The last field is added after the loop, which is why a line ending with a comma yields a
        ' trailing empty field.
        result.Add(current.ToString())
        Return result
    End Function

    ''' <summary>
    ''' Sets the per-sheet row limit from the format name; "XLS" and "XLSX" both give 1048576, and
    ''' any other value leaves rowsPerSheet as it was. The ByRef argument is not changed.
    ''' </summary>
    Public Sub GetRowsPerSheetInfo(ByRef XLSFormat As String)
        Try
            Select Case XLSFormat
                Case "XLS"
                    rowsPerSheet = 1048576
                Case "XLSX"
                    rowsPerSheet = 1048576
            End Select
        Catch ex As Exception
            WriteToLog(Err.Number, Err.Description, MODULE_NAME, "GetRowsPerSheetInfo")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the product line, the report headers, the column headers and the rows of the grid
    ''' into the current worksheet through the OpenXML writer.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AppendDataFromGridView(ByVal grd As DataGridView)
        ' Reused buffer for each cell's text, cleared after every cell.
        Dim sbTableConstruction As New StringBuilder

        Try
            Dim objRow As Row
            Dim objCellValue As CellValue
            Dim objRowForHeader As Row


            Dim objCell As Cell
            ' The product line and a blank row are written only on the first call, so repeated
            ' calls append to the same sheet without repeating them; rowCounter grows by 2.
            If Not productInfoWritten Then
                productInfoWritten = True


                objRow = New Row()
                writer.WriteStartElement(objRow)

                objCell = New Cell()
                objCell.DataType = CellValues.String
                objCellValue = New CellValue
                ' The text joins the product name, version and the current date and time,
                ' converted to a string by the concatenation.
                objCellValue.Text = Productname & " v" & productVersion & " , " & Date.Now
                objCell.Append(objCellValue)
                writer.WriteElement(objCell)

                writer.WriteEndElement()

                objRowForHeader = New Row()
                writer.WriteStartElement(objRowForHeader)
                writer.WriteEndElement()
                rowCounter += 2
                objRow = Nothing
                objCellValue = Nothing
                objCell = Nothing
                objRowForHeader = Nothing

            End If

            ' Each ReportHeaders entry becomes its own row holding one cell "key: value", followed
            ' by one blank row; with three entries this adds 4 to rowCounter.
            If Not reportHeadersWritten Then
                reportHeadersWritten = True
                Dim value As String = String.Empty
                Dim objRowForHeaderText As Row
                objRowForHeaderText = New Row()
                Dim cell As Cell
                Dim cellValue As CellValue

                For Each key As String In ReportHeaders.Keys
                    cellValue = New CellValue()
                    objRowForHeader = New Row()
                    cell = New Cell()
                    writer.WriteStartElement(objRowForHeader)
                    ReportHeaders.TryGetValue(key, value)
                    cell.DataType = CellValues.String
                    cellValue.Text = key & ": " & value
                    cell.Append(cellValue)
                    writer.WriteElement(cell)
                    writer.WriteEndElement()
                    rowCounter += 1
                    cellValue = Nothing
                    objRowForHeader = Nothing
                    cell = Nothing
                Next

                writer.WriteStartElement(objRowForHeaderText)
                writer.WriteEndElement()
                rowCounter += 1

                objRowForHeaderText = Nothing


            End If

            ' Column headers come from the HeaderText of every grid column, in column order, and
            ' are written once per sheet; the flag is reset when output moves to a new sheet.
            If Not IsReportInitialized Then
                IsReportInitialized = True
                Dim objRowForColumnHeaders As Row = New Row()
                writer.WriteStartElement(objRowForColumnHeaders)
                For Each colFirst As DataGridViewColumn In grd.Columns
                    objCell = New Cell()
                    objCell.DataType = CellValues.String
                    objCellValue = New CellValue()
                    objCellValue.Text = colFirst.HeaderText.ToString()
                    objCell.Append(objCellValue)
                    writer.WriteElement(objCell)
                    objCell = Nothing
                    objCellValue = Nothing
                Next
                objRowForColumnHeaders = Nothing
                writer.WriteEndElement()
                rowCounter += 1
            End If

            ' The writer must already be open on a worksheet part with Worksheet and SheetData
            ' started, since this method writes Row elements directly.
            For Each row As DataGridViewRow In grd.Rows


                ' Once stopExport is set by the record limit, the remaining grid rows are skipped.
                If Not stopExport Then
                    objRow = New Row()
                    writer.WriteStartElement(objRow)

                    For j As Integer = 0 To grd.Columns.Count - 1

                        If Not DataAvailable Then
                            DataAvailable = True
                        End If

                        objCell = New Cell()
                        objCell.DataType = CellValues.String
                        objCellValue = New CellValue

                        ' Null and DBNull cells become empty text; other values use ToString, so
                        ' every cell is text whatever the value's type.
                        If row.Cells(j).Value Is Nothing OrElse IsDBNull(row.Cells(j).Value) Then
                            sbTableConstruction.Length = 0

                            sbTableConstruction.Append("")
                        Else
                            sbTableConstruction.Append(row.Cells(j).Value.ToString())
                        End If

                        objCellValue.Text = sbTableConstruction.ToString
                        objCell.Append(objCellValue)
                        writer.WriteElement(objCell)
                        sbTableConstruction.Length = 0
                        objCell = Nothing
                        objCellValue = Nothing
                    Next

                    objRow = Nothing
                    rowCounter += 1

                    ' rowCounter counts every row written to the current sheet, including the
                    ' product, report header, blank and column header rows.
                    If rowCounter >= rowsPerSheet Then
                        ' Worked example: with three report headers, the product and blank rows
                        ' (2), header rows and their blank row (4) and the column header row (1)
                        ' take 7 rows, so the first sheet holds 1048569 grid rows before this
                        ' branch runs with rowsPerSheet 1048576.
                        workbookCounter = workbookCounter + 1
                        rowCounter = 0

                        ' A switch happens only if another prepared sheet part exists at the new
                        ' index; otherwise the method logs and returns, and the rest of the grid
                        ' is not written.
                        If workbookCounter > 0 AndAlso sheetParts.Count > workbookCounter Then
                            rowCounter = 0
                            IsReportInitialized = False
                            writer.WriteEndElement()   'This end element statement writes </SheetData>
                            writer.WriteEndElement()   'This end element statement writes </Worksheet>
                            writer.Close()
                            ClearResource()
                            ' The next part is taken from sheetParts by workbookCounter, so sheets
                            ' fill in list order; only the column headers are repeated there, not
                            ' the product or report headers.
                            SheetPart = sheetParts(workbookCounter)
                            writer = OpenXmlWriter.Create(SheetPart)
                            writer.WriteStartElement(New Worksheet)
                            writer.WriteStartElement(New SheetData)

                            If Not IsReportInitialized Then
                                IsReportInitialized = True
                                Dim objRowForColumnHeaders As Row = New Row()
                                writer.WriteStartElement(objRowForColumnHeaders)
                                For Each colFirst As DataGridViewColumn In grd.Columns
                                    objCell = New Cell()
                                    objCell.DataType = CellValues.String
                                    objCellValue = New CellValue()
                                    objCellValue.Text = colFirst.HeaderText.ToString()
                                    objCell.Append(objCellValue)
                                    writer.WriteElement(objCell)
                                    objCell = Nothing
                                    objCellValue = Nothing
                                Next
                                writer.WriteEndElement()
                                rowCounter += 1
                                objRowForColumnHeaders = Nothing
                            End If

                            ' This empty Row is closed by the end-element call after the If block,
                            ' which would otherwise close the data row; the new sheet therefore
                            ' starts with the column header row and one empty row, and rowCounter
                            ' stands at 2.
                            writer.WriteStartElement(New Row())
                            rowCounter += 1

                        Else
                            WriteToLog(Err.Number, "Exiting since there are no more sheets to fill data", MODULE_NAME, "AppendDataFromGridView")
                            writer.WriteEndElement()
                            Return
                        End If

                    End If

                    writer.WriteEndElement()  'End row for data row

                    ' Evaluation mode counts data rows and stops after EVAL_RECORD_COUNT of them;
                    ' the row is already closed before Exit Sub, so the writer stays balanced for
                    ' the caller.
                    If IsEval Then
                        EvalCounter = EvalCounter + 1
                        If EvalCounter >= EVAL_RECORD_COUNT Then
                            stopExport = True
                            Exit Sub
                        End If
                    Else
                        ' NFR and Consulting licenses use the same cap unless EVAL_RECORD_COUNT is
                        ' -1, which turns the cap off for them.
                        If LicenseType = "NFR License" Or LicenseType = "Consulting License" Then
                            If EVAL_RECORD_COUNT <> -1 Then
                                EvalCounter = EvalCounter + 1
                                If EvalCounter >= EVAL_RECORD_COUNT Then
                                    stopExport = True
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If

                    sbTableConstruction.Length = 0

                End If
            Next
        Catch ex As Exception
            ' Any exception ends the current call after logging; rows already streamed remain in
            ' the writer.
            WriteToLog(Err.Number, Err.Description, MODULE_NAME, "AppendDataFromGridView")
        End Try

    End Sub

End Class
