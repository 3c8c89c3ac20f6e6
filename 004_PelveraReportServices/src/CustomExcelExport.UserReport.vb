' Streams the rows of a DataTable into an Open XML worksheet through the class's shared
' OpenXmlWriter, grouping data rows under styled heading rows taken from parent and child expander
' columns. Flags held on the class make the product line, the "Key: value" report header block and
' the first header row go out only once, so repeated calls append further tables to the same
' sheet. Each data row is opened, optionally preceded by one or two heading rows, filled with its
' visible cells and closed, while intRowCount, the switch to the next prepared sheet and the trial
' record limit are updated. The method expects the writer to already be inside SheetData and, on
' normal return, leaves no Row open, so the next call or the end of the report can continue from
' there.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.IO
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports DocumentFormat.OpenXml
Partial Public Class CustomExcelExport

#Region " Appends User Defined Report Header "

    ''' <summary>
    ''' Columns before parentColumnIndex hold the keys that decide grouping and are not written as
    ''' data. ParentColumnName and ChildColumnName are values compared, ignoring case, against those
    ''' key columns, while the expander names pick the columns whose text becomes heading text.
    ''' </summary>
    Public Sub AppendUserReportDataFromDataTable(ByVal grd As DataTable, ByVal UserReport As String, Optional ByVal ParentExpanderName As String = Nothing, Optional ByVal ChildExpanderName As String = Nothing, Optional ByVal ParentColumnName As String = Nothing, Optional ByVal ChildColumnName As String = Nothing)
        Dim sb As New StringBuilder
        Dim childExpanderIndex As Integer
        Dim parentColumnIndex As Integer, childColumnIndex As Integer
        Dim parentExpander As Boolean = False
        Dim childExpander As Boolean = False
        Dim parentColumn As Boolean = False
        Dim childColumn As Boolean = False
        Dim parentExpanderInt As Integer = 0
        ' hlp counts the rows processed in this call; it marks the first row for the parent
        ' heading and tells the Catch block whether a Row is open.
        Dim hlp As Integer = 0
        childExpanderIndex = 0
        parentColumnIndex = 0
        childColumnIndex = 0
        Try
            ' The flag stays set across calls, so the product line and the blank row after it
            ' appear once per export; both count toward intRowCount.
            If Not blnProductInfoWritten Then
                blnProductInfoWritten = True
                Dim row As New Row
                objOpenXmlWriter.WriteStartElement(row)
                Dim cell6 As New Cell()
                cell6.DataType = CellValues.String
                Dim cellValue10 As New CellValue()
                ' Concatenating Date.Now formats it with the current culture, so the timestamp
                ' text depends on the machine's settings.
                cellValue10.Text = Productname & " v" & productVersion & " , " & Date.Now
                cell6.Append(cellValue10)
                objOpenXmlWriter.WriteElement(cell6)
                objOpenXmlWriter.WriteEndElement() ''ENDS THE ROW ELEMENT

                Dim row5 As New Row
                objOpenXmlWriter.WriteStartElement(row5)
                objOpenXmlWriter.WriteEndElement() ''END OF THE ROW 5
                intRowCount += 2L
            End If
            If Not blnReportHeadersWritten Then
                blnReportHeadersWritten = True
                ' Each ReportHeaders entry becomes a one-cell row "Key: value", and a single blank
                ' row then separates the block from the table.
                For Each Key As String In ReportHeaders.Keys
                    Dim row4 As New Row
                    objOpenXmlWriter.WriteStartElement(row4)
                    Dim reportHeader As String = String.Empty
                    ReportHeaders.TryGetValue(Key, reportHeader)
                    Dim cell5 As New Cell()
                    cell5.DataType = CellValues.String
                    Dim cellValue9 As New CellValue()
                    cellValue9.Text = Key & ": " & reportHeader
                    cell5.Append(cellValue9)
                    objOpenXmlWriter.WriteElement(cell5)
                    objOpenXmlWriter.WriteEndElement() ''END OF THE ROW 4
                    intRowCount += 1L
                Next
                Dim emptyRow As New Row
                objOpenXmlWriter.WriteStartElement(emptyRow)
                objOpenXmlWriter.WriteEndElement() ''END OF THE ROW 5
                intRowCount += 1L
            End If

            ' On the first sheet this header row has one empty cell per DataTable column, key
            ' columns included; later sheets get a caption header in the sheet switch below.
            If Not IsReportInitialized Then
                IsReportInitialized = True
                Dim ColeHeader As New StringBuilder
                Dim colHdrRow As New Row
                objOpenXmlWriter.WriteStartElement(colHdrRow)
                For Each col As DataColumn In grd.Columns
                    Dim cell1 As New Cell()
                    cell1.DataType = CellValues.String
                    Dim cellValue1 As New CellValue()
                    cellValue1.Text = ""
                    cell1.Append(cellValue1)
                    objOpenXmlWriter.WriteElement(cell1)
                Next
                objOpenXmlWriter.WriteEndElement()
                intRowCount += 1L
            End If
            'Changed to carry the report-> report->report for nested expander table data and column table
            If ParentExpanderName IsNot Nothing Or Not String.IsNullOrEmpty(ParentExpanderName) Then
                parentExpander = True
                parentExpanderInt = grd.Columns.IndexOf(ParentExpanderName)
            End If

            If ChildExpanderName IsNot Nothing Or Not String.IsNullOrEmpty(ChildExpanderName) Then
                childExpander = True
                childExpanderIndex = grd.Columns.IndexOf(ChildExpanderName)
            End If

            ' The key columns are expected at the start of the table. With both column names,
            ' ordinal 1 holds the child key and ordinal 2 the parent key, and data is written from
            ' ordinal 2. With only a parent name, ordinal 0 is the child key slot and data starts
            ' at ordinal 1. With neither, both indexes stay 0 and every column is written.
            If ParentColumnName IsNot Nothing Or Not String.IsNullOrEmpty(ParentColumnName) Then
                parentColumn = True

                If ChildColumnName IsNot Nothing Or Not String.IsNullOrEmpty(ChildColumnName) Then
                    childColumn = True
                    parentColumnIndex = 2
                    childColumnIndex = 1
                Else
                    parentColumnIndex = 1
                    childColumnIndex = 0
                End If
            End If

            ' Heading rows get Columns.Count - CC + 1 cells to match the data width. Example: with
            ' 5 columns and only parent names, CC is 2, so cells 0..3 give four cells, matching
            ' the four data cells from ordinal 1. With a child expander, CC is 3 and three cells
            ' match data from ordinal 2.
            Dim CC As Integer = 0

            If ChildExpanderName Is Nothing Or String.IsNullOrEmpty(ChildExpanderName) Then
                CC = 2 ''for columns which have only Parent_expander and Parent column and Only for non expandable table
            Else
                CC = 3
            End If

            ' Once blnEvalLimitReached is set, this and every later call still loop over the rows
            ' but write nothing.
            For Each rw As DataRow In grd.Rows
                If Not blnEvalLimitReached Then
                    Dim isFirst As Boolean = False
                    Dim row15 As New Row
                    ' Every branch below either closes this Row as a heading and opens a fresh
                    ' one, or leaves it for data. Exactly one Row is open when the data cells are
                    ' written and when it is closed after the sheet check.
                    objOpenXmlWriter.WriteStartElement(row15)

                    hlp = hlp + 1

                    ' With no parent expander name, each row is logged and written as plain data
                    ' without headings.
                    If String.IsNullOrEmpty(ParentExpanderName) Then
                        WriteToLog(Err.Number, "The parent Expander Name is Empty", MODULE_NAME, "AppendUserReportDataFromDatatable")
                    Else
                        'Changed to carry the report-> report->report for nested expander table data and column table
                        If ChildExpanderName Is Nothing Or String.IsNullOrEmpty(ChildExpanderName) Then
                            ' Without a child expander, a row whose parent key matches
                            ' ParentColumnName ignoring case gets one heading row before it. The
                            ' heading holds the parent expander value in the first cell and empty
                            ' cells after it, all with style 15.
                            If (rw(parentColumnIndex).ToString().ToLower = ParentColumnName.ToLower()) Then
                                For i As Integer = 0 To grd.Columns.Count - CC
                                    Dim cell1 As New Cell()
                                    cell1.DataType = CellValues.String
                                    Dim cellValue1 As New CellValue()
                                    If i = 0 Then

                                        sb.Append(rw(parentExpanderInt).ToString)
                                        cell1.StyleIndex = 15
                                    Else
                                        sb.Append("")
                                        cell1.StyleIndex = 15
                                    End If
                                    cellValue1.Text = sb.ToString
                                    cell1.Append(cellValue1)
                                    objOpenXmlWriter.WriteElement(cell1)
                                    sb.Length = 0
                                    cell1 = Nothing
                                    cellValue1 = Nothing
                                Next i
                                ' The heading row is closed and counted, and a new Row takes over
                                ' so the data cells below still land in an open row.
                                objOpenXmlWriter.WriteEndElement() ''row end
                                intRowCount += 1L
                                Dim row17 As New Row ''new row addition for child element
                                objOpenXmlWriter.WriteStartElement(row17)

                                ''Child Data Is Not Needed Here
                                ''Child is prepared in Other cases
                            End If
                        Else
                            If (rw(parentColumnIndex).ToString().ToLower = ParentColumnName.ToLower()) Then
                                ' The parent heading is written when the child key also matches
                                ' ChildColumnName, or, for the first row of this call (hlp = 1),
                                ' on the parent match alone, so the table opens under a parent
                                ' heading.
                                If (rw(childColumnIndex).ToString().ToLower = ChildColumnName.ToLower()) Or (rw(parentColumnIndex).ToString().ToLower = ParentColumnName.ToLower() And hlp = 1) Then
                                    For i As Integer = 0 To grd.Columns.Count - CC
                                        Dim cellChildData As New Cell()
                                        cellChildData.DataType = CellValues.String
                                        Dim cellValueChildData As New CellValue()
                                        If i = 0 Then
                                            sb.Append(rw(parentExpanderInt).ToString)
                                            cellChildData.StyleIndex = 15
                                        Else

                                            sb.Append("")
                                            cellChildData.StyleIndex = 15
                                        End If
                                        cellValueChildData.Text = sb.ToString
                                        cellChildData.Append(cellValueChildData)
                                        objOpenXmlWriter.WriteElement(cellChildData)
                                        sb.Length = 0
                                        cellChildData = Nothing
                                        cellValueChildData = Nothing
                                    Next i

                                    objOpenXmlWriter.WriteEndElement()
                                    intRowCount += 1L

                                    Dim row11 As New Row
                                    objOpenXmlWriter.WriteStartElement(row11)

                                End If
                                ' Unless UserReport is "TRUE" ignoring case, each parent-matched
                                ' row also gets a child heading row. It carries the child expander
                                ' value in style 16 and comes after any parent heading.
                                If UserReport.ToUpper <> "TRUE" Then
                                    For i As Integer = 0 To grd.Columns.Count - CC
                                        Dim currentCell As New Cell()
                                        currentCell.DataType = CellValues.String
                                        Dim cellValue As New CellValue
                                        If i = 0 Then
                                            sb.Append(rw(childExpanderIndex).ToString)
                                            currentCell.StyleIndex = 16
                                        Else
                                            sb.Append("")
                                            currentCell.StyleIndex = 16
                                        End If
                                        cellValue.Text = sb.ToString
                                        currentCell.Append(cellValue)
                                        objOpenXmlWriter.WriteElement(currentCell)
                                        sb.Length = 0
                                        currentCell = Nothing
                                        cellValue = Nothing

                                    Next i

                                    objOpenXmlWriter.WriteEndElement()
                                    intRowCount += 1L

                                    Dim row16 As New Row ''new row addition for child element
                                    objOpenXmlWriter.WriteStartElement(row16)
                                End If
                            End If
                        End If
                    End If

                    ' Only ordinals from parentColumnIndex on are written, so the key columns
                    ' before it never reach the sheet. DataAvailable records that at least one
                    ' data row was written.
                    For i As Integer = 0 To grd.Columns.Count - 1

                        If Not DataAvailable Then DataAvailable = True
                        Dim cell As New Cell()
                        cell.DataType = CellValues.String
                        Dim cellValue2 As New CellValue()
                        If i >= parentColumnIndex Then

                            If Information.IsDBNull(rw(i).ToString) Then
                                sb.Length = 0
                                sb.Append("")
                            Else
                                ' From the first cell whose text equals ParentColumnName ignoring
                                ' case, that cell and every later cell in the row get style 17.
                                ' isFirst starts False again with each new row.
                                If ParentColumnName IsNot Nothing AndAlso rw(i).ToString.ToLower = ParentColumnName.ToLower Then
                                    sb.Append(rw(i).ToString)
                                    cell.StyleIndex = 17

                                    isFirst = True
                                Else
                                    If isFirst Then
                                        sb.Append(rw(i).ToString)
                                        cell.StyleIndex = 17
                                    Else
                                        sb.Append(rw(i).ToString)
                                    End If
                                End If
                                cellValue2.Text = sb.ToString
                                cell.Append(cellValue2)
                                objOpenXmlWriter.WriteElement(cell)
                                sb.Length = 0
                            End If
                        End If
                    Next

                    ' The data row counts once here; heading rows were counted when they closed.
                    intRowCount += 1L
                    ' intRowCount counts every row on the current sheet. Reaching intRowLimit
                    ' moves output to the next prepared sheet in openxmlSheets.
                    If intRowCount >= intRowLimit Then
                        Dim strRelID As String
                        strRelID = objWorkbookPart.GetIdOfPart(objWorkSheetPart)
                        intSheetCount += 1L
                        intRowCount = 0L
                        ' The switch happens only while the already advanced intSheetCount is
                        ' still an index into openxmlSheets. With 3 prepared sheets, moving to
                        ' index 2 continues, while moving to 3 takes the Else branch.
                        If intSheetCount > 0L AndAlso intSheetCount < openxmlSheets.Count Then
                            intRowCount = 0L
                            Me.IsReportInitialized = False

                            ' The open data Row and the enclosing element are closed and the
                            ' writer closed before objWorkSheetPart is replaced, so the finished
                            ' sheet's XML is complete.
                            objOpenXmlWriter.WriteEndElement() ''ENDS THE ROW ELEMENT
                            objOpenXmlWriter.WriteEndElement() ''ENDS THE WORKSHEET ELEMENT
                            objOpenXmlWriter.Close()
                            ''Call a function to prepare openxml
                            Call ClearResource()
                            objWorkSheetPart = openxmlSheets(intSheetCount)
                            objOpenXmlWriter = DocumentFormat.OpenXml.OpenXmlWriter.Create(objWorkSheetPart)
                            objOpenXmlWriter.WriteStartElement(New DocumentFormat.OpenXml.Spreadsheet.Worksheet())
                            objOpenXmlWriter.WriteStartElement(New DocumentFormat.OpenXml.Spreadsheet.SheetData())

                            ' The new sheet starts with a header of column captions that skips the
                            ' key columns below parentColumnIndex, so it lines up with the data
                            ' cells.
                            If Not Me.IsReportInitialized Then
                                Me.IsReportInitialized = True
                                Dim rw4 As New Row() '---starts the Row 4
                                objOpenXmlWriter.WriteStartElement(rw4)
                                For Each col As DataColumn In grd.Columns
                                    If col.Ordinal < parentColumnIndex Then Continue For
                                    Dim cl1 As New Cell()
                                    cl1.DataType = CellValues.String
                                    Dim clValue1 As New CellValue()
                                    clValue1.Text = col.Caption.ToString
                                    cl1.Append(clValue1)
                                    objOpenXmlWriter.WriteElement(cl1)
                                Next
                                objOpenXmlWriter.WriteEndElement() '----Ends the row4
                                intRowCount += 1L
                            End If

                            ' An empty Row is opened so the WriteEndElement after this block still
                            ' has a Row to close; it counts as one more row on the new sheet.
                            objOpenXmlWriter.WriteStartElement(New Row())
                            intRowCount += 1L
                        Else
                            ' With no sheet left, the current Row is closed and the method returns
                            ' without writing the remaining rows of this table.
                            WriteToLog(Err.Number, "Exiting since there are no more sheets to fill data", MODULE_NAME, "AppendUserReportDatafromDataTable")
                            objOpenXmlWriter.WriteEndElement() ''ENDS THE ROW ELEMENT
                            Exit Sub
                        End If

                    End If

                    objOpenXmlWriter.WriteEndElement() ''ENDS THE ROW ELEMENT

                    '' TRIAL RECORD COUNT
                    If IsEval Then
                        EvalCounter = EvalCounter + 1
                        If EvalCounter >= EVAL_RECORD_COUNT Then
                            blnEvalLimitReached = True
                            Exit For
                        End If
                    ElseIf LicenseType = "NFR License" Or LicenseType = "Consulting License" Then
                        ' For these two license types the same limit applies, except that an
                        ' EVAL_RECORD_COUNT of -1 turns counting off.
                        If EVAL_RECORD_COUNT <> -1 Then
                            EvalCounter = EvalCounter + 1
                            If EvalCounter >= EVAL_RECORD_COUNT Then
                                blnEvalLimitReached = True
                                Exit For
                            End If
                        End If
                    End If


                    ' sb is emptied so no text carries into the next row's cells.
                    sb.Length = 0
                End If
            Next

        Catch ex As Exception
            ' Errors are logged and not rethrown, so the caller sees no exception. Once a data row
            ' has been started (hlp > 0) a Row is open, so it is closed here and later tables and
            ' EndReportProcessing write into SheetData again.
            WriteToLog(Err.Number, Err.Description, MODULE_NAME, "AppendUserReportDataFromDataTable")
            If hlp > 0 Then objOpenXmlWriter.WriteEndElement() ''ENDS THE ROW ELEMENT
        End Try

    End Sub
#End Region

End Class
