' Streams records from an OleDb data reader into the current worksheet through the shared
' OpenXmlWriter, as one part of the CustomExcelExport class. The method writes a title row, the
' report-header rows and the column-header row once each, guarded by class-level flags. For each
' record it then writes an optional blank separator row and a data row whose style indexes come
' from highlight lookups. Columns are written in Headers order up to, but not including, the
' column named ColumnName, whose value instead decides where separators go. Row count, sheet
' index, worksheet part and evaluation counters are shared class state, so when a sheet fills up
' the method moves on to the next prepared part from Items.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports System.Text

Partial Public Class CustomExcelExport

#Region "Public Sub AppendDatareaderforCompareACLUsingMDB"

    ''' <summary>
    ''' Every name in Headers must be a column of the reader, and a "Folder Path" column is read
    ''' after each record. A missing column throws, and the Catch below logs it and ends the method
    ''' without rethrowing. Highlighting works in one of two modes. With a colour map,
    ''' ItemstoHighlightwithColor picks the font style. Without one, the three lists give style 1.
    ''' ItemstoHighlightwithBackColor adds a row background in either mode.
    ''' </summary>
    Public Sub AppendDatareaderforCompareACLUsingMDB(ByVal dataReader As System.Data.OleDb.OleDbDataReader, ByVal Headers As List(Of String), Optional ByVal IsHighlightNeeded As Boolean = False, Optional ByVal ItemstoHighlightwithColor As Dictionary(Of String, String) = Nothing,
                                       Optional ByVal Columnkey As String = "", Optional ByVal ItemstoHiglight As List(Of String) = Nothing, Optional ByVal PermissionstoHighlight As List(Of String) = Nothing, Optional ByVal AccounttoHighlight As List(Of String) = Nothing, Optional ByVal IsCompareACLs As Boolean = False, Optional ByVal ItemstoHighlightwithBackColor As Dictionary(Of String, String) = Nothing, Optional ByVal ColumnName As String = "")

        Try
            Dim sb = New System.Text.StringBuilder
            ' Holds the previous record's Folder Path so that repeated folder cells can be written
            ' blank.
            Dim prevFolder As String = ""
            ' Set only when a back-colour key "Yes" or "No" matches, and never reset per record,
            ' so it keeps the last value assigned in an earlier record. It is Nothing until then,
            ' which compares unequal to every colour name.
            Dim highlightColor As String

            Dim highlightred As Boolean = False
            Dim IsAccountExistsinList As Boolean = False
            Dim IsItemExistsinList As Boolean = False
            Dim IsPermissionExistsinList As Boolean = False
            Dim AllowAllAccountFlag As String = String.Empty
            Dim Permissions As List(Of String) = New List(Of String)
            Dim subColor As String = "red"
            Dim IsSubStringExistsinList As Boolean = False
            Dim allowAllColumnFlag As Boolean = False
            Dim counter As Integer = 0
            Dim Headerscolor As List(Of String) = New List(Of String)
            ' Becomes "Yes" once a folder cell in the current row has been blanked, so any later
            ' folder column in the same row is blanked too. It is reset for each record.
            Dim backcolor_int As String = ""
            Dim IshighlightneederdbyItem As Boolean = False
            ' True when any back-colour key matched any column of the current record.
            Dim PreviousaccountName As Boolean = False
            ' The ColumnName value that triggers the next separator row. It toggles between "No"
            ' and "Yes" after each separator.
            Dim HeaderProjectname As String = "No"

            ' Written only while the class flag is clear. The title row and one empty row together
            ' advance rowCount by 2.
            If Not IsTitleWritten Then
                IsTitleWritten = True

                Dim cell As Cell
                Dim row As Row
                Dim cellValue As CellValue

                row = New Row()
                ExcelReportwriter.WriteStartElement(row)

                cell = New Cell()
                cell.DataType = CellValues.String

                cell.StyleIndex = 14
                cellValue = New CellValue()
                ' The timestamp is the current local time in its default string form.
                cellValue.Text = Productname & " v" & productVersion & " , " & DateTime.Now

                ' Add the cell value to the cell
                cell.Append(cellValue)

                ' Append the cell to the cell tree
                ExcelReportwriter.WriteElement(cell)

                ExcelReportwriter.WriteEndElement()

                row = New Row()
                ExcelReportwriter.WriteStartElement(row)
                ExcelReportwriter.WriteEndElement()
                rowCount = rowCount + 2
                row = Nothing
                cell = Nothing
                cellValue = Nothing

                row = Nothing

            End If

            ' Each ReportHeaders entry becomes one "key: value" row, followed by a single empty
            ' row. For example, 3 entries advance rowCount by 4.
            If Not IsHeaderInfoWritten Then
                IsHeaderInfoWritten = True

                Dim headerKey As String = String.Empty
                Dim cell As Cell
                Dim row As Row
                Dim emptyRow As Row = New Row()

                For Each key As String In ReportHeaders.Keys
                    cell = New Cell()
                    Dim TheValue As New CellValue()
                    cell.StyleIndex = 14
                    row = New Row()
                    ExcelReportwriter.WriteStartElement(row)
                    ' The key comes from the same dictionary being enumerated, so the lookup finds
                    ' it.
                    ReportHeaders.TryGetValue(key, headerKey)
                    cell.DataType = CellValues.String
                    TheValue.Text = key & ": " & headerKey

                    cell.Append(TheValue)

                    ExcelReportwriter.WriteElement(cell)

                    ExcelReportwriter.WriteEndElement()
                    rowCount = rowCount + 1
                    TheValue = Nothing
                    row = Nothing

                    cell = Nothing
                Next
                ExcelReportwriter.WriteStartElement(emptyRow)
                ExcelReportwriter.WriteEndElement()
                rowCount = rowCount + 1
                emptyRow = Nothing

            End If

            ' This flag is cleared again on sheet rollover, where the rollover block writes its
            ' own copy of this header row.
            If Not IsReportInitialized Then
                IsReportInitialized = True

                Dim cell1 As Cell
                Dim row1 As Row
                Dim cellvalue1 As CellValue

                row1 = New Row()
                ExcelReportwriter.WriteStartElement(row1)

                For Each header As String In Headers

                    ' Stopping at ColumnName leaves out that column and every header after it.
                    If (String.Equals(header, ColumnName, StringComparison.InvariantCultureIgnoreCase)) Then
                        Exit For
                    End If

                    cell1 = New Cell()
                    cell1.DataType = CellValues.String
                    cellvalue1 = New CellValue()
                    cell1.StyleIndex = 14
                    cellvalue1.Text = header

                    cell1.Append(cellvalue1)

                    ExcelReportwriter.WriteElement(cell1)
                    cell1 = Nothing
                    cellvalue1 = Nothing

                Next

                ' This extra header cell is added only here, when highlighting is on but no colour
                ' map was given.
                If (IsHighlightNeeded = True And ItemstoHighlightwithColor Is Nothing) Then

                    Dim cell11 As New Cell
                    cell11.DataType = CellValues.String
                    Dim Cellvaluehighlightcolor = New CellValue
                    Cellvaluehighlightcolor.Text = "Highlight Comments"

                    cell11.Append(Cellvaluehighlightcolor)

                    ExcelReportwriter.WriteElement(cell11)

                End If

                row1 = Nothing

                ExcelReportwriter.WriteEndElement()
                rowCount = rowCount + 1

            End If

            ' The keys are tested in this order at the font pass below, and the first key that
            ' matches wins.
            If ((IsHighlightNeeded = True) And Not IsNothing(ItemstoHighlightwithColor)) Then

                For Each Item As String In ItemstoHighlightwithColor.Keys
                    Permissions.Add(Item)

                Next

            End If
            ' Every back-colour key is tested against every column. When several match, the last
            ' one assigned decides highlightColor.
            If ((IsHighlightNeeded = True) And Not IsNothing(ItemstoHighlightwithBackColor)) Then

                For Each BackColor As String In ItemstoHighlightwithBackColor.Keys
                    Headerscolor.Add(BackColor)

                Next

            End If

            While dataReader.Read

                Dim row As Row
                Dim cell As Cell
                Dim cellValue As CellValue

                Dim headeritem As String
                ' Separator pass. Only the ColumnName column can trigger a blank row. The
                ' comparison below is case-sensitive. For the values No, No, Yes, No, separators
                ' appear before records 1, 3 and 4. If the first value is "Yes", no separator
                ' appears until the first "No".
                For Each headeritem In Headers

                    If (String.Equals(headeritem, ColumnName, StringComparison.InvariantCultureIgnoreCase)) Then

                        If (String.Equals(dataReader(headeritem).ToString, HeaderProjectname)) Then
                            row = New Row()
                            ExcelReportwriter.WriteStartElement(row)
                            ' Writes one blank style-11 cell for each column that data rows write.
                            For Each header As String In Headers

                                cell = New Cell()
                                cell.DataType = CellValues.String
                                cellValue = New CellValue()
                                If (String.Equals(header, ColumnName, StringComparison.InvariantCultureIgnoreCase)) Then
                                    Exit For
                                Else
                                    cell.StyleIndex = 11
                                    cellValue.Text = ""
                                    cell.Append(cellValue)

                                    ExcelReportwriter.WriteElement(cell)
                                    cell = Nothing
                                    cellValue = Nothing
                                End If

                            Next
                            row = Nothing

                            ExcelReportwriter.WriteEndElement()
                            ' Separator rows count toward rowCount, but the rollover check runs
                            ' only after a data row.
                            rowCount = rowCount + 1

                            If (HeaderProjectname = "No") Then
                                HeaderProjectname = "Yes"

                            ElseIf (HeaderProjectname = "Yes") Then

                                HeaderProjectname = "No"
                            End If

                        End If

                    End If

                Next

                ' This row stays open until the end call after the rollover block.
                row = New Row()
                ExcelReportwriter.WriteStartElement(row)
                backcolor_int = ""
                PreviousaccountName = False

                For Each headeritem In Headers

                    ' Back-colour pass. A match in any column marks the whole row through
                    ' PreviousaccountName. Only the "Yes" and "No" keys change highlightColor.
                    If ((IsHighlightNeeded = True) And Not IsNothing(ItemstoHighlightwithBackColor)) Then

                        For Each backColorKey In Headerscolor

                            If IsListContaningValueForBackColor(dataReader(headeritem).ToString, backColorKey, headeritem, ColumnName, highlightred) Then
                                PreviousaccountName = True
                                If (String.Equals("Yes", backColorKey, StringComparison.InvariantCultureIgnoreCase)) Then
                                    highlightColor = ItemstoHighlightwithBackColor(backColorKey)

                                ElseIf (String.Equals("No", backColorKey, StringComparison.InvariantCultureIgnoreCase)) Then
                                    highlightColor = ItemstoHighlightwithBackColor(backColorKey)

                                End If
                            End If
                        Next
                    End If
                Next

                ' Font pass. Both flags are reset for each column, so after the loop they are true
                ' only if it exited on a match. Such a match applies to every cell of the row.
                For Each headeritem In Headers
                    allowAllColumnFlag = False
                    IsSubStringExistsinList = False

                    If ((IsHighlightNeeded = True) And Not IsNothing(ItemstoHighlightwithColor)) Then

                        For Each highlightKey In Permissions

                            If IsListContaningValue(dataReader(headeritem).ToString, highlightKey, headeritem, Columnkey, highlightred) Then
                                IsSubStringExistsinList = True
                                ' Both branches take the colour mapped to the key that matched.
                                If (String.Equals("Modified", highlightKey, StringComparison.InvariantCultureIgnoreCase)) Then
                                    subColor = ItemstoHighlightwithColor(highlightKey)

                                Else
                                    subColor = ItemstoHighlightwithColor(highlightKey)

                                End If
                                Exit For

                            End If

                        Next

                        If (IsSubStringExistsinList = True) Then
                            Exit For
                        End If

                    ElseIf IsHighlightNeeded = True AndAlso (IsListContaningItem(dataReader(headeritem).ToString, ItemstoHiglight, headeritem, IsItemExistsinList) Or IsListContaningPermissioons(dataReader(headeritem).ToString, PermissionstoHighlight, headeritem, IsPermissionExistsinList) Or IsListContaningselectedAccounts(dataReader(headeritem).ToString, AccounttoHighlight, headeritem, IsAccountExistsinList)) Then
                        ' The three list checks are joined with Or, which evaluates all three
                        ' helpers even when the first one matches. A match here gives the cells
                        ' style 1 unless the back-colour step below overrides it.
                        allowAllColumnFlag = True
                        Exit For
                    End If

                Next

                For Each headeritem In Headers
                    If (String.Equals(headeritem, ColumnName, StringComparison.InvariantCultureIgnoreCase)) Then
                        Exit For
                    Else
                        cell = New Cell()
                        cell.DataType = CellValues.String
                        cellValue = New CellValue()
                        ' sb holds the text of the current cell only; it is cleared after each
                        ' cell is written.
                        sb.Append(dataReader(headeritem).ToString)

                        If (allowAllColumnFlag = True) Then
                            cell.StyleIndex = 1

                        End If
                        ' A colour-map match with subColor "Blue" picks the style from the row
                        ' background. With LightGray, folder columns get 9 and others get 10. With
                        ' White, folder columns get 11 and others get 12. Any other subColor
                        ' leaves the style unset.
                        If (IsSubStringExistsinList = True) Then
                            If String.Equals(subColor, "Blue") Then
                                If (String.Equals(highlightColor, "LightGray")) Then
                                    If (String.Equals(headeritem, "Folder Path") Or String.Equals(headeritem, "Sub-Folders")) Then
                                        cell.StyleIndex = 9
                                    Else
                                        cell.StyleIndex = 10
                                    End If

                                ElseIf (String.Equals(highlightColor, "White")) Then
                                    If (String.Equals(headeritem, "Folder Path") Or String.Equals(headeritem, "Sub-Folders")) Then
                                        cell.StyleIndex = 11
                                    Else
                                        cell.StyleIndex = 12
                                    End If
                                End If
                            End If

                        End If
                        ' The background style applies only when no colour-map match occurred, and
                        ' it replaces the style 1 set above.
                        If (PreviousaccountName = True And IsSubStringExistsinList = False) Then
                            If (String.Equals(highlightColor, "LightGray")) Then
                                cell.StyleIndex = 9
                            ElseIf (String.Equals(highlightColor, "White")) Then
                                cell.StyleIndex = 11

                            End If

                        End If

                        ' Folder Path is matched case-sensitively and Sub-Folders
                        ' case-insensitively. Both are compared with the previous record's folder
                        ' path.
                        If (String.Equals(headeritem, "Folder Path", StringComparison.InvariantCulture) Or String.Equals(headeritem, "Sub-Folders", StringComparison.InvariantCultureIgnoreCase)) Then

                            ' If the previous folder was "D:\Share" and this record has
                            ' "d:\share", the cell is written blank. Because backcolor_int becomes
                            ' "Yes", a later Sub-Folders cell in this row is also blank, whatever
                            ' its value.
                            If (String.Equals(prevFolder, sb.ToString, StringComparison.InvariantCultureIgnoreCase)) Then
                                cellValue.Text = ""

                                cell.Append(cellValue)

                                ExcelReportwriter.WriteElement(cell)
                                backcolor_int = "Yes"
                            ElseIf (backcolor_int = "Yes") Then
                                cellValue.Text = ""

                                cell.Append(cellValue)

                                ExcelReportwriter.WriteElement(cell)

                            Else

                                cellValue.Text = sb.ToString

                                cell.Append(cellValue)

                                ExcelReportwriter.WriteElement(cell)
                            End If
                        Else

                            cellValue.Text = sb.ToString

                            cell.Append(cellValue)

                            ExcelReportwriter.WriteElement(cell)
                        End If
                        sb.Length = 0

                        cell = Nothing
                        cellValue = Nothing
                    End If
                Next

                row = Nothing

                '' if the row count has exceeded, then transfer control to the next
                '' worksheet. Also note that, when tranfering control, we advance to 
                '' the next child of Sheets element.

                rowCount = rowCount + 1

                ' rowCount includes the title, header and separator rows, not only data rows.
                If rowCount >= MAX_ROW_COUNT Then
                    Dim previousPartId As String = workbookPart.GetIdOfPart(worksheetPart)

                    ' sheetIndex selects the next prepared worksheet part from Items.
                    sheetIndex += 1
                    rowCount = 0

                    ' Sheets come only from the prepared Items list. Once it runs out, the
                    ' method returns and the remaining records are not written.
                    If (sheetIndex > 0 AndAlso Items.Count > sheetIndex) Then
                        rowCount = 0
                        IsReportInitialized = False

                        ' Get the writer to close the SheetData element before adding additional elements
                        ExcelReportwriter.WriteEndElement()   ' SheetData
                        ExcelReportwriter.WriteEndElement()   ' Worksheet
                        ExcelReportwriter.Close()
                        Me.ClearResource()
                        worksheetPart = Items(sheetIndex)
                        ' A new writer on the next part opens Worksheet and SheetData so that rows
                        ' can follow.
                        ExcelReportwriter = DocumentFormat.OpenXml.OpenXmlWriter.Create(worksheetPart)
                        ExcelReportwriter.WriteStartElement(New Worksheet)
                        ExcelReportwriter.WriteStartElement(New SheetData)
                        ' Always true here, since the flag was just cleared. The column headers
                        ' are repeated at the top of the new sheet.
                        If Not IsReportInitialized Then
                            IsReportInitialized = True

                            Dim cell1 As Cell
                            Dim row1 As Row
                            Dim cellvalue1 As CellValue

                            row1 = New Row()
                            ExcelReportwriter.WriteStartElement(row1)
                            For Each header As String In Headers

                                If (String.Equals(header, ColumnName, StringComparison.InvariantCultureIgnoreCase)) Then
                                    Exit For
                                End If

                                cell1 = New Cell()
                                cell1.DataType = CellValues.String
                                cellvalue1 = New CellValue()
                                cell1.StyleIndex = 14
                                cellvalue1.Text = header

                                cell1.Append(cellvalue1)

                                ExcelReportwriter.WriteElement(cell1)
                                cell1 = Nothing
                                cellvalue1 = Nothing
                            Next
                            ExcelReportwriter.WriteEndElement()
                            rowCount = rowCount + 1

                            row1 = Nothing
                        End If
                        ' Opens an empty row so that the shared end-of-row call below has an
                        ' element to close on the new sheet. The current record's data stays on
                        ' the previous sheet. At this point rowCount is 2.
                        ExcelReportwriter.WriteStartElement(New Row)
                        rowCount = rowCount + 1

                    Else
                        ' Closes one element before returning.
                        WriteToLog(Err.Number, "Exiting since there are no more sheets to fill data", MODULE_NAME, "AppendDatareaderforMDB")
                        ExcelReportwriter.WriteEndElement()
                        Return
                    End If

                End If

                ' Write the end for row element
                ExcelReportwriter.WriteEndElement()

                ' Each data row written counts toward the limit. With a limit of 50, the loop
                ' exits right after the 50th row has been closed.
                If (IsEval) Then
                    EvalCounter = EvalCounter + 1
                    If EvalCounter >= EVAL_RECORD_COUNT Then
                        EvaluationLimitExceeded = True
                        Exit While
                    End If
                ElseIf LicenseType = "NFR License" Or LicenseType = "Consulting License" Then
                    ' A limit of -1 turns off counting for these license types.
                    If EVAL_RECORD_COUNT <> -1 Then
                        EvalCounter = EvalCounter + 1
                        If EvalCounter >= EVAL_RECORD_COUNT Then
                            EvaluationLimitExceeded = True
                            Exit While
                        End If
                    End If
                End If

                sb.Length = 0
                ' Compared against the next record's folder cells in the write pass above.
                prevFolder = dataReader("Folder Path").ToString

            End While

        Catch ex As Exception
            ' Log the exception
            WriteToLog(Err.Number, Err.Description, MODULE_NAME, "AppendDataReaderforMDB")
        End Try

    End Sub
#End Region

End Class
