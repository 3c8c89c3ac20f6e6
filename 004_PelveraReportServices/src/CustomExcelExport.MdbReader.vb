' Streams rows from an OLE DB data reader into a worksheet through the shared OpenXML writer. On
' the first sheet it writes a title row, the report header rows and a column header row before the
' data. Class-level flags record which of those blocks already exist, so later calls append only
' data rows. Each record is scanned for highlight matches before its cells are written, and
' leading cells that repeat the previous record's values are left blank. When rowcount reaches
' rowsPerTab, writing moves to the next prepared worksheet part, and evaluation or certain license
' types stop output after a record limit.
Imports System.Text
Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports DocumentFormat.OpenXml.Spreadsheet
Imports System.Data.OleDb
Imports System.Linq
Partial Public Class CustomExcelExport
#Region "Fields"

#End Region
#Region "Properties"
    ''' <summary>
    ''' Writes one row per record, with columns in the order of Headers. Highlighting has three
    ''' modes. With ItemstoHighlightwithColor, a match colours the row's font by the dictionary
    ''' value. Without it, the item, permission and account lists mark the row and add a comment
    ''' cell. With ItemstoHighlightWithBackColor, a match applies style 15. Any exception is logged
    ''' and swallowed, leaving the writer wherever it stopped.
    ''' </summary>
    Public Sub AppendDatareaderforMDB(ByVal dataReader As OleDbDataReader, ByVal Headers As List(Of String), Optional ByVal IsHighlightNeeded As Boolean = False, Optional ByVal ItemstoHighlightwithColor As Dictionary(Of String, String) = Nothing, Optional ByVal Columnkey As String = "", Optional ByVal ItemstoHiglight As List(Of String) = Nothing, Optional ByVal PermissionstoHighlight As List(Of String) = Nothing, Optional ByVal AccounttoHighlight As List(Of String) = Nothing, Optional ByVal ItemstoHighlightWithBackColor As Dictionary(Of String, String) = Nothing)
        ' Holds the text of one cell at a time and is cleared after each cell and each record.
        Dim single_row As New StringBuilder
        Dim IsItemMatched As Boolean = False
        Dim IsPermissionMatched As Boolean = False
        Dim IsAccMatched As Boolean = False
        Dim highlightcommentText As String = String.Empty
        Dim ItemtoHighlightListKeys As New List(Of String)
        Dim highlightcolor As String = "red"
        Dim IsHiglightMatched As Boolean = False
        Dim IsColumnMatched As Boolean = False
        Dim HighlightComments As Boolean = False
        ' Counts matches on the "Modified" key across all records, because it is not reset per
        ' record; it drives the every-third-and-fourth black colouring below.
        Dim modifiedcount As Integer = 0
        Dim currentheaderindex As Integer = 0
        Dim IsRowWritten As Boolean = False
        Dim backColor As String = ""
        Dim backcolorlist As New List(Of String)
        Dim IsMatchcolor As Boolean = False
        Try
            ' Title block is written once per report: a product, version and timestamp row plus an
            ' empty spacer row, so rowcount rises by 2.
            If Not IsReportTitleAdded Then
                IsReportTitleAdded = True
                Dim hdrRow As New Row()
                myWriter.WriteStartElement(hdrRow)
                Dim firstcell As New Cell()
                firstcell.DataType = CellValues.InlineString
                firstcell.StyleIndex = 14
                Dim firstcellval As New CellValue()
                ' DateTime.Now is turned into text in the current culture's format.
                firstcellval.Text = Productname & " v" & productVersion & " , " & DateTime.Now
                firstcell.Append(firstcellval)
                myWriter.WriteElement(firstcell)
                myWriter.WriteEndElement()
                Dim firstemptyrow As New Row()
                myWriter.WriteStartElement(firstemptyrow)
                myWriter.WriteEndElement()
                rowcount += 2
                hdrRow = Nothing
                firstcell = Nothing
                firstcellval = Nothing
                firstemptyrow = Nothing
            End If
            ' Writes one row per ReportHeaders entry as "key: value", then an empty spacer row.
            ' Each row adds to rowcount so the per-sheet limit includes them.
            If Not isReportHeaderadded Then
                isReportHeaderadded = True
                Dim strheaderval As String = String.Empty
                Dim headerrow As New Row()
                For Each key In ReportHeaders.Keys
                    Dim miscellcell As New Cell()
                    Dim headerData As New Row()
                    Dim miscellCellValue As New CellValue()
                    miscellcell.StyleIndex = 14
                    myWriter.WriteStartElement(headerData)
                    ReportHeaders.TryGetValue(key, strheaderval)
                    miscellcell.DataType = CellValues.InlineString
                    miscellCellValue.Text = key & ": " & strheaderval
                    miscellcell.Append(miscellCellValue)
                    myWriter.WriteElement(miscellcell)
                    myWriter.WriteEndElement()
                    rowcount += 1
                    miscellCellValue = Nothing
                    headerData = Nothing
                    miscellcell = Nothing
                Next
                myWriter.WriteStartElement(headerrow)
                myWriter.WriteEndElement()
                rowcount += 1
                headerrow = Nothing
            End If
            ' Column header row in style 13. This flag is reset on sheet rollover so the next
            ' sheet gets its own header row.
            If Not IsReportInitialized Then
                IsReportInitialized = True
                Dim headerrow As New Row()
                myWriter.WriteStartElement(headerrow)
                For Each headerval As [String] In Headers
                    Dim headercell As New Cell()
                    headercell.DataType = CellValues.InlineString
                    headercell.StyleIndex = 13
                    Dim headerCellValue As New CellValue()
                    headerCellValue.Text = headerval
                    headercell.Append(headerCellValue)
                    myWriter.WriteElement(headercell)
                    headercell = Nothing
                    headerCellValue = Nothing
                Next
                ' The extra "Highlight Comments" column is added only in the list-based mode, when
                ' neither colour dictionary is supplied, matching the comment cell written per
                ' record further down.
                If IsHighlightNeeded And ItemstoHighlightwithColor Is Nothing And ItemstoHighlightWithBackColor Is Nothing Then
                    Dim headercell As New Cell()
                    headercell.DataType = CellValues.InlineString
                    Dim headerCellValue As New CellValue()
                    headercell.StyleIndex = 13
                    headerCellValue.Text = "Highlight Comments"
                    headercell.Append(headerCellValue)
                    myWriter.WriteElement(headercell)
                End If
                headerrow = Nothing
                myWriter.WriteEndElement()
                rowcount += 1
            End If
            ' Keys are copied once per call so the per-column loops can iterate them in a fixed
            ' order.
            If IsHighlightNeeded And (Not IsNothing(ItemstoHighlightwithColor)) Then
                For Each ItemtoHiglightKey As String In ItemstoHighlightwithColor.Keys
                    ItemtoHighlightListKeys.Add(ItemtoHiglightKey)
                Next
            End If
            If IsHighlightNeeded And (Not IsNothing(ItemstoHighlightWithBackColor)) Then
                For Each ItemtoHiglightKey As String In ItemstoHighlightWithBackColor.Keys
                    backcolorlist.Add(ItemtoHiglightKey)
                Next
            End If
            ' Each record gets a Row element opened here and closed at the end of the loop, after
            ' any sheet rollover.
            While dataReader.Read()
                Dim dr As New Row()
                myWriter.WriteStartElement(dr)
                ' The flags are reset once per record, so a match in any column marks the whole
                ' row; a later column that does not match leaves them set.
                IsHiglightMatched = False
                IsMatchcolor = False
                HighlightComments = False
                ' First pass over the columns only decides the row's styling, so every cell of the
                ' record, including earlier columns, gets the same style.
                For Each head As [String] In Headers
                    If IsHighlightNeeded AndAlso (Not IsNothing(ItemstoHighlightwithColor)) Then
                        For Each item In ItemtoHighlightListKeys
                            If mGlob.IsListContaningValue(dataReader(head).ToString, item, head, Columnkey, IsColumnMatched) Then
                                IsHiglightMatched = True
                                ' For a "Modified" match the count sets the colour. Matches 1 and
                                ' 2 use the dictionary colour, 3 and 4 use Black and 4 resets the
                                ' count, so match 5 uses the dictionary colour again.
                                If [String].Equals("Modified", item, StringComparison.InvariantCultureIgnoreCase) Then
                                    modifiedcount = modifiedcount + 1
                                    If modifiedcount = 3 Then
                                        highlightcolor = "Black"
                                    ElseIf modifiedcount = 4 Then
                                        highlightcolor = "Black"
                                        modifiedcount = 0
                                    Else
                                        highlightcolor = ItemstoHighlightwithColor(item)
                                    End If
                                Else
                                    highlightcolor = ItemstoHighlightwithColor(item)
                                End If
                                Exit For
                            End If
                        Next
                    ElseIf IsHighlightNeeded AndAlso (mGlob.IsListContaningItem(dataReader(head).ToString, ItemstoHiglight, head, IsItemMatched) Or mGlob.IsListContaningPermissioons(dataReader(head).ToString, PermissionstoHighlight, head, IsPermissionMatched) Or mGlob.IsListContaningselectedAccounts(dataReader(head).ToString, AccounttoHighlight, head, IsAccMatched)) Then
                        HighlightComments = True
                        Exit For
                    End If
                    ' The first back-colour key that matches wins for this column; the back-colour
                    ' setting is not cleared by later non-matching columns.
                    If IsHighlightNeeded AndAlso (Not IsNothing(ItemstoHighlightWithBackColor)) Then
                        For Each item In backcolorlist
                            If mGlob.IsValueContainingInListForBackColor(dataReader(head).ToString, item, head, Columnkey, IsColumnMatched) Then
                                backColor = ItemstoHighlightWithBackColor(item)
                                IsMatchcolor = True
                                Exit For
                            End If
                        Next
                    End If
                Next
                currentheaderindex = 0
                IsRowWritten = False
                For Each head As [String] In Headers
                    Dim dc As New Cell()
                    dc.DataType = CellValues.InlineString
                    Dim dca As New CellValue()
                    single_row.Append(dataReader(head).ToString())
                    ' Style choices are applied in sequence, so a later one overrides an earlier
                    ' one: the list highlight gives 1, a matched colour may replace it, and the
                    ' back-colour style 15 wins over both. Only the exact strings "Red", "Green",
                    ' "Blue" and "Black" map to a style; any other colour text leaves the style
                    ' unchanged.
                    If HighlightComments Then
                        dc.StyleIndex = 1
                    End If
                    If IsHiglightMatched Then
                        If highlightcolor = "Red" Then
                            dc.StyleIndex = 1
                        ElseIf highlightcolor = "Green" Then
                            dc.StyleIndex = 7
                        ElseIf highlightcolor = "Blue" Then
                            dc.StyleIndex = 8
                        ElseIf highlightcolor = "Black" Then
                            dc.StyleIndex = 0
                        End If
                    End If
                    If IsMatchcolor Then
                        dc.StyleIndex = 15
                    End If
                    ' Once lastReadRow holds one value per header, leading cells equal to the
                    ' previous record are blanked until the first differing cell, after which
                    ' every cell is written. Example: previous x, y, z and current X, y, w give
                    ' blank, blank, w, because the comparison ignores case.
                    If lastReadRow.Count = Headers.Count Then
                        If Not IsRowWritten Then
                            If [String].Equals(lastReadRow.Values(currentheaderindex), single_row.ToString, StringComparison.InvariantCultureIgnoreCase) Then
                                dca.Text = ""
                                dc.Append(dca)
                                myWriter.WriteElement(dc)
                            Else
                                dca.Text = single_row.ToString()
                                dc.Append(dca)
                                myWriter.WriteElement(dc)
                                IsRowWritten = True
                            End If
                        Else
                            dca.Text = single_row.ToString()
                            dc.Append(dca)
                            myWriter.WriteElement(dc)
                        End If
                        ' The stored value is replaced only when the key at this position is the
                        ' current header.
                        If lastReadRow.Keys(currentheaderindex) = head Then
                            lastReadRow.Remove(head)
                            lastReadRow.Add(head, dataReader(head).ToString())
                        End If
                    Else
                        ' Until lastReadRow is filled, each cell is written in full and its value
                        ' stored as the baseline for the next record.
                        dca.Text = single_row.ToString()
                        dc.Append(dca)
                        myWriter.WriteElement(dc)
                        lastReadRow.Add(head, dataReader(head).ToString())
                    End If
                    currentheaderindex = currentheaderindex + 1
                    single_row.Length = 0
                    dc = Nothing
                    dca = Nothing
                Next
                ' The comment text comes from the three matched flags; an empty result writes no
                ' cell.
                If HighlightComments Then
                    highlightcommentText = GetHighlightcomments(IsItemMatched, IsPermissionMatched, IsAccMatched)
                    If Not String.IsNullOrEmpty(highlightcommentText) Then
                        Dim dc As New Cell()
                        dc.DataType = CellValues.InlineString
                        Dim dca As New CellValue()
                        dca.Text = highlightcommentText
                        dc.Append(dca)
                        dc.StyleIndex = 1
                        myWriter.WriteElement(dc)
                    End If
                End If
                dr = Nothing
                rowcount += 1
                ' rowcount counts rows on the current sheet, including title, header and spacer
                ' rows. Reaching rowsPerTab moves output to worksheetParts(sheetCount) when such a
                ' part exists.
                If rowcount >= rowsPerTab Then
                    Dim ssr As String = workbookPart.GetIdOfPart(worksheetPartItem)
                    sheetCount += 1
                    rowcount = 0
                    If sheetCount > 0 AndAlso worksheetParts.Count > sheetCount Then
                        rowcount = 0
                        IsReportInitialized = False
                        ' Ends the open data row and the SheetData before closing the writer on
                        ' the filled sheet.
                        myWriter.WriteEndElement()
                        myWriter.WriteEndElement()
                        myWriter.Close()
                        ClearResource()
                        ' sheetCount serves as the index into worksheetParts, and the test above
                        ' guarantees the index exists.
                        worksheetPartItem = worksheetParts(CType(sheetCount, Integer))
                        myWriter = OpenXmlWriter.Create(worksheetPartItem)
                        myWriter.WriteStartElement(New Worksheet())
                        myWriter.WriteStartElement(New SheetData())
                        ' Continuation sheets repeat the column headers without style index 13 or
                        ' the Highlight Comments column.
                        If Not IsReportInitialized Then
                            IsReportInitialized = True
                            Dim headerrow As New Row()
                            myWriter.WriteStartElement(headerrow)
                            For Each headerval As [String] In Headers
                                Dim headercell As New Cell()
                                headercell.DataType = CellValues.InlineString
                                Dim headerCellValue As New CellValue()
                                headerCellValue.Text = headerval
                                headercell.Append(headerCellValue)
                                myWriter.WriteElement(headercell)
                                headercell = Nothing
                                headerCellValue = Nothing
                            Next
                            myWriter.WriteEndElement()
                            rowcount += 1
                            headerrow = Nothing
                        End If
                        ' This empty row is left open so the WriteEndElement after this block has
                        ' an element to close, just as it closes the data row when no rollover
                        ' happens. Together with the header row it sets rowcount to 2.
                        myWriter.WriteStartElement(New Row())
                        rowcount += 1
                    Else
                        ' With no further sheet, the current row element is ended and the method
                        ' returns, discarding the remaining records.
                        WriteToLog(Err.Number, "Exiting since there are no more sheets to fill data", MODULE_NAME, "AppendDatareaderforMDB")
                        myWriter.WriteEndElement()
                        Return
                    End If
                End If
                myWriter.WriteEndElement()

                ' Every written record counts toward EVAL_RECORD_COUNT. Reaching it sets
                ' IsEvalized and stops reading, so the caller can tell output was capped.
                If IsEval = True Then
                    EvalCounter += 1
                    If EvalCounter >= EVAL_RECORD_COUNT Then
                        IsEvalized = True
                        Exit While
                    End If
                ElseIf LicenseType = "NFR License" Or LicenseType = "Consulting License" Then
                    ' For these license types the cap applies unless EVAL_RECORD_COUNT is -1.
                    If EVAL_RECORD_COUNT <> -1 Then
                        EvalCounter += 1
                        If EvalCounter >= EVAL_RECORD_COUNT Then
                            IsEvalized = True
                            Exit While
                        End If
                    End If
                End If
                ' Clears the builder before the next record.
                single_row.Length = 0
            End While
        Catch ex As Exception
            ' The error is logged, not rethrown, so a caller sees a normal return even when a
            ' record fails partway through.
            WriteToLog(Err.Number, Err.Description, MODULE_NAME, "AppendDataReaderforMDB")
        End Try
    End Sub
#End Region

End Class
