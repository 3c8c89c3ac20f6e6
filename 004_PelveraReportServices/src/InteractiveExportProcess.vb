' Exports one report as HTML, CSV or Excel, with rows taken from a grid view, an Access database
' through Jet OLE DB, or SQL Server. Every public method follows the same three phases on one
' exporter object: start it with headers and file settings, append the rows, then end it. The
' settings object in objExportSettingsInfo supplies the format, names, paths and grid, so it must
' be assigned before any method is called. The three exporter fields carry state between the
' phases of a single call, and each method replaces the one it uses with a fresh instance.
' Exceptions are logged through mGlob and never reach the caller.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic

Public Class InteractiveExportProcess

    ''' <summary>
    ''' Exporter fields hold state from StartReportProcessing through EndReportProcessing within one
    ''' call. Each method assigns a new instance before use, so headers added in one export never
    ''' carry over into the next. The instances created here are only used if an append or end step
    ''' runs without a matching start.
    ''' </summary>
    Private objCSVExport As New CustomCSVExport
    Private objHTMLExport As New CustomHTMLExport
    Private objExcelExport As New CustomExcelExport
    ''' <summary>
    ''' Passed to mGlob.WriteToLog as the source of every logged error in this class.
    ''' </summary>
    Const ModuleName = "Pelvera.ReportServices - InteractiveExportProcess"
    ''' <summary>
    ''' Input for every method: format, report and application names, output directory, headers,
    ''' grid and Excel version. If it is Nothing, the first access throws and the enclosing Catch
    ''' logs the error.
    ''' </summary>
    Property objExportSettingsInfo As ExportSettingsInfo

    ''' <summary>
    ''' Exports the rows of objExportSettingsInfo.Grd. The format is tested three times, once for
    ''' each phase, and the tests use the same branches each time, so start, append and end always
    ''' hit the same exporter. A format such as "SQL" or any unlisted value starts no exporter and
    ''' writes nothing. Only mGlob.ReportFormat is updated in that case.
    ''' </summary>
    Sub ExportFromGridView()

        Try
            ' Updates the shared global format before any exporter is created, so code that reads
            ' mGlob.ReportFormat during the export sees the current format.
            mGlob.ReportFormat = objExportSettingsInfo.ExportFormat
            Dim strOutputValue As String = String.Empty

            'Begin - Report Begining Processing
            If objExportSettingsInfo.ExportFormat = "HTML" Then
                ' The fixed headers "Report Name" and optional "Generated on" are added first,
                ' then the caller's extra headers. Because of this order, the fixed entries win
                ' when a key repeats.
                objHTMLExport = New CustomHTMLExport()
                With objHTMLExport
                    .ReportHeaders.Add("Report Name", objExportSettingsInfo.ReportName)
                    ' "Generated on" is added only for a non-empty date, so an empty or Nothing
                    ' date produces no such row.
                    If Not String.IsNullOrEmpty(objExportSettingsInfo.ReportGenerateDate) Then .ReportHeaders.Add("Generated on", objExportSettingsInfo.ReportGenerateDate)
                    If objExportSettingsInfo.ReportHeadervalues.Count <> 0 Then
                        For Each strheadkey As String In objExportSettingsInfo.ReportHeadervalues.Keys
                            ' TryGetValue reads the value for a key taken from the same
                            ' dictionary, so the lookup always succeeds. strOutputValue is reused
                            ' across iterations.
                            objExportSettingsInfo.ReportHeadervalues.TryGetValue(strheadkey, strOutputValue)
                            ' The ContainsKey guard keeps Dictionary.Add from throwing on a key
                            ' that is already present. For example, an extra header "Report Name"
                            ' is skipped here because the fixed header already used that key.
                            If Not .ReportHeaders.ContainsKey(strheadkey) Then : .ReportHeaders.Add(strheadkey, strOutputValue) : End If
                        Next
                    End If
                    .ReportName = objExportSettingsInfo.ReportName
                    .Productname = objExportSettingsInfo.ApplicationName
                    .ProductVersion = objExportSettingsInfo.ApplicationVersion
                    ' Output path is the application directory plus ReportName and the format as
                    ' the extension. For example, ReportName "Users" and HTML give
                    ' "<dir>\Users.HTML".
                    .InputFileName = IO.Path.Combine(objExportSettingsInfo.ApplicationDirectoryPath, objExportSettingsInfo.ReportName & "." & objExportSettingsInfo.ExportFormat)
                    .IsEval = objExportSettingsInfo.IsEval
                    .StartReportProcessing()
                End With
            ElseIf objExportSettingsInfo.ExportFormat = "CSV" Then
                objCSVExport = New CustomCSVExport()
                With objCSVExport
                    ' The CSV branch keys its fixed header as "Report Name:" with a colon. An
                    ' extra header named "Report Name" therefore does not collide, and both rows
                    ' are added.
                    .ReportHeaders.Add("Report Name:", objExportSettingsInfo.ReportName)
                    If Not String.IsNullOrEmpty(objExportSettingsInfo.ReportGenerateDate) Then .ReportHeaders.Add("Generated on", objExportSettingsInfo.ReportGenerateDate)
                    If objExportSettingsInfo.ReportHeadervalues.Count <> 0 Then
                        For Each strheadkey As String In objExportSettingsInfo.ReportHeadervalues.Keys
                            objExportSettingsInfo.ReportHeadervalues.TryGetValue(strheadkey, strOutputValue)
                            If Not .ReportHeaders.ContainsKey(strheadkey) Then : .ReportHeaders.Add(strheadkey, strOutputValue) : End If
                        Next
                    End If
                    .ReportName = objExportSettingsInfo.ReportName
                    .Productname = objExportSettingsInfo.ApplicationName
                    .ProductVersion = objExportSettingsInfo.ApplicationVersion
                    .InputFileName = IO.Path.Combine(objExportSettingsInfo.ApplicationDirectoryPath, objExportSettingsInfo.ReportName & "." & objExportSettingsInfo.ExportFormat)
                    .IsEval = objExportSettingsInfo.IsEval
                    .StartReportProcessing()
                End With
            ElseIf objExportSettingsInfo.ExportFormat = "XLS" Or objExportSettingsInfo.ExportFormat = "XLSX" Then
                ' XLS and XLSX share this branch and the CustomExcelExport class. The two formats
                ' differ only through XLSVersion.
                objExcelExport = New CustomExcelExport()
                With objExcelExport
                    .ReportHeaders.Add("Report Name", objExportSettingsInfo.ReportName)
                    If Not String.IsNullOrEmpty(objExportSettingsInfo.ReportGenerateDate) Then .ReportHeaders.Add("Generated on", objExportSettingsInfo.ReportGenerateDate)
                    If objExportSettingsInfo.ReportHeadervalues.Count <> 0 Then
                        For Each strheadkey As String In objExportSettingsInfo.ReportHeadervalues.Keys
                            objExportSettingsInfo.ReportHeadervalues.TryGetValue(strheadkey, strOutputValue)
                            If Not .ReportHeaders.ContainsKey(strheadkey) Then : .ReportHeaders.Add(strheadkey, strOutputValue) : End If
                        Next
                    End If
                    .Reportname = objExportSettingsInfo.ReportName
                    .Productname = objExportSettingsInfo.ApplicationName
                    .productVersion = objExportSettingsInfo.ApplicationVersion
                    ' The extension is always ".XLSX" here, even when ExportFormat is "XLS". For
                    ' example, ReportName "Users" gives "<dir>\Users.XLSX" in both cases.
                    .InputFileName = IO.Path.Combine(objExportSettingsInfo.ApplicationDirectoryPath, objExportSettingsInfo.ReportName & ".XLSX")
                    .IsEval = objExportSettingsInfo.IsEval
                    ' XLSVersion is set only on the Excel exporter. The HTML and CSV branches have
                    ' no equivalent.
                    .XLSVersion = objExportSettingsInfo.XLSVersion
                    .StartReportProcessing()
                End With
            ElseIf objExportSettingsInfo.ExportFormat = "SQL" Then
                'Nothing
            End If
            'END - Report Beginning Processing

            'Process Grid view data
            If objExportSettingsInfo.ExportFormat = "HTML" Then
                ' Grd is passed unchanged to the exporter started above. If the start phase threw,
                ' control has already left for the Catch, so this step is never reached with a
                ' half-configured exporter.
                objHTMLExport.AppendDataFromGridView(objExportSettingsInfo.Grd)
            ElseIf objExportSettingsInfo.ExportFormat = "CSV" Then
                objCSVExport.AppendDataFromGridView(objExportSettingsInfo.Grd)
            ElseIf objExportSettingsInfo.ExportFormat = "XLS" Or objExportSettingsInfo.ExportFormat = "XLSX" Then
                objExcelExport.AppendDataFromGridView(objExportSettingsInfo.Grd)
            End If
            'Ends...

            'Report End Processing
            If objExportSettingsInfo.ExportFormat = "HTML" Then
                ' Ending the report is its own step and comes only after all grid rows have been
                ' appended.
                objHTMLExport.EndReportProcessing("")
            ElseIf objExportSettingsInfo.ExportFormat = "CSV" Then
                objCSVExport.EndReportProcessing("")
            ElseIf objExportSettingsInfo.ExportFormat = "XLS" Or objExportSettingsInfo.ExportFormat = "XLSX" Then
                objExcelExport.EndReportProcessing("")
            End If

        Catch ex As Exception
            ' Err.Number and Err.Description come from the VB Err object that is populated for the
            ' caught exception. The exception is swallowed, so the caller cannot tell success from
            ' failure.
            mGlob.WriteToLog(Err.Number, Err.Description, ModuleName, "ExportFromGridView")
        End Try

    End Sub

    ''' <summary>
    ''' Exports the results of strQuery run against an Access file through the Jet 4.0 OLE DB
    ''' provider. The highlight arguments pass unchanged to the exporter's AppendDatareaderforMDB.
    ''' The query is executed twice: an adapter fill supplies the column names, and a data reader
    ''' supplies the rows.
    ''' </summary>
    Sub ExportInteractiveMDB(ByVal MDBfilename As String, ByVal strQuery As String, Optional ByVal IsHighlightNeeded As Boolean = False, Optional ByVal ItemstoHighlightwithColor As Dictionary(Of String, String) = Nothing, Optional ByVal Columnkey As String = "", Optional ByVal ItemstoHiglight As List(Of String) = Nothing, Optional ByVal PermissionstoHighlight As List(Of String) = Nothing, Optional ByVal AccountstoHighlight As List(Of String) = Nothing)

        Try

            ' Same start phase as ExportFromGridView. With an unlisted format no exporter starts,
            ' but the database is still opened and queried below.
            mGlob.ReportFormat = objExportSettingsInfo.ExportFormat
            Dim strOutputValue As String = String.Empty

            'Begin - Report Begining Processing
            If objExportSettingsInfo.ExportFormat = "HTML" Then
                objHTMLExport = New CustomHTMLExport()
                With objHTMLExport
                    .ReportHeaders.Add("Report Name", objExportSettingsInfo.ReportName)
                    If Not String.IsNullOrEmpty(objExportSettingsInfo.ReportGenerateDate) Then .ReportHeaders.Add("Generated on", objExportSettingsInfo.ReportGenerateDate)
                    If objExportSettingsInfo.ReportHeadervalues.Count <> 0 Then
                        For Each strheadkey As String In objExportSettingsInfo.ReportHeadervalues.Keys
                            objExportSettingsInfo.ReportHeadervalues.TryGetValue(strheadkey, strOutputValue)
                            If Not .ReportHeaders.ContainsKey(strheadkey) Then : .ReportHeaders.Add(strheadkey, strOutputValue) : End If
                        Next
                    End If
                    .ReportName = objExportSettingsInfo.ReportName
                    .Productname = objExportSettingsInfo.ApplicationName
                    .ProductVersion = objExportSettingsInfo.ApplicationVersion
                    .InputFileName = IO.Path.Combine(objExportSettingsInfo.ApplicationDirectoryPath, objExportSettingsInfo.ReportName & "." & objExportSettingsInfo.ExportFormat)
                    .IsEval = objExportSettingsInfo.IsEval
                    .StartReportProcessing()
                End With
            ElseIf objExportSettingsInfo.ExportFormat = "CSV" Then
                objCSVExport = New CustomCSVExport()
                With objCSVExport
                    .ReportHeaders.Add("Report Name:", objExportSettingsInfo.ReportName)
                    If Not String.IsNullOrEmpty(objExportSettingsInfo.ReportGenerateDate) Then .ReportHeaders.Add("Generated on", objExportSettingsInfo.ReportGenerateDate)
                    If objExportSettingsInfo.ReportHeadervalues.Count <> 0 Then
                        For Each strheadkey As String In objExportSettingsInfo.ReportHeadervalues.Keys
                            objExportSettingsInfo.ReportHeadervalues.TryGetValue(strheadkey, strOutputValue)
                            If Not .ReportHeaders.ContainsKey(strheadkey) Then : .ReportHeaders.Add(strheadkey, strOutputValue) : End If
                        Next
                    End If
                    .ReportName = objExportSettingsInfo.ReportName
                    .Productname = objExportSettingsInfo.ApplicationName
                    .ProductVersion = objExportSettingsInfo.ApplicationVersion
                    .InputFileName = IO.Path.Combine(objExportSettingsInfo.ApplicationDirectoryPath, objExportSettingsInfo.ReportName & "." & objExportSettingsInfo.ExportFormat)
                    .IsEval = objExportSettingsInfo.IsEval
                    .StartReportProcessing()
                End With
            ElseIf objExportSettingsInfo.ExportFormat = "XLS" Or objExportSettingsInfo.ExportFormat = "XLSX" Then
                objExcelExport = New CustomExcelExport()
                With objExcelExport
                    .ReportHeaders.Add("Report Name", objExportSettingsInfo.ReportName)
                    If Not String.IsNullOrEmpty(objExportSettingsInfo.ReportGenerateDate) Then .ReportHeaders.Add("Generated on", objExportSettingsInfo.ReportGenerateDate)
                    If objExportSettingsInfo.ReportHeadervalues.Count <> 0 Then
                        For Each strheadkey As String In objExportSettingsInfo.ReportHeadervalues.Keys
                            objExportSettingsInfo.ReportHeadervalues.TryGetValue(strheadkey, strOutputValue)
                            If Not .ReportHeaders.ContainsKey(strheadkey) Then : .ReportHeaders.Add(strheadkey, strOutputValue) : End If
                        Next
                    End If
                    .Reportname = objExportSettingsInfo.ReportName
                    .Productname = objExportSettingsInfo.ApplicationName
                    .productVersion = objExportSettingsInfo.ApplicationVersion
                    .InputFileName = IO.Path.Combine(objExportSettingsInfo.ApplicationDirectoryPath, objExportSettingsInfo.ReportName & ".XLSX")
                    .IsEval = objExportSettingsInfo.IsEval
                    .XLSVersion = objExportSettingsInfo.XLSVersion
                    .StartReportProcessing()
                End With

            End If
            'END - Report Beginning Processing


            Dim con As New OleDbConnection
            ' _listofColumns is filled from the DataTable schema. The appended rows come from the
            ' data reader, not from that table.
            Dim cmd As New OleDbCommand
            Dim _listofColumns As New List(Of String)
            Dim dr As OleDbDataReader
            Dim ConnStr As String = String.Empty
            ' The builder sets the provider and path as separate keys, so a file name that
            ' contains ';' or '=' is quoted rather than read as extra connection settings.
            Dim conBuilder As New OleDbConnectionStringBuilder()
            conBuilder.Provider = "Microsoft.Jet.OLEDB.4.0"
            ' A Nothing file name becomes an empty data source. con.Open then fails, and the outer
            ' Catch logs the error.
            conBuilder.DataSource = If(MDBfilename, String.Empty)
            ConnStr = conBuilder.ConnectionString
            con.ConnectionString = ConnStr
            ' The inner Try has a Finally but no Catch. The reader and connection are closed, and
            ' the exception then reaches the outer Catch to be logged.
            Try
            con.Open()
            cmd.Connection = con
            cmd.CommandText = strQuery
            cmd.CommandType = CommandType.Text
            ' The reader stays open on con while the adapter below uses its own connection built
            ' from the same ConnStr. The adapter fill therefore does not need con.
            dr = cmd.ExecuteReader()
            Dim _reportData As New DataTable()
            ' The adapter is constructed from the query text and connection string, opens its own
            ' connection, and fills _reportData so its column names can be collected.
            Dim _dataadapter As New OleDbDataAdapter(strQuery, ConnStr)
            _dataadapter.Fill(_reportData)

            ' Column names are collected in the order the query returns them. For example, "SELECT
            ' Name, Role" gives ["Name", "Role"].
            For Each dc As DataColumn In _reportData.Columns
                _listofColumns.Add(dc.ColumnName.ToString())
            Next

            ' When the query returns no rows, the Else branch below still calls
            ' EndReportProcessing for the started report.
            If dr IsNot Nothing AndAlso dr.HasRows Then
                ' Read moves the reader to its first row before it is handed to the exporter.
                ' Reading continues from that position inside AppendDatareaderforMDB.
                dr.Read()

                If objExportSettingsInfo.ExportFormat = "HTML" Then
                    objHTMLExport.AppendDatareaderforMDB(dr, _listofColumns, IsHighlightNeeded, ItemstoHighlightwithColor, Columnkey, ItemstoHiglight, PermissionstoHighlight, AccountstoHighlight, Nothing)
                    objHTMLExport.EndReportProcessing("")
                ElseIf objExportSettingsInfo.ExportFormat = "CSV" Then
                    objCSVExport.AppendDatareaderforMDB(dr, _listofColumns, IsHighlightNeeded, ItemstoHighlightwithColor, Columnkey, ItemstoHiglight, PermissionstoHighlight, AccountstoHighlight, Nothing)
                    objCSVExport.EndReportProcessing("")
                ElseIf objExportSettingsInfo.ExportFormat = "XLS" Or objExportSettingsInfo.ExportFormat = "XLSX" Then
                    objExcelExport.AppendDatareaderforMDB(dr, _listofColumns, IsHighlightNeeded, ItemstoHighlightwithColor, Columnkey, ItemstoHiglight, PermissionstoHighlight, AccountstoHighlight, Nothing)
                    objExcelExport.EndReportProcessing("")
                End If

            Else
                ' An empty result still ends the report, so the output contains headers with no
                ' data rows.
                If objExportSettingsInfo.ExportFormat = "HTML" Then
                    objHTMLExport.EndReportProcessing("")
                ElseIf objExportSettingsInfo.ExportFormat = "CSV" Then
                    objCSVExport.EndReportProcessing("")
                ElseIf objExportSettingsInfo.ExportFormat = "XLS" Or objExportSettingsInfo.ExportFormat = "XLSX" Then
                    objExcelExport.EndReportProcessing("")
                End If
            End If

            ' The reader is closed before the connection. Closing them again in Finally has no
            ' effect on an already closed reader or connection.
            dr.Close()
            _dataadapter.Dispose()
            _reportData = Nothing
            cmd = Nothing
            con.Close()
            Finally
                ' dr can be Nothing here if Open or ExecuteReader threw, hence the check before
                ' closing.
                If dr IsNot Nothing Then dr.Close()
                con.Close()
            End Try

        Catch ex As Exception
            mGlob.WriteToLog(Err.Number, Err.Description, ModuleName, "ExportFromGridView")
        End Try

    End Sub

    ''' <summary>
    ''' Exports the results of SQLQuery from SQL Server. Column names come from a DataTable fill,
    ''' and rows come from a data reader on the same open connection. Highlight arguments pass
    ''' through to AppendDatareaderforSQL. Unlike the MDB path, the reader is passed without calling
    ''' Read first, and an empty result goes through the same append and end calls.
    ''' </summary>
    Sub ExportInteractiveSQL(ByVal SQLQuery As String, ByVal DatabaseName As String, ByVal SqlServername As String, ByVal AuthenticationMode As mGlob.AuthenticationMode, ByVal UserName As String, ByVal Password As String, Optional ByVal IsHighlightNeeded As Boolean = False, Optional ByVal ItemstoHighlightwithColor As Dictionary(Of String, String) = Nothing, Optional ByVal Columnkey As String = "", Optional ByVal ItmestoHighlight As List(Of String) = Nothing, Optional ByVal PermissionstoHighlight As List(Of String) = Nothing, Optional ByVal AccountstoHighlight As List(Of String) = Nothing)

        Try

            ' The start phase mirrors ExportFromGridView. For a format outside HTML, CSV, XLS and
            ' XLSX, the query still runs, but nothing is appended or ended.
            mGlob.ReportFormat = objExportSettingsInfo.ExportFormat
            Dim strOutputValue As String = String.Empty

            'Begin - Report Begining Processing
            If objExportSettingsInfo.ExportFormat = "HTML" Then
                objHTMLExport = New CustomHTMLExport()
                With objHTMLExport
                    .ReportHeaders.Add("Report Name", objExportSettingsInfo.ReportName)
                    If Not String.IsNullOrEmpty(objExportSettingsInfo.ReportGenerateDate) Then .ReportHeaders.Add("Generated on", objExportSettingsInfo.ReportGenerateDate)
                    If objExportSettingsInfo.ReportHeadervalues.Count <> 0 Then
                        For Each strheadkey As String In objExportSettingsInfo.ReportHeadervalues.Keys
                            objExportSettingsInfo.ReportHeadervalues.TryGetValue(strheadkey, strOutputValue)
                            If Not .ReportHeaders.ContainsKey(strheadkey) Then : .ReportHeaders.Add(strheadkey, strOutputValue) : End If
                        Next
                    End If
                    .ReportName = objExportSettingsInfo.ReportName
                    .Productname = objExportSettingsInfo.ApplicationName
                    .ProductVersion = objExportSettingsInfo.ApplicationVersion
                    .InputFileName = IO.Path.Combine(objExportSettingsInfo.ApplicationDirectoryPath, objExportSettingsInfo.ReportName & "." & objExportSettingsInfo.ExportFormat)
                    .IsEval = objExportSettingsInfo.IsEval
                    .StartReportProcessing()
                End With
            ElseIf objExportSettingsInfo.ExportFormat = "CSV" Then
                objCSVExport = New CustomCSVExport()
                With objCSVExport
                    .ReportHeaders.Add("Report Name:", objExportSettingsInfo.ReportName)
                    If Not String.IsNullOrEmpty(objExportSettingsInfo.ReportGenerateDate) Then .ReportHeaders.Add("Generated on", objExportSettingsInfo.ReportGenerateDate)
                    If objExportSettingsInfo.ReportHeadervalues.Count <> 0 Then
                        For Each strheadkey As String In objExportSettingsInfo.ReportHeadervalues.Keys
                            objExportSettingsInfo.ReportHeadervalues.TryGetValue(strheadkey, strOutputValue)
                            If Not .ReportHeaders.ContainsKey(strheadkey) Then : .ReportHeaders.Add(strheadkey, strOutputValue) : End If
                        Next
                    End If
                    .ReportName = objExportSettingsInfo.ReportName
                    .Productname = objExportSettingsInfo.ApplicationName
                    .ProductVersion = objExportSettingsInfo.ApplicationVersion
                    .InputFileName = IO.Path.Combine(objExportSettingsInfo.ApplicationDirectoryPath, objExportSettingsInfo.ReportName & "." & objExportSettingsInfo.ExportFormat)
                    .IsEval = objExportSettingsInfo.IsEval
                    .StartReportProcessing()
                End With
            ElseIf objExportSettingsInfo.ExportFormat = "XLS" Or objExportSettingsInfo.ExportFormat = "XLSX" Then
                objExcelExport = New CustomExcelExport()
                With objExcelExport
                    .ReportHeaders.Add("Report Name", objExportSettingsInfo.ReportName)
                    If Not String.IsNullOrEmpty(objExportSettingsInfo.ReportGenerateDate) Then .ReportHeaders.Add("Generated on", objExportSettingsInfo.ReportGenerateDate)
                    If objExportSettingsInfo.ReportHeadervalues.Count <> 0 Then
                        For Each strheadkey As String In objExportSettingsInfo.ReportHeadervalues.Keys
                            objExportSettingsInfo.ReportHeadervalues.TryGetValue(strheadkey, strOutputValue)
                            If Not .ReportHeaders.ContainsKey(strheadkey) Then : .ReportHeaders.Add(strheadkey, strOutputValue) : End If
                        Next
                    End If
                    .Reportname = objExportSettingsInfo.ReportName
                    .Productname = objExportSettingsInfo.ApplicationName
                    .productVersion = objExportSettingsInfo.ApplicationVersion
                    .InputFileName = IO.Path.Combine(objExportSettingsInfo.ApplicationDirectoryPath, objExportSettingsInfo.ReportName & ".XLSX")
                    .IsEval = objExportSettingsInfo.IsEval
                    .XLSVersion = objExportSettingsInfo.XLSVersion
                    .StartReportProcessing()
                End With
            End If
            'END - Report Beginning Processing

            Dim dr As SqlClient.SqlDataReader = Nothing
            Dim Strconnect As String = String.Empty
            Dim cmd As New SqlClient.SqlCommand()
            Dim sCon As New SqlClient.SqlConnection()
            Dim _reportData As DataTable = Nothing
            Dim _listofColumns As New List(Of String)

            ' Server, database and credentials go into separate builder keys. Nothing values
            ' become empty strings rather than causing an exception at this point.
            Dim sqlBuilder As New SqlClient.SqlConnectionStringBuilder()
            sqlBuilder.DataSource = If(SqlServername, String.Empty)
            sqlBuilder.InitialCatalog = If(DatabaseName, String.Empty)
            ' Only SQLAuthentication puts UserName and Password into the connection string. Every
            ' other mode value selects integrated Windows security, and the credentials are
            ' ignored.
            If AuthenticationMode = mGlob.AuthenticationMode.SQLAuthentication Then
                sqlBuilder.UserID = If(UserName, String.Empty)
                sqlBuilder.Password = If(Password, String.Empty)
            Else
                sqlBuilder.IntegratedSecurity = True
            End If
            Strconnect = sqlBuilder.ConnectionString
            ' This replaces the connection created at declaration with one bound to the built
            ' string.
            sCon = New SqlClient.SqlConnection(Strconnect)
            Try
            sCon.Open()
            ' The adapter shares the already open sCon. Fill leaves a connection open if it found
            ' it open, so the reader below can use the same connection.
            Dim _dataadapter As New SqlClient.SqlDataAdapter(SQLQuery, sCon)
            _reportData = New DataTable()
            _dataadapter.Fill(_reportData)
            ' Column names are taken in result order and sent to the exporter as the header row.
            For Each dc As DataColumn In _reportData.Columns
                _listofColumns.Add(dc.ColumnName.ToString())
            Next
            'Added for DataReader

            If dr Is Nothing Then
                ' dr was set to Nothing at declaration and has not been assigned since, so this
                ' block always runs. The fill has finished, so the connection has no other open
                ' reader when ExecuteReader runs.
                cmd = New SqlClient.SqlCommand()
                cmd.Connection = sCon
                cmd.CommandText = SQLQuery
                dr = cmd.ExecuteReader()


                If objExportSettingsInfo.ExportFormat = "HTML" Then
                    ' The reader is handed over unread. AppendDatareaderforSQL consumes it from
                    ' the start, and EndReportProcessing then closes the report.
                    objHTMLExport.AppendDatareaderforSQL(dr, _listofColumns, IsHighlightNeeded, ItemstoHighlightwithColor, Columnkey, ItmestoHighlight, PermissionstoHighlight, AccountstoHighlight, Nothing)
                    objHTMLExport.EndReportProcessing("")
                ElseIf objExportSettingsInfo.ExportFormat = "CSV" Then
                    objCSVExport.AppendDatareaderforSQL(dr, _listofColumns, IsHighlightNeeded, ItemstoHighlightwithColor, Columnkey, ItmestoHighlight, PermissionstoHighlight, AccountstoHighlight, Nothing)
                    objCSVExport.EndReportProcessing("")
                ElseIf objExportSettingsInfo.ExportFormat = "XLS" Or objExportSettingsInfo.ExportFormat = "XLSX" Then
                    objExcelExport.AppendDatareaderforSQL(dr, _listofColumns, IsHighlightNeeded, ItemstoHighlightwithColor, Columnkey, ItmestoHighlight, PermissionstoHighlight, AccountstoHighlight, Nothing)
                    objExcelExport.EndReportProcessing("")
                End If
                cmd = Nothing
            End If
            ' _reportData is disposed here, but its column names were already copied into
            ' _listofColumns.
            dr.Close()
            _dataadapter.Dispose()
            _reportData.Dispose()

            sCon.Close()
            Finally
                ' Closes the reader and connection whether the export succeeded or threw. A
                ' repeated Close after the normal path has no further effect.
                If dr IsNot Nothing Then dr.Close()
                sCon.Close()
            End Try

        Catch ex As Exception
            ' Like the other methods, it logs and swallows the exception, so a failed connection
            ' or query leaves no output and raises nothing to the caller.
            mGlob.WriteToLog(Err.Number, Err.Description, ModuleName, "ExportFromGridView")
        End Try

    End Sub

    ''' <summary>
    ''' Grid export like ExportFromGridView, but the header block differs. It adds a single "Domain
    ''' " or "Server " header instead of copying ReportHeadervalues, and it does not update
    ''' mGlob.ReportFormat.
    ''' </summary>
    Sub ProcessGridViewContents()

        Try

            If objExportSettingsInfo.ExportFormat = "HTML" Then
                objHTMLExport = New CustomHTMLExport()
                With objHTMLExport
                    .ReportHeaders.Add("Report Name", objExportSettingsInfo.ReportName)
                    If Not String.IsNullOrEmpty(objExportSettingsInfo.ReportGenerateDate) Then .ReportHeaders.Add("Generated on", objExportSettingsInfo.ReportGenerateDate)
                    ' A header is added only when at least one of DomainName and ServerName is
                    ' non-empty. When both are empty or Nothing, only the name and date headers
                    ' appear.
                    If Not String.IsNullOrEmpty(objExportSettingsInfo.DomainName) Or Not String.IsNullOrEmpty(objExportSettingsInfo.ServerName) Then
                        ' In VB, Nothing = "" is True, so a Nothing domain also falls through to
                        ' Server. For example, DomainName "" and ServerName "SRV1" add the key
                        ' "Server " with value "SRV1". The keys end in a space.
                        If Not objExportSettingsInfo.DomainName = "" Then
                            .ReportHeaders.Add("Domain ", objExportSettingsInfo.DomainName)
                        Else
                            .ReportHeaders.Add("Server ", objExportSettingsInfo.ServerName)
                        End If
                    End If
                    .ReportName = objExportSettingsInfo.ReportName
                    .Productname = objExportSettingsInfo.ApplicationName
                    .ProductVersion = objExportSettingsInfo.ApplicationVersion
                    .InputFileName = IO.Path.Combine(objExportSettingsInfo.ApplicationDirectoryPath, objExportSettingsInfo.ReportName & "." & objExportSettingsInfo.ExportFormat)
                    .IsEval = objExportSettingsInfo.IsEval
                    .StartReportProcessing()
                End With
            ElseIf objExportSettingsInfo.ExportFormat = "CSV" Then
                objCSVExport = New CustomCSVExport()
                With objCSVExport
                    .ReportHeaders.Add("Report Name:", objExportSettingsInfo.ReportName)
                    If Not String.IsNullOrEmpty(objExportSettingsInfo.ReportGenerateDate) Then .ReportHeaders.Add("Generated on", objExportSettingsInfo.ReportGenerateDate)
                    If Not String.IsNullOrEmpty(objExportSettingsInfo.DomainName) Or Not String.IsNullOrEmpty(objExportSettingsInfo.ServerName) Then
                        If Not objExportSettingsInfo.DomainName = "" Then
                            .ReportHeaders.Add("Domain ", objExportSettingsInfo.DomainName)
                        Else
                            .ReportHeaders.Add("Server ", objExportSettingsInfo.ServerName)
                        End If
                    End If
                    .ReportName = objExportSettingsInfo.ReportName
                    .Productname = objExportSettingsInfo.ApplicationName
                    .ProductVersion = objExportSettingsInfo.ApplicationVersion
                    .InputFileName = IO.Path.Combine(objExportSettingsInfo.ApplicationDirectoryPath, objExportSettingsInfo.ReportName & "." & objExportSettingsInfo.ExportFormat)
                    .IsEval = objExportSettingsInfo.IsEval
                    .StartReportProcessing()
                End With
            ElseIf objExportSettingsInfo.ExportFormat = "XLS" Or objExportSettingsInfo.ExportFormat = "XLSX" Then
                objExcelExport = New CustomExcelExport()
                With objExcelExport
                    .ReportHeaders.Add("Report Name", objExportSettingsInfo.ReportName)
                    If Not String.IsNullOrEmpty(objExportSettingsInfo.ReportGenerateDate) Then .ReportHeaders.Add("Generated on", objExportSettingsInfo.ReportGenerateDate)
                    If Not String.IsNullOrEmpty(objExportSettingsInfo.DomainName) Or Not String.IsNullOrEmpty(objExportSettingsInfo.ServerName) Then
                        If Not objExportSettingsInfo.DomainName = "" Then
                            .ReportHeaders.Add("Domain ", objExportSettingsInfo.DomainName)
                        Else
                            .ReportHeaders.Add("Server ", objExportSettingsInfo.ServerName)
                        End If
                    End If
                    .Reportname = objExportSettingsInfo.ReportName
                    .Productname = objExportSettingsInfo.ApplicationName
                    .productVersion = objExportSettingsInfo.ApplicationVersion
                    ' As in the other Excel branches, the file always gets ".XLSX" while
                    ' XLSVersion carries the chosen version.
                    .InputFileName = IO.Path.Combine(objExportSettingsInfo.ApplicationDirectoryPath, objExportSettingsInfo.ReportName & ".XLSX")
                    .IsEval = objExportSettingsInfo.IsEval
                    .XLSVersion = objExportSettingsInfo.XLSVersion
                    .StartReportProcessing()

                End With
            ElseIf objExportSettingsInfo.ExportFormat = "SQL" Then
                'Nothing
            End If

            'Process Grid view data
            If objExportSettingsInfo.ExportFormat = "HTML" Then
                ' The append phase uses the exporter that the matching start branch just created.
                ' If the format matched no start branch, no append branch matches either.
                objHTMLExport.AppendDataFromGridView(objExportSettingsInfo.Grd)
            ElseIf objExportSettingsInfo.ExportFormat = "CSV" Then
                objCSVExport.AppendDataFromGridView(objExportSettingsInfo.Grd)
            ElseIf objExportSettingsInfo.ExportFormat = "XLS" Or objExportSettingsInfo.ExportFormat = "XLSX" Then
                objExcelExport.AppendDataFromGridView(objExportSettingsInfo.Grd)
            End If
            'Ends...

            'Report End Processing
            If objExportSettingsInfo.ExportFormat = "HTML" Then
                ' The end phase finishes the report only after the whole grid has been appended.
                objHTMLExport.EndReportProcessing("")
            ElseIf objExportSettingsInfo.ExportFormat = "CSV" Then
                objCSVExport.EndReportProcessing("")
            ElseIf objExportSettingsInfo.ExportFormat = "XLS" Or objExportSettingsInfo.ExportFormat = "XLSX" Then
                objExcelExport.EndReportProcessing("")
            End If

        Catch ex As Exception
            ' This logs under "ProcessGridViewContents" using the Err object of the caught
            ' exception. The exception is not rethrown.
            mGlob.WriteToLog(Err.Number, Err.Description, ModuleName, "ProcessGridViewContents")
        End Try

    End Sub

End Class
