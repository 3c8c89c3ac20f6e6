' Streams rows from a SqlDataReader into an Excel worksheet through an OpenXmlWriter and then
' finishes the document. AppendDatareaderforSQL can be called several times. Shared flags make the
' title row, the report header rows and the column header row appear once, while rowCount,
' sheetCount, previousRowValues and EvalCounter carry over between calls. Data rows can be styled
' by matching their values against highlight lists, and leading cells that repeat the previous row
' are blanked. When a sheet fills up, writing moves to the next worksheet part, and
' EndReportProcessing runs last to close the elements the writer still has open.
Imports System.Windows.Forms.MessageBox
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports DocumentFormat.OpenXml.Validation
Imports DocumentFormat.OpenXml
Imports System.IO
Imports System.Data.SqlClient
Partial Public Class CustomExcelExport

#Region " Methods "

    ''' <summary>
    ''' Writes every remaining reader row as one spreadsheet row, with cells in the order of
    ''' Headers. Headers must name reader columns, because each value is read as dataReader(hdr).
    ''' Any exception is logged and not rethrown, so the caller continues as if the call finished.
    ''' </summary>
    Public Sub AppendDatareaderforSQL(ByVal dataReader As SqlDataReader, ByVal Headers As List(Of String), Optional IsHighlightNeeded As Boolean = False,
                                         Optional ByVal ItemstoHighlightwithColor As Dictionary(Of String, String) = Nothing,
                                        Optional ByVal Columnkey As String = "",
                                        Optional ByVal ItemstoHiglight As List(Of String) = Nothing,
                                        Optional ByVal PermissionstoHighlight As List(Of String) = Nothing,
                                        Optional ByVal AccounttoHighlight As List(Of String) = Nothing,
                                          Optional ByVal ItemstoHighlightwithBackColor As Dictionary(Of String, String) = Nothing)
        Dim stringBuilder As New System.Text.StringBuilder()
        Dim col As String
        Dim ridx As Integer
        Dim IsHasValue As Boolean = False
        Dim IsItemHighlighted = False
        Dim IsPermissionHighlighted = False
        Dim IsAccountHighlighted = False
        Dim value As String = String.Empty
        Dim Colorvalues As New List(Of String)
        Dim DeterminingColorCode = "red"
        Dim IsValueFound = False
        Dim IsValueMatched = False
        ' Count is declared once per call, so "Modified" matches are counted across all cells and
        ' rows of this reader, not per row.
        Dim Count = 0
        Dim BackColor = ""
        Dim isValueFoundwithBackColor As Boolean = False
        Dim IsValueFoundinHash As Boolean = False
        Dim Backcolvalues As New List(Of String)
        Try

            ' The title row holds product name, version and current date/time, and is followed by
            ' an empty spacer row, which is why rowCount grows by 2.
            If Not IsProductInfoWritten Then
                IsProductInfoWritten = True
                Dim row As New Row()
                sheetWriter.WriteStartElement(row)
                Dim c As New Cell()
                c.DataType = CellValues.String
                c.StyleIndex = 14
                Dim v As New CellValue()
                v.Text = Me.Productname & " v" & Me.productVersion & " , " & Date.Now
                c.Append(v)
                sheetWriter.WriteElement(c)
                sheetWriter.WriteEndElement()
                Dim rw As New Row()
                sheetWriter.WriteStartElement(rw)
                sheetWriter.WriteEndElement()
                rowCount = rowCount + 2
                row = Nothing
                c = Nothing
                v = Nothing
                rw = Nothing
            End If

            ' Each ReportHeaders entry becomes its own one-cell row reading "key: value", followed
            ' by one blank row; every row written is added to rowCount.
            If Not IsReportHeaderWritten Then
                IsReportHeaderWritten = True
                Dim key, headerValue As String
                headerValue = String.Empty
                Dim row As Row = New Row()
                For Each key In ReportHeaders.Keys
                    Dim c As New Cell()
                    Dim r As New Row()
                    Dim v As New CellValue()
                    c.StyleIndex = 14
                    sheetWriter.WriteStartElement(r)
                    ReportHeaders.TryGetValue(key, headerValue)
                    c.DataType = CellValues.String
                    v.Text = key & ": " & headerValue
                    c.Append(v)
                    sheetWriter.WriteElement(c)
                    sheetWriter.WriteEndElement()
                    rowCount = rowCount + 1
                    v = Nothing
                    r = Nothing
                    c = Nothing
                Next
                sheetWriter.WriteStartElement(row)
                sheetWriter.WriteEndElement()
                rowCount = rowCount + 1
                row = Nothing
            End If

            ' Column header row in style 13, written once until a sheet change resets
            ' IsReportInitialized.
            If Not IsReportInitialized Then
                IsReportInitialized = True
                Dim hdr As String
                Dim rw As New Row()
                sheetWriter.WriteStartElement(rw)
                For Each hdr In Headers
                    Dim c As New Cell()
                    c.DataType = CellValues.String
                    c.StyleIndex = 13
                    Dim v As New CellValue()
                    v.Text = hdr
                    c.Append(v)
                    sheetWriter.WriteElement(c)
                    c = Nothing
                    v = Nothing

                Next

                ' The extra "Highlight Comments" column is only added when highlighting uses the
                ' item, permission and account lists rather than the colour dictionaries, matching
                ' the comment cell written after the data cells.
                If IsHighlightNeeded And ItemstoHighlightwithColor Is Nothing And ItemstoHighlightwithBackColor Is Nothing Then
                    Dim c As New Cell()
                    c.DataType = CellValues.String
                    c.StyleIndex = 13
                    Dim v As New CellValue()
                    v.Text = "Highlight Comments"
                    c.Append(v)
                    sheetWriter.WriteElement(c)
                End If
                rw = Nothing
                sheetWriter.WriteEndElement()
                rowCount = rowCount + 1

            End If

            ' Key lists are copied out once before the row loop, so the dictionaries are only read
            ' by key inside it.
            If IsHighlightNeeded And Not IsNothing(ItemstoHighlightwithColor) Then
                For Each col In ItemstoHighlightwithColor.Keys
                    Colorvalues.Add(col)
                Next
            End If

            If IsHighlightNeeded And Not IsNothing(ItemstoHighlightwithBackColor) Then
                For Each col In ItemstoHighlightwithBackColor.Keys
                    Backcolvalues.Add(col)
                Next
            End If

            ' First pass over the row decides its styling; second pass, from WriteRow, writes the
            ' cells.
            While dataReader.Read()
                Dim rw As New Row()
                sheetWriter.WriteStartElement(rw)

                For Each hdr In Headers
                    IsHasValue = False
                    IsValueFound = False
                    isValueFoundwithBackColor = False

                    ' The first matching colour key stops the scan through GoTo, so one match
                    ' styles the whole row and later columns are not checked.
                    If IsHighlightNeeded AndAlso Not IsNothing(ItemstoHighlightwithColor) Then

                        For Each col In Colorvalues
                            If IsListContaningValue(dataReader(hdr).ToString(), col, hdr, Columnkey, IsValueMatched) Then
                                IsValueFound = True
                                ' "Modified" colours follow a four-step cycle: matches 1 and 2 use
                                ' the dictionary colour, match 3 is Black, match 4 is Black and
                                ' resets Count to 0, so match 5 uses the dictionary colour again.
                                If String.Equals("Modified", col, StringComparison.InvariantCultureIgnoreCase) Then
                                    Count = Count + 1
                                    If Count = 3 Then
                                        DeterminingColorCode = "Black"
                                    ElseIf Count = 4 Then
                                        DeterminingColorCode = "Black"
                                        Count = 0
                                    Else
                                        DeterminingColorCode = ItemstoHighlightwithColor(col)
                                    End If
                                Else
                                    DeterminingColorCode = ItemstoHighlightwithColor(col)
                                End If
                                GoTo WriteRow
                            End If
                        Next

                    ElseIf IsHighlightNeeded AndAlso (IsListContaningItem(dataReader(hdr).ToString(), ItemstoHiglight, hdr, IsItemHighlighted) Or IsListContaningPermissioons(dataReader(hdr).ToString(), PermissionstoHighlight, hdr, IsPermissionHighlighted) Or IsListContaningselectedAccounts(dataReader(hdr).ToString(), AccounttoHighlight, hdr, IsAccountHighlighted)) Then
                        IsHasValue = True
                        ' Exit For skips the back-colour check for the rest of the row once a list
                        ' match is found.
                        Exit For
                    End If

                    If IsHighlightNeeded AndAlso Not IsNothing(ItemstoHighlightwithBackColor) Then
                        For Each col In Backcolvalues
                            ' Back-colour matching runs for each column not already resolved
                            ' above, and the first hit jumps straight to writing.
                            If IsValueContainingInListForBackColor(dataReader(hdr).ToString(), col, hdr, Columnkey, IsValueMatched) Then
                                BackColor = ItemstoHighlightwithBackColor(col)
                                isValueFoundwithBackColor = True
                                GoTo WriteRow
                            End If
                        Next
                    End If
                Next
WriteRow:
                ridx = 0
                IsValueFoundinHash = False
                ' Second pass writes one cell per header. stringBuilder holds just the current
                ' cell's text and is cleared at the end of each step.
                For Each hdr In Headers
                    Dim c As New Cell()
                    c.DataType = CellValues.String
                    Dim v As New CellValue()
                    stringBuilder.Append(dataReader(hdr).ToString())

                    If IsHasValue Then
                        c.StyleIndex = 1
                    End If

                    If IsValueFound Then
                        If DeterminingColorCode = "Red" Then
                            c.StyleIndex = 1
                        ElseIf DeterminingColorCode = "Green" Then
                            c.StyleIndex = 7
                        ElseIf DeterminingColorCode = "Blue" Then
                            c.StyleIndex = 8
                        ElseIf DeterminingColorCode = "Black" Then
                            c.StyleIndex = 0
                        End If
                    End If


                    ' Applied last, so the back-colour style 15 wins over any font colour style
                    ' set above.
                    If isValueFoundwithBackColor Then
                        c.StyleIndex = 15
                    End If

                    ' previousRowValues has one entry per header only after the first row of the
                    ' report, so the very first row takes the Else branch and fills it.
                    If previousRowValues.Count = Headers.Count Then

                        ' Cells are blanked while they equal the previous row's value in the same
                        ' position, compared without case. From the first differing cell on,
                        ' IsValueFoundinHash is set and all later cells are written in full.
                        ' Example: previous A,B,C and current A,X,C give "", X, C.
                        If Not IsValueFoundinHash Then
                            If String.Equals(previousRowValues.Values(ridx), stringBuilder.ToString(), StringComparison.InvariantCultureIgnoreCase) Then
                                v.Text = ""
                                c.Append(v)
                                sheetWriter.WriteElement(c)
                            Else
                                v.Text = stringBuilder.ToString()
                                c.Append(v)
                                sheetWriter.WriteElement(c)
                                IsValueFoundinHash = True
                            End If
                        Else
                            v.Text = stringBuilder.ToString()
                            c.Append(v)
                            sheetWriter.WriteElement(c)
                        End If

                        ' The stored value for this header is replaced with the current row's
                        ' value, so the next row compares against this one.
                        If previousRowValues.Keys(ridx) = hdr Then
                            previousRowValues.Remove(hdr)
                            previousRowValues.Add(hdr, dataReader(hdr).ToString())
                        End If

                    Else
                        v.Text = stringBuilder.ToString()
                        c.Append(v)
                        sheetWriter.WriteElement(c)
                        previousRowValues.Add(hdr, dataReader(hdr).ToString())
                    End If

                    ridx = ridx + 1
                    stringBuilder.Length = 0
                    c = Nothing
                    v = Nothing
                Next

                ' The comment cell lands after the data cells, in the extra header column, in
                ' style 1.
                If IsHasValue Then
                    value = GetHighlightcomments(IsItemHighlighted, IsPermissionHighlighted, IsAccountHighlighted)
                    If Not String.IsNullOrEmpty(value) Then
                        Dim c As New Cell()
                        c.DataType = CellValues.String
                        Dim v As New CellValue()
                        v.Text = value
                        c.Append(v)
                        c.StyleIndex = 1
                        sheetWriter.WriteElement(c)

                    End If

                End If

                rw = Nothing
                ' rowCount counts every row on the current sheet, including title and header rows.
                rowCount = rowCount + 1
                ' rowCount counts every row on the current sheet, title and header rows too. The move to a new
                ' sheet happens only while worksheetParts holds another part. Otherwise the
                ' remaining reader rows are not written.
                If rowCount >= MAX_RECORD_PER_SHEET Then

                    ' relationId is fetched but not used afterwards in this method.
                    Dim relationId As String = currentWorkbookPart.GetIdOfPart(currentSheetPart)
                    sheetCount = sheetCount + 1
                    rowCount = 0
                    ' Moving to a new sheet only happens while worksheetParts has a part at index
                    ' sheetCount.
                    If sheetCount > 0 AndAlso worksheetParts.Count > sheetCount Then
                        rowCount = 0
                        IsReportInitialized = False

                        ' The two end calls close the open data row and the sheet data before the
                        ' writer for the full sheet is closed.
                        sheetWriter.WriteEndElement()
                        sheetWriter.WriteEndElement()
                        sheetWriter.Close()

                        ClearResource()


                        currentSheetPart = worksheetParts(sheetCount)
                        sheetWriter = OpenXmlWriter.Create(currentSheetPart)
                        ' The new sheet gets Worksheet and SheetData openers and an unstyled
                        ' header row. It does not repeat the title or report header rows.
                        sheetWriter.WriteStartElement(New Worksheet())
                        sheetWriter.WriteStartElement(New SheetData())

                        If Not IsReportInitialized Then
                            IsReportInitialized = True
                            Dim r As New Row()
                            sheetWriter.WriteStartElement(r)
                            Dim hdr As String
                            For Each hdr In Headers
                                Dim c As New Cell()
                                c.DataType = CellValues.String
                                Dim v As New CellValue()
                                v.Text = hdr
                                c.Append(v)
                                sheetWriter.WriteElement(c)
                                c = Nothing
                                v = Nothing

                            Next
                            sheetWriter.WriteEndElement()
                            rowCount = rowCount + 1
                            r = Nothing
                        End If

                        ' An empty row is opened so that the WriteEndElement after this block has
                        ' a matching element; together with the header row it leaves rowCount at
                        ' 2.
                        sheetWriter.WriteStartElement(New Row())
                        rowCount = rowCount + 1
                    Else
                        WriteToLog(Err.Number, "Exiting since there are no more sheets to fill data", MODULE_NAME, "AppendDatareaderforSQL")
                        ' Closes the open data row and stops; the sheet data and worksheet stay
                        ' open for EndReportProcessing.
                        sheetWriter.WriteEndElement()
                        Exit Sub
                    End If

                End If


                sheetWriter.WriteEndElement()
                ' In evaluation mode only EVAL_RECORD_COUNT data rows are written in total across
                ' calls, since EvalCounter is not reset here. IsReportExecutionComplete tells
                ' callers to stop.
                If IsEval Then
                    EvalCounter = EvalCounter + 1
                    If EvalCounter >= EVAL_RECORD_COUNT Then
                        IsReportExecutionComplete = True
                        Exit Sub
                    End If
                Else
                    ' These two license types share the row limit unless EVAL_RECORD_COUNT is -1,
                    ' which turns the limit off.
                    If LicenseType = "NFR License" Or LicenseType = "Consulting License" Then
                        If Not EVAL_RECORD_COUNT = -1 Then
                            EvalCounter = EvalCounter + 1
                            If EvalCounter >= EVAL_RECORD_COUNT Then
                                IsReportExecutionComplete = True
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                stringBuilder.Length = 0
            End While
        Catch ex As Exception
            WriteToLog(Err.Number, Err.Description, MODULE_NAME, "AppendDatareaderforSQL")
        End Try
    End Sub

    ''' <summary>
    ''' Must be called once after all AppendDatareaderforSQL calls. Its two end calls close the
    ''' sheet data and worksheet left open, and the writer and document are then closed. Errors are
    ''' logged and not rethrown.
    ''' </summary>
    Public Sub EndReportProcessing(Optional legends As String = "")
        Dim legendsstr As String = ""
        Dim lines As New System.Text.StringBuilder()
        Try
            ' A non-empty legends string is placed one blank row below the data, in a single
            ' unstyled cell.
            If Not (String.Equals(String.Empty, legends, StringComparison.InvariantCultureIgnoreCase)) Then


                sheetWriter.WriteStartElement(New Row())
                sheetWriter.WriteEndElement()
                legendsstr = legends
                sheetWriter.WriteStartElement(New Row())
                Dim c As New Cell()
                c.DataType = CellValues.String
                Dim v As New CellValue()
                lines.Append(legendsstr.ToString())
                v.Text = lines.ToString()
                c.Append(v)
                sheetWriter.WriteElement(c)
                sheetWriter.WriteEndElement()
            End If


            sheetWriter.WriteEndElement()
            sheetWriter.WriteEndElement()
            sheetWriter.Close()

            sheetWriter.Dispose()
            spreadsheetDoc.Close()
        Catch ex As Exception
            WriteToLog(Err.Number, Err.Description, MODULE_NAME, "EndReportProcessing")
        End Try

    End Sub

#End Region


End Class
