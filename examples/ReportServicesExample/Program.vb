Imports System.IO
Imports Pelvera.ReportServices

''' <summary>
''' Exports one small table three ways: Main's dialog to CSV, Main's grid export to HTML and
''' ScheduleExporter to XLSX. The dialogs are the user's part; Answer plays the user.
''' Usage: ReportServicesExample.exe [output folder]   (default: ./report-example)
''' </summary>
Module Program

    Private WithEvents User As New Timer() With {.Interval = 200}
    Private WantedFormat As String

    Function Main(ByVal args() As String) As Integer
        Dim outDir As String = Path.GetFullPath(If(args.Length > 0, args(0), "report-example"))
        If Directory.Exists(outDir) Then Directory.Delete(outDir, True)
        Directory.CreateDirectory(outDir)
        Dim headers As New Dictionary(Of String, String) From {{"Department", "Sales"}}

        Dim table As New DataTable("Staff")
        table.Columns.Add("Name")
        table.Columns.Add("City")
        table.Columns.Add("Phone")
        table.Rows.Add("Ann Lee", "Oslo", "555-0101")
        table.Rows.Add("Bo Chan", "Rome", "555-0102")
        table.Rows.Add("Cy Diaz", "Lima", "555-0103")
        User.Start()

        ' 1. Main: the dialog picks folder, name and format, Main starts the writer, the caller
        '    appends its rows and ends the report. The error log goes into outDir.
        WantedFormat = "CSV"
        Dim writer As Object = Nothing
        Dim interactive As New Main("Report Services Example", "Example", "1.0", outDir, outDir, True,
                                    "Staff", Now.ToString(), writer, headers, 10, "CSV")
        writer.AppendDataFromDatatable(table)
        interactive.EndCustomExportprocess(writer)

        ' 2. Main again: the dialog, then the rows of a DataGridView.
        WantedFormat = "HTML"
        Dim grid As New DataGridView() With {.BindingContext = New BindingContext(), .AllowUserToAddRows = False}
        grid.DataSource = table
        interactive.Grd = grid
        interactive.ExportReportsUsingCustomExport()

        ' 3. ScheduleExporter, no UI. Its own data calls, ScheduleReportExportSQL and
        '    ScheduleReportExportMDB, read SQL Server and Access, which do not run here, so the
        '    caller appends the table to the writer it hands back.
        Dim xlsx As Object = Nothing
        Dim scheduled As New ScheduleExporter("Report Services Example", "Example", "1.0", outDir, outDir, True,
                                              "Staff", Now.ToString(), "XLSX", xlsx, headers, 10, table.Columns.Count)
        xlsx.AppendDataFromDataTable(table)
        scheduled.EndCustomExportprocess(xlsx)

        User.Stop()
        For Each f As String In Directory.GetFiles(outDir, "Staff.*", SearchOption.AllDirectories)
            Console.WriteLine(f)
        Next
        Return If(Directory.GetFiles(outDir, "Staff.*", SearchOption.AllDirectories).Length = 3, 0, 1)
    End Function

    ''' <summary>
    ''' The user: in the export dialog picks the format, no time-stamped sub-folder, and OK;
    ''' acknowledges the "exported successfully" box.
    ''' </summary>
    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles User.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf f Is ExportOptions AndAlso f.Visible Then
                f.Controls.Find("cmbFileType", True)(0).Text = WantedFormat
                DirectCast(f.Controls.Find("chkExporttoTimeStampFolder", True)(0), CheckBox).Checked = False
                DirectCast(f.Controls.Find("cmdOk", True)(0), Button).PerformClick()
            ElseIf f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                f.Close()
            End If
        Next
    End Sub
End Module
