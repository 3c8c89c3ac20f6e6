' Streams the rows of a SQL data reader into Excel worksheets through an Open XML writer held by
' the class, for an ACL comparison report. The single method writes a title row and report-header
' rows once, a column header row on each sheet, and then one row per record. Each cell's style
' index comes from highlight rules checked through mGlob. Columns from ColumnName onward are not
' written; that column instead drives blank separator rows. The method relies on class state set
' up elsewhere: the open writer, the pre-created worksheet parts, the initialization flags, and
' the record counter that moves output to the next sheet.
Imports System.Text
Imports System.IO.Path
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Security.Permissions
Imports DocumentFormat.OpenXml
Imports System.Environment
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports R = DocumentFormat.OpenXml.Drawing
Imports Xdr = DocumentFormat.OpenXml.Drawing.Spreadsheet

Partial Public Class CustomExcelExport

    ''' <summary>
    ''' Appends records until the reader ends, an evaluation limit is reached or no worksheet parts
    ''' remain. Headers gives both the column order and the reader field names. The class-level
    ''' initialization flags let the method be called more than once without repeating the title,
    ''' report headers or column header. When IsHighlightNeeded is True, a non-null
    ''' ItemstoHighlightwithColor selects the colour-key rules; otherwise the item, permission and
    ''' account lists are checked.
    ''' </summary>
    Public Sub AppendDatareaderforCompareACLUsingSQL(ByVal dataReader As SqlDataReader, ByVal Headers As List(Of String), _
                                             Optional ByVal IsHighlightNeeded As Boolean = False, Optional ByVal ItemstoHighlightwithColor As Dictionary(Of String, String) = Nothing, _
                                             Optional ByVal Columnkey As String = "", Optional ByVal ItemstoHiglight As List(Of String) = Nothing, _
                                             Optional ByVal PermissionstoHighlight As List(Of String) = Nothing, Optional ByVal AccounttoHighlight As List(Of String) = Nothing, _
                                             Optional ByVal IsCompareACLs As Boolean = False, Optional ByVal ItemstoHighlightwithBackColor As Dictionary(Of String, String) = Nothing, Optional ByVal ColumnName As String = "")
        Dim sblink As New StringBuilder()
        Dim column As String
        ' lastFilePath holds the previous record's Folder Path so that a repeated path can be
        ' shown blank. It starts empty, so the first record's path is shown unless that path is
        ' itself empty.
        Dim lastFilePath, needBgHighlighter, needHighlighter As String
        lastFilePath = ""

        Dim keyHasValue As Boolean = False
        Dim issidUser As Boolean = False
        Dim isPermission As Boolean = False
        Dim isaccount As Boolean = False

        Dim columnName4printing As String
        columnName4printing = String.Empty
        Dim ColorsListforHighlighting As List(Of String) = New List(Of String)
        ' needHighlighter is not reset per record. It is only read when isclearbackcolor is True,
        ' and that flag is set together with a fresh value.
        needHighlighter = "red"
        Dim isclearbackcolor As Boolean = False
        Dim ispresentinList As Boolean = False
        Dim Noofcolumns_hilighted As Integer = 0

        Dim BgColorsList4highlighting As New List(Of String)
        needBgHighlighter = ""
        Dim IsHighlightedBgColor As Boolean = False
        ' needtoAddnewRow is set once a repeated path is blanked, so any later path column in the
        ' same row is also blanked. It is reset for each record.
        Dim needtoAddnewRow As Boolean = False
        ' GlobalddlValue is the ColumnName value that triggers the next separator row. It starts
        ' at "No" and flips after each separator.
        Dim GlobalddlValue As String = "No"
        Try
            ' The title row (style 14) and an empty row follow it, written once per report.
            ' Together they add 2 to the row count that decides when a sheet is full.
            If Not m_bReportTitleInitialized Then
                m_bReportTitleInitialized = True
                'Report title row
                Dim oTitleRow As New Row()
                m_oOpenXmlWriter.WriteStartElement(oTitleRow)
                Dim oTitleCell As New Cell()
                oTitleCell.DataType = CellValues.String
                oTitleCell.StyleIndex = 14UI
                Dim oTitleValue As New CellValue()
                oTitleValue.Text = Productname & " v" & productVersion & " , " & DateTime.Now
                oTitleCell.Append(oTitleValue)
                m_oOpenXmlWriter.WriteElement(oTitleCell)
                m_oOpenXmlWriter.WriteEndElement()

                Dim oBlankRow As New Row()
                m_oOpenXmlWriter.WriteStartElement(oBlankRow)
                m_oOpenXmlWriter.WriteEndElement()
                m_i64RecordCount += 2
                oTitleRow = Nothing : oTitleCell = Nothing : oTitleValue = Nothing : oBlankRow = Nothing
            End If
            ' Each ReportHeaders entry becomes its own one-cell row, "key: value", followed by one
            ' empty row. Every one of these rows adds 1 to the count.
            If Not m_bReportHeadersInitialized Then
                m_bReportHeadersInitialized = True
                Dim sFooterName As String = String.Empty
                Dim oRow As New Row()

                For Each sFooter As String In ReportHeaders.Keys
                    Dim oNewCell As New Cell()
                    Dim newRow As New Row()
                    Dim newCellvalue As New CellValue()
                    oNewCell.StyleIndex = 14UI
                    m_oOpenXmlWriter.WriteStartElement(newRow)
                    ReportHeaders.TryGetValue(sFooter, sFooterName)
                    oNewCell.DataType = CellValues.String

                    newCellvalue.Text = sFooter + ": " + sFooterName
                    oNewCell.Append(newCellvalue)

                    m_oOpenXmlWriter.WriteElement(oNewCell)

                    m_oOpenXmlWriter.WriteEndElement()
                    m_i64RecordCount += 1
                    newCellvalue = Nothing
                    newRow = Nothing : oNewCell = Nothing

                Next
                m_oOpenXmlWriter.WriteStartElement(oRow) 'new row
                m_oOpenXmlWriter.WriteEndElement() 'end row
                m_i64RecordCount += 1
                oRow = Nothing
            End If

            ' The column header row stops at ColumnName, so that column and any after it never
            ' appear. If ColumnName is empty, every header is written unless a header is itself
            ' empty.
            If Not IsReportInitialized Then
                IsReportInitialized = True
                Dim oRow As New Row()
                m_oOpenXmlWriter.WriteStartElement(oRow)
                For Each header As String In Headers
                    If String.Equals(header, ColumnName, StringComparison.InvariantCultureIgnoreCase) Then Exit For
                    Dim objCello As New Cell()
                    objCello.DataType = CellValues.String

                    Dim oCellValue = New CellValue()
                    objCello.StyleIndex = 14UI
                    oCellValue.Text = header
                    objCello.Append(oCellValue)
                    m_oOpenXmlWriter.WriteElement(objCello)
                    objCello = Nothing : oCellValue = Nothing

                Next
                ' The extra "Highlight Comments" header cell is written only when highlighting
                ' uses the lists instead of the colour dictionary.
                If IsHighlightNeeded And ItemstoHighlightwithColor Is Nothing Then
                    Dim objCello As New Cell()
                    objCello.DataType = CellValues.String
                    Dim oCellValue = New CellValue()
                    oCellValue.Text = "Highlight Comments"
                    objCello.Append(oCellValue)
                    m_oOpenXmlWriter.WriteElement(objCello)
                End If
                oRow = Nothing
                m_oOpenXmlWriter.WriteEndElement()
                m_i64RecordCount += 1

            End If



            ' The colour keys are copied into lists for the per-record loops. The colours are
            ' looked up later in the dictionaries by key.
            If IsHighlightNeeded And Not IsNothing(ItemstoHighlightwithColor) Then

                For Each s As String In ItemstoHighlightwithColor.Keys
                    If True = True Then ColorsListforHighlighting.Add(s)
                Next

            End If

            If IsHighlightNeeded And Not IsNothing(ItemstoHighlightwithBackColor) Then

                For Each s As String In ItemstoHighlightwithBackColor.Keys
                    If True Then BgColorsList4highlighting.Add(s)
                Next

            End If

            Do While dataReader.Read()



                For Each column In Headers

                    ' A blank separator row is written when the ColumnName value equals
                    ' GlobalddlValue. For values No, No, Yes, Yes, No, separators come before
                    ' records 1, 3 and 5. The comparison is case-sensitive, so "no" never matches.
                    If String.Equals(column, ColumnName, StringComparison.InvariantCultureIgnoreCase) Then
                        If String.Equals(dataReader.Item(column).ToString, GlobalddlValue) Then

                            Dim oRow As New Row()


                            ' The separator's empty cells use style 11 and stop at ColumnName,
                            ' like the data cells.
                            m_oOpenXmlWriter.WriteStartElement(oRow)
                            For Each header As String In Headers

                                Dim objCello As New Cell()
                                objCello.DataType = CellValues.String

                                Dim oCellValue = New CellValue()
                                If String.Equals(header, ColumnName, StringComparison.InvariantCultureIgnoreCase) Then
                                    Exit For
                                End If
                                objCello.StyleIndex = 11UI
                                oCellValue.Text = ""
                                objCello.Append(oCellValue)
                                m_oOpenXmlWriter.WriteElement(objCello)
                                objCello = Nothing : oCellValue = Nothing
                            Next
                            oRow = Nothing
                            m_oOpenXmlWriter.WriteEndElement() 'end row
                            m_i64RecordCount += 1
                            If GlobalddlValue = "No" Then
                                GlobalddlValue = "Yes"
                            ElseIf GlobalddlValue = "Yes" Then
                                GlobalddlValue = "No"
                            End If


                        End If


                    End If

                Next

                ' The record's row is opened here and closed only after the cells are written and
                ' any sheet switch is done.
                Dim oDatarow As New Row()
                m_oOpenXmlWriter.WriteStartElement(oDatarow)
                needtoAddnewRow = False
                ispresentinList = False
                needBgHighlighter = ""

                ' Sets the row background from the "Yes" or "No" rule keys. When several match,
                ' the last one checked wins. needBgHighlighter is reset for each record, so a
                ' record with no matching rule has no background colour.
                For Each header As String In Headers

                    If IsHighlightNeeded And Not IsNothing(ItemstoHighlightwithBackColor) Then
                        For Each temp As String In BgColorsList4highlighting
                            If mGlob.IsListContaningValueForBackColor(dataReader.Item(header).ToString, temp, header, ColumnName, IsHighlightedBgColor) Then

                                ispresentinList = True
                                If String.Equals("Yes", temp, StringComparison.InvariantCultureIgnoreCase) Then
                                    needBgHighlighter = ItemstoHighlightwithBackColor(temp)
                                ElseIf String.Equals("No", temp, StringComparison.InvariantCultureIgnoreCase) Then
                                    needBgHighlighter = ItemstoHighlightwithBackColor(temp)
                                End If
                            End If

                        Next
                    End If

                Next
                ' The search stops at the first header that matches any rule. With the colour
                ' dictionary, the first matching key in key order sets needHighlighter.
                For Each header As String In Headers


                    keyHasValue = False
                    isclearbackcolor = False

                    If IsHighlightNeeded And Not IsNothing(ItemstoHighlightwithColor) Then
                        For Each temp As String In ColorsListforHighlighting
                            If mGlob.IsListContaningValue(dataReader.Item(header).ToString, temp, header, Columnkey, IsHighlightedBgColor) Then

                                isclearbackcolor = True
                                If String.Equals("Modified", temp, StringComparison.InvariantCultureIgnoreCase) Then
                                    needHighlighter = ItemstoHighlightwithColor(temp)
                                Else
                                    needHighlighter = ItemstoHighlightwithColor(temp)
                                End If

                                Exit For
                            End If
                        Next
                        If isclearbackcolor Then Exit For
                    ElseIf IsHighlightNeeded AndAlso (mGlob.IsListContaningItem(dataReader.Item(header).ToString, ItemstoHiglight, header, issidUser) Or mGlob.IsListContaningPermissioons(dataReader.Item(header).ToString, PermissionstoHighlight, header, isPermission) Or mGlob.IsListContaningselectedAccounts(dataReader.Item(header).ToString, AccounttoHighlight, header, isaccount)) Then

                        ' With no colour dictionary, a match in the item, permission or account
                        ' list sets keyHasValue, which gives every cell in the row style 1.
                        ' Because Or is used, all three checks run.
                        keyHasValue = True
                        Exit For
                    End If

                Next
                For Each header As String In Headers


                    If String.Equals(header, ColumnName, StringComparison.InvariantCultureIgnoreCase) Then

                        Exit For
                    End If
                    Dim cello As New Cell()
                    cello.DataType = CellValues.String
                    Dim oCellValue = New CellValue()

                    ' sblink holds only the current cell's text. It is cleared after each cell.
                    sblink.Append(dataReader.Item(header).ToString())

                    If keyHasValue Then cello.StyleIndex = 1UI
                    ' The foreground match picks styles from the background. For example, Blue
                    ' with LightGray gives 9 on Folder Path and Sub-Folders and 10 elsewhere,
                    ' while White gives 11 and 12. The colour strings are compared
                    ' case-sensitively, and any other combination leaves the default style.
                    If isclearbackcolor Then
                        If needHighlighter = "Blue" Then
                            If needBgHighlighter = "LightGray" Then
                                If String.Equals(header, "Folder Path") Or String.Equals(header, "Sub-Folders") Then
                                    cello.StyleIndex = 9UI
                                Else
                                    cello.StyleIndex = 10UI

                                End If
                            ElseIf needBgHighlighter = "White" Then
                                If String.Equals(header, "Folder Path") Or String.Equals(header, "Sub-Folders") Then
                                    cello.StyleIndex = 11UI
                                Else
                                    cello.StyleIndex = 12UI
                                End If
                            End If

                        End If
                    ElseIf ispresentinList And Not isclearbackcolor Then 'not highlighted gridlines if value present in must highlight list
                        ' With only a background match, LightGray maps to 9 and White to 11. These
                        ' can replace the style 1 set from keyHasValue.
                        If needBgHighlighter = "LightGray" Then
                            cello.StyleIndex = 9UI
                        ElseIf needBgHighlighter = "White" Then
                            cello.StyleIndex = 11UI
                        End If

                    End If
                    ' A path matching the previous record's Folder Path (ignoring case) is written
                    ' blank. For example, after "D:\Share", a second "d:\share" row shows an empty
                    ' Folder Path, and a later Sub-Folders cell in that row is blanked too. If
                    ' Sub-Folders comes before Folder Path in Headers, it is not affected. The
                    ' header name is matched case-sensitively for Folder Path but not for
                    ' Sub-Folders.
                    If (String.Equals(header, "Folder Path", StringComparison.InvariantCulture) Or String.Equals(header, "Sub-Folders", StringComparison.InvariantCultureIgnoreCase)) Then

                        If String.Equals(lastFilePath, sblink.ToString(), StringComparison.InvariantCultureIgnoreCase) Then
                            'It Does not Write same lastFilePath multiple time
                            oCellValue.Text = ""
                            cello.Append(oCellValue)
                            m_oOpenXmlWriter.WriteElement(cello)
                            needtoAddnewRow = True

                        ElseIf needtoAddnewRow Then
                            oCellValue.Text = ""
                            cello.Append(oCellValue)
                            m_oOpenXmlWriter.WriteElement(cello)
                        Else
                            oCellValue.Text = sblink.ToString()

                            cello.Append(oCellValue)
                            m_oOpenXmlWriter.WriteElement(cello)

                        End If
                    Else
                        oCellValue.Text = sblink.ToString()

                        cello.Append(oCellValue)
                        m_oOpenXmlWriter.WriteElement(cello)

                    End If
                    sblink.Length = 0

                    cello = Nothing : oCellValue = Nothing
                Next

                oDatarow = Nothing
                ' The data row is counted, and once the count reaches m_i64MaxNumberOfRecord,
                ' output moves to the next pre-created worksheet part.
                m_i64RecordCount += 1
                If m_i64RecordCount >= m_i64MaxNumberOfRecord Then
                    Dim rId3 As String
                    rId3 = m_oWorkbookPart.GetIdOfPart(m_oWorksheetPart)


                    m_lSheetCount += 1
                    m_i64RecordCount = 0

                    ' After the increment, m_lSheetCount is used as the index into
                    ' m_oWorksheetParts, so a switch needs Count to be greater than it. For
                    ' example, with two parts the first switch uses index 1. The next switch finds
                    ' Count equal to 2 and stops.
                    If m_lSheetCount > 0 AndAlso m_oWorksheetParts.Count > m_lSheetCount Then


                        m_i64RecordCount = 0
                        IsReportInitialized = False

                        m_oOpenXmlWriter.WriteEndElement() 'sheet data outside the ending tag

                        m_oOpenXmlWriter.WriteEndElement() 'worksheet outside the ending tag

                        ' The old writer is closed before ClearResource and before a new writer is
                        ' created on the next part.
                        m_oOpenXmlWriter.Close()

                        Call ClearResource()
                        m_oWorksheetPart = m_oWorksheetParts.Item(m_lSheetCount)


                        'create new writer

                        m_oOpenXmlWriter = OpenXmlWriter.Create(m_oWorksheetPart)


                        'start new sheet

                        m_oOpenXmlWriter.WriteStartElement(New Worksheet())

                        m_oOpenXmlWriter.WriteStartElement(New SheetData())


                        ' IsReportInitialized was just cleared, so this header row is always
                        ' written on a new sheet. Like the first sheet, it stops before
                        ' ColumnName. The title and report
                        ' header rows are not repeated.
                        If Not IsReportInitialized Then
                            ' The header row on the new sheet adds 1 to the fresh count.
                            IsReportInitialized = True
                            Dim oRow As New Row()
                            m_oOpenXmlWriter.WriteStartElement(oRow)
                            For Each header As String In Headers
                                If String.Equals(header, ColumnName, StringComparison.InvariantCultureIgnoreCase) Then Exit For
                                Dim objCello As New Cell()
                                objCello.DataType = CellValues.String

                                Dim oCellValue = New CellValue()
                                objCello.StyleIndex = 14UI
                                oCellValue.Text = header
                                objCello.Append(oCellValue)
                                m_oOpenXmlWriter.WriteElement(objCello)
                                objCello = Nothing : oCellValue = Nothing
                            Next
                            m_oOpenXmlWriter.WriteEndElement()
                            m_i64RecordCount += 1
                            oRow = Nothing
                        End If
                        ' The record's cells already went to the previous sheet. This empty row is
                        ' opened so that the shared end-row call below has an element to close,
                        ' and it is counted as a row.
                        m_oOpenXmlWriter.WriteStartElement(New Row())
                        m_i64RecordCount += 1

                    Else
                        ' With no parts left, the open row is closed and the method returns.
                        ' Remaining reader records are not written.
                        mGlob.WriteToLog(Err.Number, "Exiting since there are no more sheets to fill data", MODULE_NAME, "AppendDatareaderforMDB")
                        m_oOpenXmlWriter.WriteEndElement() 'end row
                        Exit Sub
                    End If
                End If

                m_oOpenXmlWriter.WriteEndElement() 'end row

                'if evaluation then apply eval restrictions
                If IsEval Then
                    ' mGlob.EvalCounter is kept outside this method, so the limit counts records
                    ' across calls. With EVAL_RECORD_COUNT 100, the loop stops after the 100th
                    ' record is written, and m_bReportCompleted is set.
                    mGlob.EvalCounter = mGlob.EvalCounter + 1
                    If mGlob.EvalCounter >= mGlob.EVAL_RECORD_COUNT Then
                        m_bReportCompleted = True
                        Exit Do
                    End If

                    'if NFR License or Consultancy License then apply eval restrictions
                ElseIf mGlob.LicenseType = "NFR License" Or mGlob.LicenseType = "Consulting License" Then
                    ' For NFR and Consulting licenses, an EVAL_RECORD_COUNT of -1 turns the record
                    ' limit off.
                    If Not mGlob.EVAL_RECORD_COUNT = -1 Then

                        mGlob.EvalCounter = mGlob.EvalCounter + 1
                        If mGlob.EvalCounter >= mGlob.EVAL_RECORD_COUNT Then
                            m_bReportCompleted = True
                            Exit Do
                        End If
                    End If
                Else
                    'Full license
                End If
                sblink.Length = 0
                ' The Folder Path field is read from the reader even when it is not in Headers. It
                ' is compared with the next record's path cells.
                lastFilePath = dataReader.Item("Folder Path").ToString()
            Loop
        Catch ex As Exception
            ' Any exception ends the append and is logged with Err details. The caller receives no
            ' error.
            mGlob.WriteToLog(Err.Number, Err.Description, MODULE_NAME, "AppendDataReaderforSQL")
        End Try
    End Sub

End Class
