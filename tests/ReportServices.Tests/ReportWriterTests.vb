Imports System.Text.RegularExpressions
Imports DocumentFormat.OpenXml.Packaging
Imports Pelvera.ReportServices
Imports Sheet = DocumentFormat.OpenXml.Spreadsheet

''' <summary>
''' The three report writers fed a DataTable through ScheduleExporter (the no-UI front door), and
''' Main's dialog-driven grid export. Each file is read back and flattened to rows of cells.
''' </summary>
Public Class ReportWriterTests
    Implements IDisposable

    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "rs-tests-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Dir, True)
    End Sub

    Private Shared Function Staff(ByVal count As Integer) As DataTable
        Dim table As New DataTable()
        table.Columns.Add("Name")
        table.Columns.Add("City")
        For i As Integer = 1 To count
            table.Rows.Add("Person " & i, "City " & i)
        Next
        Return table
    End Function

    ''' <summary>Runs a scheduled export of the table and returns the file's rows.</summary>
    Private Function Export(ByVal format As String, ByVal table As DataTable, ByVal isEval As Boolean, ByVal evalCount As Long) As List(Of String)
        Dim writer As Object = Nothing
        Dim exporter As New ScheduleExporter("Test Product", "TP", "2.0", Dir, Dir, isEval, "Staff", "today", format,
                                             writer, New Dictionary(Of String, String) From {{"Department", "Sales"}}, evalCount, table.Columns.Count)
        writer.AppendDataFromDataTable(table)
        exporter.EndCustomExportprocess(writer)
        Return ReadRows(Path.Combine(Dir, "Staff." & format))
    End Function

    ''' <summary>Each row as its cells joined by "|"; "key: value" and "product , date" cells are split.</summary>
    Private Shared Function ReadRows(ByVal fileName As String) As List(Of String)
        Dim rows As New List(Of String())
        Select Case Path.GetExtension(fileName)
            Case ".CSV"
                rows = File.ReadAllLines(fileName).Where(Function(l) l <> "").Select(Function(l) l.Split(","c)).ToList()
            Case ".HTML"
                For Each tr As Match In Regex.Matches(File.ReadAllText(fileName), "<Tr[^>]*>(.*?)</Tr>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
                    rows.Add(Regex.Matches(tr.Groups(1).Value, "<T[dh][^>]*>(.*?)</T[dh]>", RegexOptions.Singleline Or RegexOptions.IgnoreCase).
                             Cast(Of Match)().Select(Function(m) Regex.Replace(m.Groups(1).Value, "<[^>]+>|&nbsp;", "")).ToArray())
                Next
            Case ".XLSX"
                Using doc = SpreadsheetDocument.Open(fileName, False)
                    Dim first = doc.WorkbookPart.Workbook.Descendants(Of Sheet.Sheet)().First()
                    Dim part = DirectCast(doc.WorkbookPart.GetPartById(first.Id), WorksheetPart)
                    rows = part.Worksheet.Descendants(Of Sheet.Row)().Select(Function(r) r.Elements(Of Sheet.Cell)().Select(Function(c) c.CellValue.Text).ToArray()).ToList()
                End Using
        End Select
        Return rows.Select(Function(cells) String.Join("|", cells.SelectMany(Function(c) c.Trim(""""c).Split({": ", " , "}, StringSplitOptions.None)).
                                                                  Select(Function(c) c.Trim().TrimEnd(":"c)))).Where(Function(r) r.Trim("|"c) <> "").ToList()
    End Function

    <Theory>
    <InlineData("CSV")>
    <InlineData("HTML")>
    <InlineData("XLSX")>
    Public Sub DataTable_IsWrittenWithTitleBlockHeadersAndRows(ByVal format As String)
        Dim rows = Export(format, Staff(3), False, 10)

        Assert.StartsWith("Test Product v2.0|", rows(0))
        Dim headerAt = rows.IndexOf("Name|City")
        Assert.True(rows.IndexOf("Report Name|Staff") > 0, String.Join(vbLf, rows))
        Assert.True(rows.IndexOf("Department|Sales") > rows.IndexOf("Report Name|Staff"), String.Join(vbLf, rows))
        Assert.True(headerAt > rows.IndexOf("Department|Sales"), String.Join(vbLf, rows))
        Assert.Equal({"Person 1|City 1", "Person 2|City 2", "Person 3|City 3"}, rows.Skip(headerAt + 1).Take(3))
    End Sub

    <Theory>
    <InlineData("CSV")>
    <InlineData("HTML")>
    <InlineData("XLSX")>
    Public Sub EvaluationExport_StopsAtTheRowCap(ByVal format As String)
        Dim rows = Export(format, Staff(5), True, 2)

        Dim dataRows = rows.Skip(rows.IndexOf("Name|City") + 1).Where(Function(r) r.StartsWith("Person ")).ToList()
        Assert.Equal({"Person 1|City 1", "Person 2|City 2"}, dataRows)
    End Sub

    <Fact>
    Public Sub CsvCell_WithQuotes_KeepsEveryQuoteDoubled()
        Dim table = Staff(0)
        table.Rows.Add("""Quoted"" start", "5"" disk")
        Export("CSV", table, False, 10)

        Assert.Contains("""""""Quoted"""" start"",""5"""" disk""", File.ReadAllLines(Path.Combine(Dir, "Staff.CSV")))
    End Sub

    <Fact>
    Public Sub FailedExport_IsLoggedInTheErrorLogFolder_AndDoesNotThrow()
        Dim errorLog = Path.Combine(Dir, "ErrorLog")
        Directory.CreateDirectory(errorLog)
        Dim writer As Object = Nothing
        ' The report folder does not exist, so the writer cannot create its file.
        Dim exporter As New ScheduleExporter("Test Product", "TP", "2.0", Path.Combine(Dir, "missing"), errorLog, False, "Staff", "today", "CSV", writer)
        writer.AppendDataFromDatatable(Staff(1))
        exporter.EndCustomExportprocess(writer)

        Dim log = File.ReadAllText(Directory.GetFiles(errorLog).Single())
        Assert.Contains("StartReportProcessing", log)
        Assert.Contains("EndReportProcessing", log)
    End Sub

    <Fact>
    Public Sub XlsxUserReport_AfterATableThatFails_TheNextTableIsStillInTheSheet()
        Dim writer As Object = Nothing
        Dim exporter As New ScheduleExporter("Test Product", "TP", "2.0", Dir, Dir, False, "Staff", "today", "XLSX", writer)
        ' A parent expander without its parent column name: the first row fails and is logged.
        writer.AppendUserReportDataFromDataTable(Staff(1), "TRUE", "Name")
        writer.AppendUserReportDataFromDataTable(Staff(2), "TRUE")
        exporter.EndCustomExportprocess(writer)

        Assert.Equal({"Person 1|City 1", "Person 2|City 2"}, ReadRows(Path.Combine(Dir, "Staff.XLSX")).Skip(2))
    End Sub

    <Fact>
    Public Sub XlsxFromCsv_TheCsvLinesBecomeTheSheetRows()
        Dim excel As New CustomExcelExport() With {.InputFileName = Path.Combine(Dir, "Grid.XLSX")}
        excel.CreateSpreadsheetWorkbook(excel.InputFileName)
        File.WriteAllLines(Path.Combine(Dir, "Grid.CSV"), {"Name,City", "Person 1,""City, 1"""})
        excel.ExportContentsToExcelUsingCSV(Path.Combine(Dir, "Grid.CSV"))

        Assert.Equal({"Name|City", "Person 1|City, 1"}, ReadRows(excel.InputFileName))
    End Sub

    <Fact>
    Public Sub Main_GridExport_ThroughTheDialog_WritesTheGridAndReportsSuccess()
        Dim writer As Object = Nothing
        Dim boxes As New List(Of String)
        Using user As New Timer() With {.Interval = 100}
            ' The user: OK in the export dialog (HTML, the first format), OK in the message box.
            AddHandler user.Tick, Sub()
                                      For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                          If TypeOf f Is ExportOptions AndAlso f.Visible Then
                                              DirectCast(f.Controls.Find("chkExporttoTimeStampFolder", True)(0), CheckBox).Checked = False
                                              DirectCast(f.Controls.Find("cmdOk", True)(0), Button).PerformClick()
                                          ElseIf f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                                              boxes.Add(f.Text)
                                              f.Close()
                                          End If
                                      Next
                                  End Sub
            user.Start()
            Dim interactive As New Main("Test Product", "TP", "2.0", Dir, Dir, False, "Grid", "today", writer, Nothing, 10, "CSV")
            writer.AppendDataFromDatatable(Staff(0))
            interactive.EndCustomExportprocess(writer)
            Dim grid As New DataGridView() With {.BindingContext = New BindingContext(), .AllowUserToAddRows = False, .DataSource = Staff(2)}
            interactive.Grd = grid

            Assert.True(interactive.ExportReportsUsingCustomExport())
        End Using

        Assert.Equal(2, boxes.Count)
        Dim csv = ReadRows(Path.Combine(Dir, "Export", "Grid.CSV"))
        Assert.Equal({"Report Name|Grid", "Name|City", "No data is available"}, csv.Skip(1))
        Dim html = ReadRows(Path.Combine(Dir, "Export", "Grid.HTML"))
        Assert.Equal({"Name|City", "Person 1|City 1", "Person 2|City 2"}, html.Skip(html.IndexOf("Name|City")))
    End Sub
End Class
