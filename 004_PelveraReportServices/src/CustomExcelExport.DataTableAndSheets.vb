' Streams a DataTable into the open worksheet of a spreadsheet as rows of string cells. Before the
' first data rows it writes a product line, the report header lines and a column-name row once.
' Data rows go through the shared ExcelReportwriter, and dr_counter tracks how many rows the
' current sheet holds. When it reaches ROWS_PER_WORKSHEET, InsertNewSheetAndUpdateSheetsIndex
' closes the document, adds a worksheet, reopens the file and leaves a new writer inside SheetData
' for the next rows. The flags IsProductInfoWritten, IsReportHeadersWritten and
' IsReportInitialized persist between calls, so later calls append data rows only. A routine that
' removes a worksheet by name, along with its defined names and calculation-chain entries, is also
' here.
Imports System.Text
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Partial Public Class CustomExcelExport

    ''' <summary>
    ''' Expects ExcelReportwriter to be open inside a SheetData element, since every element it
    ''' writes is a Row. Errors are logged, not raised, so rows written before a failure remain and
    ''' the caller gets no signal. Worked count: with three ReportHeaders entries, the one-time
    ''' blocks add 2 + 3 + 1 + 1 = 7 to dr_counter before the first data row.
    ''' </summary>
    Public Sub AppendDataFromDataTable(ByVal grd As DataTable)
        ' sb builds each cell's text and is emptied after every cell, so one cell's value never
        ' carries into the next.
        Dim sb As New StringBuilder
        Dim dataCell As Cell
        Try
            ' The product line and a blank spacer row are written once per export, adding two rows
            ' to dr_counter. The flag stops later calls from repeating them.
            If (IsProductInfoWritten = False) Then
                IsProductInfoWritten = True
                Dim row_prodinfo As New Row()
                ExcelReportwriter.WriteStartElement(row_prodinfo)
                dataCell = New Cell()
                dataCell.DataType = CellValues.String
                Dim cellVal As New CellValue()
                ' The text joins Productname, productVersion and the date-time at the moment this
                ' row is written.
                cellVal.Text = Productname & " v" & productVersion & " , " & DateTime.Now
                dataCell.Append(cellVal)
                ExcelReportwriter.WriteElement(dataCell)
                ExcelReportwriter.WriteEndElement()
                'Add space
                Dim row_space_above As New Row()
                ExcelReportwriter.WriteStartElement(row_space_above)
                ExcelReportwriter.WriteEndElement()
                dr_counter = dr_counter + 2
            End If

            'write report headers first
            If (IsReportHeadersWritten = False) Then
                IsReportHeadersWritten = True
                Dim rowHdr As Row
                ' Each ReportHeaders entry becomes its own one-cell row reading "key: value".
                ' TryGetValue finds every key because the keys come from the same dictionary.
                For Each FieldH As String In ReportHeaders.Keys
                    rowHdr = New Row()
                    ExcelReportwriter.WriteStartElement(rowHdr)
                    Dim _value As String = String.Empty
                    ReportHeaders.TryGetValue(FieldH, _value)
                    dataCell = New Cell()
                    dataCell.DataType = CellValues.String
                    Dim cellValue1 As New CellValue()
                    cellValue1.Text = String.Concat(FieldH, ": ", _value)
                    dataCell.Append(cellValue1)
                    ExcelReportwriter.WriteElement(dataCell)
                    ExcelReportwriter.WriteEndElement()
                    dr_counter = dr_counter + 1
                Next
                'add a space here
                Dim row_space_above_cols As Row = New Row()
                ExcelReportwriter.WriteStartElement(row_space_above_cols)
                ExcelReportwriter.WriteEndElement()
                dr_counter = dr_counter + 1

            End If
            'write header
            If IsReportInitialized = False Then
                IsReportInitialized = True
                Dim newRow As Row = New Row()
                ExcelReportwriter.WriteStartElement(newRow)
                For Each dc As DataColumn In grd.Columns
                    dataCell = New Cell()
                    dataCell.DataType = CellValues.String
                    Dim cellVal As CellValue = New CellValue()
                    cellVal.Text = dc.ColumnName.ToString()
                    dataCell.Append(cellVal)
                    ExcelReportwriter.WriteElement(dataCell)
                Next
                ExcelReportwriter.WriteEndElement()
                dr_counter = dr_counter + 1
            End If
            ' Once dataviewDisposed is set, every remaining row is skipped, in this call and in
            ' any later one.
            For Each dr As DataRow In grd.Rows
                If (dataviewDisposed = False) Then
                    Dim newRow As Row = New Row()
                    ExcelReportwriter.WriteStartElement(newRow)
                    ' Cells are written in column order, all as strings, whatever the column's
                    ' data type.
                    For colIndex As Integer = 0 To grd.Columns.Count - 1
                        ' DataAvailable stays true once set, so it records only that at least one
                        ' data cell reached the sheet.
                        If (DataAvailable = False) Then
                            DataAvailable = True
                        End If
                        dataCell = New Cell()
                        dataCell.DataType = CellValues.String
                        Dim cellVal As CellValue = New CellValue()
                        If (IsDBNull(dr(colIndex).ToString())) Then
                            sb.Length = 0
                            sb.Append("")
                        Else
                            sb.Append(dr(colIndex).ToString())
                        End If
                        cellVal.Text = sb.ToString()
                        dataCell.Append(cellVal)
                        ExcelReportwriter.WriteElement(dataCell)
                        sb.Length = 0
                    Next
                    dr_counter = dr_counter + 1
                    ' Every row on the current sheet counts toward the limit, title, product and
                    ' header rows too.
                    If dr_counter >= ROWS_PER_WORKSHEET Then
                        ' Crossing the limit ends this worksheet. The row just written stays on
                        ' the old sheet, and the later rows go to the sheet at position
                        ' sheet_counter in Items.
                        Dim id As String = workbookPart.GetIdOfPart(worksheetPartItem)
                        sheet_counter += 1
                        dr_counter = 0
                        ' A new sheet is used only while Items has an entry at index
                        ' sheet_counter. For example, with three entries and sheet_counter now 3,
                        ' the method logs and returns.
                        If sheet_counter > 0 AndAlso Items.Count > sheet_counter Then
                            ' The open data Row and the SheetData are closed before the writer is
                            ' closed. The writer must be finished before
                            ' InsertNewSheetAndUpdateSheetsIndex closes and reopens the file.
                            dr_counter = 0
                            ' Resetting this flag makes the block below write the column-name row
                            ' at the top of the new sheet.
                            IsReportInitialized = False
                            ExcelReportwriter.WriteEndElement()
                            ExcelReportwriter.WriteEndElement()
                            ExcelReportwriter.Close()
                            InsertNewSheetAndUpdateSheetsIndex()
                            worksheetPartItem = Items(CInt(sheet_counter))

                            If (IsReportInitialized = False) Then
                                IsReportInitialized = True
                                Dim rowHeader As Row = New Row()
                                ExcelReportwriter.WriteStartElement(rowHeader)
                                For Each dc As DataColumn In grd.Columns
                                    dataCell = New Cell()
                                    dataCell.DataType = CellValues.String
                                    Dim cellVal As CellValue = New CellValue()
                                    cellVal.Text = dc.ColumnName.ToString()
                                    dataCell.Append(cellVal)
                                    ExcelReportwriter.WriteElement(dataCell)
                                Next
                                ExcelReportwriter.WriteEndElement()
                                dr_counter = dr_counter + 1
                            End If
                            ' An empty Row is opened so that the WriteEndElement after this block,
                            ' which closes the data row on the normal path, still has a start to
                            ' match. This row and the header row leave dr_counter at 2 on the new
                            ' sheet.
                            ExcelReportwriter.WriteStartElement(New Row())
                            dr_counter = dr_counter + 1
                        Else
                            WriteToLog(Err.Number, "Exiting since there are no more sheets to fill data", MODULE_NAME, "AppendDatafromDataTable")
                            ' The row started above is closed before returning.
                            ExcelReportwriter.WriteEndElement()
                            ' Returning here ends the call; any rows left in grd are not written.
                            Return
                        End If
                    End If
                    ExcelReportwriter.WriteEndElement()
                    ' EvalCounter counts written data rows across all calls. For example, with
                    ' EVAL_RECORD_COUNT at 100, the 100th row is written and then dataviewDisposed
                    ' stops the rest. For evaluation the limit applies without exception.
                    If (IsEval) Then
                        EvalCounter = EvalCounter + 1
                        If (EvalCounter >= EVAL_RECORD_COUNT) Then
                            dataviewDisposed = True
                            Exit For
                        End If
                    ElseIf (LicenseType = "NFR License" Or LicenseType = "Consulting License") Then
                        ' For these two license types, an EVAL_RECORD_COUNT of -1 means no row
                        ' limit. Any other value caps rows the same way as evaluation does.
                        If (EVAL_RECORD_COUNT <> -1) Then
                            EvalCounter = EvalCounter + 1
                            If (EvalCounter >= EVAL_RECORD_COUNT) Then
                                dataviewDisposed = True
                                Exit For
                            End If
                        End If
                    End If
                    'flush buffer
                    sb.Length = 0
                End If
            Next
        Catch e As Exception
            ' Err.Number and Err.Description carry the caught exception's details through VB's Err
            ' object.
            WriteToLog(Err.Number, Err.Description, MODULE_NAME, "AppendDataFromDataTable")
        End Try
    End Sub

    ''' <summary>
    ''' Delete a worksheet and its defined Name's  from the workbook
    ''' </summary>
    ''' <param name="sheetNameToDelete">name of the worksheet to be deleted.</param>
    ''' <param name="documentName">document in which action to be performed</param>
    Private Sub DeleteAWorkSheet(ByVal documentName As String, ByVal sheetNameToDelete As String)
        Dim sheetName As String = ""

        ' Get the workbook part of the document.
        Dim wbPart As WorkbookPart = myDoc.WorkbookPart

        ' Get the sheet to be deleted.
        Dim targetSheet As Sheet = wbPart.Workbook.Descendants(Of Sheet)().Where(Function(s) s.Name = sheetNameToDelete).FirstOrDefault()
        ' When no sheet has the given name, nothing is changed or saved.
        If targetSheet IsNot Nothing Then
            ' sheetName holds the sheet's SheetId, not its name, because calculation-chain cells
            ' identify a sheet by that id.
            sheetName = targetSheet.SheetId

            ' The part is looked up through the Sheet element's relationship id, so this must
            ' happen before that element is removed.
            Dim wsPart As WorksheetPart = wbPart.GetPartById(targetSheet.Id)

            ' Delete the sheet.
            targetSheet.Remove()
            wbPart.DeletePart(wsPart)

            Dim definedNamesElement = wbPart.Workbook.Descendants(Of DefinedNames)().FirstOrDefault()
            If definedNamesElement IsNot Nothing Then
                ' Defined names whose text refers to the sheet as "Name!" are selected; for
                ' example, a name for Data!$A$1 matches when deleting Data.
                Dim d = From dn In definedNamesElement Where DirectCast(dn, DefinedName).Text.Contains(sheetNameToDelete + "!")
                ' ToList takes a snapshot of the matches before any removal, so removing elements
                ' does not change the sequence being walked.
                For Each dn In d.ToList()
                    dn.Remove()
                Next
            End If

            Dim calcChainPart As CalculationChainPart = wbPart.CalculationChainPart
            If calcChainPart IsNot Nothing Then
                ' Batch up all the Cell objects on the sheet that are to be deleted.
                Dim cellstoBeDeleted = From cce In calcChainPart.CalculationChain.Descendants(Of CalculationCell)()
                                       Where cce.SheetId = sheetName
                                       Select cce
                ' The query is likewise materialized first, so each matching calculation cell can
                ' be removed while looping.
                For Each calculationcell In cellstoBeDeleted.ToList()
                    calculationcell.Remove()
                Next

                ' Delete the CalculationChainPart if no more calculationcell exist
                If calcChainPart.CalculationChain.Count() = 0 Then
                    wbPart.DeletePart(calcChainPart)
                End If

            End If
            ' Save the workbook.
            wbPart.Workbook.Save()
        End If

    End Sub

#If False Then ' A repeat of DeleteAWorkSheet above, without its calculation-chain clean-up.
    ''' <summary>
    ''' Delete a worksheet and its defined Name's  from the workbook
    ''' </summary>
    ''' <param name="sheetNameToDelete">name of the worksheet to be deleted.</param>
    ''' <param name="documentName">document in which action to be performed</param>
    Private Sub DeleteAWorkSheet2(ByVal documentName As String, ByVal sheetNameToDelete As String)
        ' Exceptions here are logged under the name DeleteAWorkSheet and not raised.
        Try

            Dim sheetName As String = ""
            Dim wbPart As WorkbookPart = myDoc.WorkbookPart
            ' Get the sheet to be deleted.
            Dim targetSheet As Sheet = wbPart.Workbook.Descendants(Of Sheet)().Where(Function(s) s.Name = sheetNameToDelete).FirstOrDefault()

            sheetName = targetSheet.SheetId
            Dim wsPart As WorksheetPart = wbPart.GetPartById(targetSheet.Id)
            ' Delete the sheet.
            targetSheet.Remove()
            wbPart.DeletePart(wsPart)

            Dim definedNamesElement = wbPart.Workbook.Descendants(Of DefinedNames)().FirstOrDefault()
            If definedNamesElement IsNot Nothing Then
                Dim d = From dn In definedNamesElement Where DirectCast(dn, DefinedName).Text.Contains(sheetNameToDelete + "!")
                For Each dn In d.ToList()
                    dn.Remove()
                Next
            End If

            ' Save the workbook.
            wbPart.Workbook.Save()
        Catch ex As Exception
            WriteToLog(Err.Number, Err.Description, MODULE_NAME, "DeleteAWorkSheet")
        End Try
    End Sub
#End If

    ''' <summary>
    ''' Closes myDoc so InsertWorksheet can open the file by name, then reopens it and refreshes
    ''' workbookPart and Items so they include the added part. The new writer is left with Worksheet
    ''' and the optional Columns written and SheetData open, which is the state
    ''' AppendDataFromDataTable needs to keep writing rows. Failures are logged and rethrown, so the
    ''' caller's handler also sees them.
    ''' </summary>
    Private Sub InsertNewSheetAndUpdateSheetsIndex()
        Try

            myDoc.Close()
            Dim sheetcounter As Integer
            ' The loop runs once, adding exactly one worksheet each time a sheet fills.
            For sheetcounter = 1 To 1
                InsertWorksheet(InputFileName)
            Next
            myDoc = SpreadsheetDocument.Open(InputFileName, True)
            workbookPart = myDoc.WorkbookPart
            ' Items is rebuilt from the reopened document because the previous list came from the
            ' document that was just closed.
            Items = workbookPart.WorksheetParts.Select(Function(k) k).ToList()
            If (Items.Count > 0) Then
                ' The part is chosen by its position in WorksheetParts. For example, after the
                ' first rollover sheet_counter is 1, which selects the second entry.
                worksheetPartItem = Items(CInt(sheet_counter))
            End If
            'load the respective sheets
            ExcelReportwriter = OpenXmlWriter.Create(worksheetPartItem)
            ExcelReportwriter.WriteStartElement(New Worksheet())

            ' When ExcelColumnCount is nonzero, one Column entry gives columns 1 through
            ' ExcelColumnCount a width of 25; for example, a count of 6 writes min 1 and max 6.
            ' Columns must come before SheetData inside a worksheet, so it is written first.
            If ExcelColumnCount <> 0 Then
                ExcelReportwriter.WriteStartElement(New Columns)
                Dim attrs As New List(Of OpenXmlAttribute)()
                attrs.Add(New OpenXmlAttribute("min", Nothing, "1"))
                attrs.Add(New OpenXmlAttribute("max", Nothing, CStr(ExcelColumnCount)))
                attrs.Add(New OpenXmlAttribute("width", Nothing, "25"))
                attrs.Add(New OpenXmlAttribute("bestFit", Nothing, "1"))
                ExcelReportwriter.WriteStartElement(New Column, attrs)
                ExcelReportwriter.WriteEndElement()
                ExcelReportwriter.WriteEndElement()
            End If

            ' SheetData is left open, and the rows that AppendDataFromDataTable writes go inside
            ' it.
            ExcelReportwriter.WriteStartElement(New SheetData())
        Catch e As Exception
            WriteToLog(Err.Number, Err.Description, MODULE_NAME, "InsertNewSheetAndUpdateSheetsIndex")
            Throw
        End Try
    End Sub

#If False Then ' A repeat of InsertWorksheet (CustomExcelExport.WorkbookAndGridView.vb), which is built instead.
    Public Sub InsertNewWorksheets(ByVal docName As String)
        Try

            ' Open the document for editing.
            Using document As SpreadsheetDocument = SpreadsheetDocument.Open(docName, True)


                Dim newWorksheetPart As WorksheetPart = document.WorkbookPart.AddNewPart(Of WorksheetPart)()
                newWorksheetPart.Worksheet = New Worksheet(New SheetData())
                newWorksheetPart.Worksheet.Save()


                Dim sheetsElement As Sheets = document.WorkbookPart.Workbook.GetFirstChild(Of Sheets)()

                ' This relationship id links the new Sheet entry to the worksheet part just added.
                Dim relationshipId As String = document.WorkbookPart.GetIdOfPart(newWorksheetPart)

                ' The new id is one more than the highest existing SheetId, or 1 when there are no
                ' sheets. For example, ids 1 and 3 give 4, and the sheet is named Sheet4.
                Dim sheetId As UInteger = 1
                If sheetsElement.Elements(Of Sheet)().Count() > 0 Then
                    sheetId = sheetsElement.Elements(Of Sheet)().[Select](Function(s) s.SheetId.Value).Max() + 1
                End If

                Dim sheetName As String = "Sheet" & sheetId
                Dim newSheet As New Sheet()
                newSheet.Id = relationshipId
                newSheet.SheetId = sheetId
                newSheet.Name = sheetName

                sheetsElement.Append(newSheet)

                document.WorkbookPart.Workbook.Save()

            End Using
        Catch ec As Exception
            WriteToLog(Err.Number, Err.Description, MODULE_NAME, "InsertWorksheet")
        End Try
    End Sub
#End If
End Class
