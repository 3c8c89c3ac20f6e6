' Drives report export: the constructor records the application and report settings in an
' ExportSettingsInfo and in the mGlob globals, shows the ExportOptions dialog, and on OK creates
' an HTML, CSV or Excel exporter, hands it back through a ByRef argument and starts it. The caller
' then feeds rows to that exporter with ExportReportsInteractivewithSQL or
' ExportReportsInteractivewithMDB, which run a query and pass the open reader, or a supplied
' DataTable, to it. The caller finishes with EndCustomExportprocess.
' ExportReportsUsingCustomExport is a separate path that rebuilds the settings around the Grd grid
' and exports it in one call. The settings object cl is shared by all these paths, and errors are
' written to the log rather than raised to the caller.
Imports System.Data
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient


Public Class Main
    ''' <summary>
    ''' Settings handed to the ExportOptions dialog. The constructor and
    ''' ExportReportsUsingCustomExport replace it, and the interactive methods read IsSingleRow from
    ''' it. One of those two must run first, or the interactive methods fail on the Nothing
    ''' reference and only log the error.
    ''' </summary>
    Dim cl As ExportSettingsInfo = Nothing
    Private mstrModuleName As String = "Pelvera.ReportServices - Main"

    ''' <summary>
    ''' Bound to user32 under another name, so the public wrapper below can keep the
    ''' LockWindowUpdate name and add the platform check.
    ''' </summary>
    Private Declare Function LockWindowUpdateNative Lib "user32" Alias "LockWindowUpdate" (ByVal hwndLock As Integer) As Integer

    ''' <summary>
    ''' user32 exists only on Windows; elsewhere (Mono) no window is locked, so there is nothing
    ''' to release and 0 is returned.
    ''' </summary>
    Public Shared Function LockWindowUpdate(ByVal hwndLock As Integer) As Integer
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return 0
        Return LockWindowUpdateNative(hwndLock)
    End Function

    Public Property EvalRecordInfo As Integer

#Region "Properties"
    Public Property ReportName As String
    Public Property ApplicationName As String
    Public Property ApplicationShortName As String
    Public Property ApplicationVersion As String
    Public Property ApplicationDirectoryPath As String
    Public Property ErrorLogFilePath As String
    Public Property IsEval As Boolean
    Public Property MaxEvalRecordCount As Integer
    Public Property ExportFormat As String
    Public Property Grd As DataGridView
    Public Property ReportGenerateDate As String
    Public Property XLSVersion As String
    Public Property CurrentDateTime As DateTime
    ''' <summary>
    ''' Headers written at the top of the report. The constructor rebuilds it after the dialog,
    ''' ExportReportsUsingCustomExport clears it after each run, and AddReportHeader adds to it in
    ''' between.
    ''' </summary>
    Public Property ReportHeaders As New Dictionary(Of String, String)
    Public Property IsSQLFormatSelected As Boolean

#End Region


#Region "Constructor"

    ''' <summary>
    ''' Copies the arguments into properties, mGlob and a new cl, then shows ExportOptions. Only on
    ''' OK does it build the header set and, for HTML, CSV or XLSX, put a new exporter into
    ''' objCustomformat and call StartReportProcessing on it. The members on objCustomformat are
    ''' late-bound, so a mismatch shows up only at run time, as a logged error.
    ''' </summary>
    Sub New(ByVal strapplicationName As String, ByVal strApplicatioShortName As String, ByVal strapplicationVersion As String, ByVal strapplicationDirectoryPath As String, ByVal strerrorLogFilePath As String, ByVal isEvalVersion As Boolean, ByVal strReportName As String, ByVal strReportGeneratedDate As String, ByRef objCustomformat As Object, Optional ByVal ReportHeadervals As Dictionary(Of String, String) = Nothing, Optional ByVal evalRecordCountval As Long = 10, Optional ByRef strReportFormat As String = "HTML", Optional ByVal blnIncludeSqlFormat As Boolean = False, Optional ByVal ColumnCount As Integer = 0, Optional ByVal strLicenseType As String = "", Optional ByVal blnRecordFormat As Boolean = False)
        Dim strTemp As String = ""

        Try

            ReportName = strReportName
            mGlob.ErrLogFilePath = strerrorLogFilePath


            ApplicationName = strapplicationName
            ApplicationVersion = strapplicationVersion
            ApplicationDirectoryPath = strapplicationDirectoryPath
            ReportGenerateDate = strReportGeneratedDate
            IsEval = isEvalVersion
            ' evalRecordCountval is a Long, so a value above Integer.MaxValue throws
            ' OverflowException here. The Catch logs it, and no dialog or exporter follows.
            MaxEvalRecordCount = CInt(evalRecordCountval)
            CurrentDateTime = Now()
            mGlob.Productname = strapplicationName
            mGlob.ProductShortName = strApplicatioShortName
            mGlob.productVersion = strapplicationVersion
            mGlob.EVAL_RECORD_COUNT = evalRecordCountval
            mGlob.LicenseType = strLicenseType
            ' The evaluation counter starts at zero for every new Main, which the record limit in
            ' the interactive methods is measured against.
            mGlob.EvalCounter = 0
            mGlob.ExcelColumnCount = ColumnCount
            cl = New ExportSettingsInfo
            cl.ReportName = ReportName
            cl.ReportGenerateDate = ReportGenerateDate
            cl.ErrorLogFilePath = ErrorLogFilePath
            cl.ApplicationName = ApplicationName
            cl.ApplicationVersion = ApplicationVersion
            cl.ApplicationDirectoryPath = ApplicationDirectoryPath
            cl.IsEval = IsEval
            cl.MaxEvalRecordCount = MaxEvalRecordCount
            cl.CurrentDateTime = CurrentDateTime
            cl.ReportHeadervalues = ReportHeaders

            strTemp = cl.ReportName

            cl.ExportFormat = strReportFormat
            cl.IncludeSQLFormat = blnIncludeSqlFormat
            cl.IncludeRecordFormat = blnRecordFormat
            cl.LicenseType = strLicenseType

            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Dim frme As New ExportOptions(cl)
            ' A cancelled dialog skips everything below, leaving objCustomformat as the caller
            ' passed it and ReportHeaders untouched.
            If frme.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' "Report Name" is always the first header. A caller key already present is
                ' skipped, so for ReportHeadervals {"Report Name": "A", "Server": "S1"} the result
                ' is {"Report Name": strReportName, "Server": "S1"}.
                ReportHeaders.Clear()
                ReportHeaders.Add("Report Name", strReportName)
                If CheckDictinary(ReportHeadervals) Then
                    If ReportHeadervals.Count <> 0 Then
                        Dim Dicval As String = String.Empty
                        For Each kvp As String In ReportHeadervals.Keys
                            If Not ReportHeaders.ContainsKey(kvp) Then
                                ReportHeadervals.TryGetValue(kvp, Dicval)
                                ReportHeaders.Add(kvp, Dicval)
                            End If
                        Next
                    End If
                End If
                ' XLS is treated as XLSX, so both produce a CustomExcelExport and the ".XLSX" file
                ' extension.
                If cl.ExportFormat = "XLS" Then
                    cl.ExportFormat = "XLSX"
                End If

                ' The format is read from cl after the dialog returns, so whatever the dialog
                ' leaves in cl.ExportFormat, not strReportFormat, picks the exporter.
                If cl.ExportFormat = "HTML" Then
                    objCustomformat = New CustomHTMLExport


                ElseIf cl.ExportFormat = "CSV" Then
                    objCustomformat = New CustomCSVExport

                ElseIf cl.ExportFormat = "XLSX" Then
                    objCustomformat = New CustomExcelExport
                ElseIf cl.ExportFormat = "SQL" Then
                    ' SQL creates no exporter and starts nothing. The caller learns of this choice
                    ' only through IsSQLFormatSelected.
                    IsSQLFormatSelected = True

                End If
                If cl.ExportFormat <> "SQL" Then
                    With objCustomformat
                        .ReportHeaders = ReportHeaders
                        .ReportName = ReportName
                        .Productname = ApplicationName
                        .ProductVersion = ApplicationVersion
                        ' The output path is the application folder plus the report name and
                        ' format. For example, folder "Reports", name "Users" and format "CSV"
                        ' give "Reports\Users.CSV" on Windows.
                        .InputFileName = Path.Combine(cl.ApplicationDirectoryPath, cl.ReportName & "." & cl.ExportFormat)
                        .IsEval = IsEval
                        .StartReportProcessing()
                    End With
                End If
                ' Passing 0 releases any window locked through LockWindowUpdate.
                LockWindowUpdate(0)
            End If
        Catch ex As Exception
            ' A failure in the dialog, in exporter creation or in StartReportProcessing is only
            ' logged. The constructor still returns normally, so the caller must not assume
            ' objCustomformat holds a started exporter.
            Dim lngErr_Code As Integer = Err.Number
            Call WriteToLog(lngErr_Code.ToString, ex.Message, mstrModuleName, "New")
        End Try

    End Sub

    ''' <summary>
    ''' Acts as a null check. Count is never negative, so any dictionary returns True, while Nothing
    ''' throws on Count and reaches L0, which returns False.
    ''' </summary>
    Function CheckDictinary(ByVal Dicvalu As Dictionary(Of String, String)) As Boolean

        On Error GoTo L0

        If (Dicvalu.Count >= 0) Then Return True

        Exit Function
L0:
        Return False

    End Function
    ''' <summary>
    ''' Dictionary.Add throws ArgumentException for a key already present, and nothing here catches
    ''' it.
    ''' </summary>
    Public Sub AddReportHeader(ByVal Headername As String, ByVal HeaderValue As String)
        ReportHeaders.Add(Headername, HeaderValue)

    End Sub

#End Region

    '''''' <summary>
    ''''''-----------------------------------------------------------------------------
    '''''' Procedure	:   Export Reports Interactively
    '''''' Purpose      :	Populates the records to the Data Grid View
    '''''' --------------------------------------------------------------------------
    ''''''</summary>
    '''''' <param name="strQuery">String that contains the Query that was used to
    ''''''  populate or display the data</param>
    '''''' <remarks>
    '''''' </remarks>
    '''''' --------------------------------------------------------------------------
    Public Sub ExportReportsInteractivewithSQL(ByVal CustomformatObject As Object, ByVal SQLQuery As String, ByVal DatabaseName As String, ByVal SqlServername As String, ByVal AuthenticationMode As AuthenticationMode, ByVal UserName As String, ByVal Password As String, Optional ByVal IsHighlightNeeded As Boolean = False, Optional ByVal ItemstoHighlightwithColor As Dictionary(Of String, String) = Nothing, Optional ByVal Columnkey As String = "", Optional ByVal ItemstoHiglight As List(Of String) = Nothing, Optional ByVal PermissionstoHighlight As List(Of String) = Nothing, Optional ByVal AccounttoHighlight As List(Of String) = Nothing, Optional ByVal IsCompareACLs As Boolean = False, Optional ItemstoHighlighwithBackColor As Dictionary(Of String, String) = Nothing, Optional ByVal ColumnName As String = "", Optional ByVal grdData As DataTable = Nothing)
        Dim strGlobRegNo As String = String.Empty
        Dim objectDoc As New Object()
        Dim strConString As String = ""
        Dim arrValues() As String = Nothing
        Dim blnIsExcludeSpecialChar As Boolean = False
        Dim shtDriveCount As Short = Nothing
        Dim objGlobRead As SqlDataReader = Nothing
        Dim objSQLConn As SqlConnection = Nothing
        Try

            ' In evaluation mode nothing is exported once EvalCounter has reached
            ' EVAL_RECORD_COUNT. This method itself does not advance the counter.
            If IsEval = True Then
                If EvalCounter >= EVAL_RECORD_COUNT Then
                    Exit Sub
                End If
            End If
            'Query generation based on the Selection criteria
            strSQLDBname = DatabaseName
            ' The server, user, password, authentication mode and query are kept in module-level
            ' fields, which still hold them after this method returns.
            strSQLServerName = SqlServername
            strSQLServerUserName = UserName
            strSQLServerUserPassword = Password
            CurrentAuthMode = AuthenticationMode
            strSqlQuery = SQLQuery
            Dim strGlobalConn As String = String.Empty
            Dim objSQLCmd As New SqlClient.SqlCommand
            Dim strSQLColumn As New List(Of String)
            ' SQL authentication sends the user name and password. Any other mode uses integrated
            ' Windows security and ignores both. If(..., String.Empty) keeps Nothing away from the
            ' builder's setters.
            If CurrentAuthMode = mGlob.AuthenticationMode.SQLAuthentication Then
                strGlobalConn = New SqlConnectionStringBuilder With {.DataSource = If(strSQLServerName, String.Empty), .InitialCatalog = If(DatabaseName, String.Empty), .UserID = If(strSQLServerUserName, String.Empty), .Password = If(strSQLServerUserPassword, String.Empty)}.ConnectionString
            Else
                strGlobalConn = New SqlConnectionStringBuilder With {.DataSource = If(strSQLServerName, String.Empty), .InitialCatalog = If(DatabaseName, String.Empty), .IntegratedSecurity = True}.ConnectionString
            End If
            objSQLConn = New SqlConnection(strGlobalConn)
            objSQLConn.Open()
            objSQLCmd = New SqlCommand
            objSQLCmd.Connection = objSQLConn
            objSQLCmd.CommandText = SQLQuery
            ' The reader stays open while the exporter consumes it. It must not be closed before
            ' the Append call returns.
            objGlobRead = objSQLCmd.ExecuteReader
            'Prepare the column header
            If objGlobRead IsNot Nothing Then
                ' Column names are taken from the reader's schema, so a query that returns no
                ' columns leaves the list empty and nothing is appended.
                For i = 0 To objGlobRead.FieldCount - 1
                    strSQLColumn.Add(objGlobRead.GetName(i))
                Next
                If strSQLColumn.Count > 0 Then
                    ' ACL comparison takes precedence. Otherwise IsSingleRow, as left in cl by the
                    ' dialog, chooses between the caller's DataTable and the live reader. In the
                    ' DataTable case the query still runs, but its rows are not passed on.
                    If IsCompareACLs = True Then
                        CustomformatObject.AppendDatareaderforCompareACLUsingSQL(objGlobRead, strSQLColumn, IsHighlightNeeded, ItemstoHighlightwithColor, Columnkey, ItemstoHiglight, PermissionstoHighlight, AccounttoHighlight, IsCompareACLs, ItemstoHighlighwithBackColor, ColumnName)
                    Else
                        If cl.IsSingleRow Then
                            CustomformatObject.AppendDataFromDataTable(grdData)
                        Else
                            CustomformatObject.AppendDatareaderforSQL(objGlobRead, strSQLColumn, IsHighlightNeeded, ItemstoHighlightwithColor, Columnkey, ItemstoHiglight, PermissionstoHighlight, AccounttoHighlight, ItemstoHighlighwithBackColor)
                        End If
                    End If


                End If
            End If
            objSQLCmd = Nothing
            ' The reader is closed before its connection. An exception earlier in the Try leaves
            ' both to the Finally.
            objGlobRead.Close()
            objSQLConn.Close()

            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Catch ex As Exception
            Dim lngErr_Code As Integer = Err.Number
            ' The error is logged and not rethrown, so the caller cannot tell a failed query from
            ' an empty one.
            Call WriteToLog(lngErr_Code.ToString, ex.Message, mstrModuleName, "ExportReportsInteractivewithSQL")
        Finally
            ' Runs on both paths. Closing a reader that is already closed has no effect, and
            ' disposing the connection also closes it if the Try ended early.
            If objGlobRead IsNot Nothing Then objGlobRead.Close()
            If objSQLConn IsNot Nothing Then objSQLConn.Dispose()
        End Try


    End Sub


    ''''''<summary>
    ''''''-----------------------------------------------------------------------------
    '''''' Procedure	:   Export Reports Interactively
    '''''' Purpose      :	Populates the records to the Data Grid View
    '''''' --------------------------------------------------------------------------
    ''''''</summary>
    ''''''<param name="strQuery">String that contains the Query that was used to
    '''''' populate or display the data</param>
    ''''''<remarks>
    ''''''</remarks>
    '''''' --------------------------------------------------------------------------


    Public Sub ExportReportsInteractivewithMDB(ByVal CustomformatObject As Object, ByVal MDBFilename As String, ByVal StrQuery As String, Optional ByVal IsHighlightNeeded As Boolean = False, Optional ByVal ItemstoHighlightwithColor As Dictionary(Of String, String) = Nothing, Optional ByVal Columnkey As String = "", Optional ByVal ItemstoHiglight As List(Of String) = Nothing, Optional ByVal PermissionstoHighlight As List(Of String) = Nothing, Optional ByVal AccounttoHighlight As List(Of String) = Nothing, Optional ByVal IsCompareACLs As Boolean = False, Optional ByVal ItemstoHighlightwithBackColor As Dictionary(Of String, String) = Nothing, Optional ByVal ColumnName As String = "", Optional ByVal grdDataTable As DataTable = Nothing)
        Dim strGlobRegNo As String = String.Empty
        Dim objectDoc As New Object()
        Dim strTemp As String = ""
        Dim arrTemp() As String = Nothing
        Dim blnCheck As Boolean = False
        Dim OleDBCon As System.Data.OleDb.OleDbConnection = Nothing
        Dim OleDbReader As System.Data.OleDb.OleDbDataReader = Nothing
        Try

            ' Same evaluation limit as the SQL variant, checked before the database file is
            ' opened.
            If IsEval = True Then
                If EvalCounter >= EVAL_RECORD_COUNT Then
                    Exit Sub
                End If
            End If
            Dim shtColCount As Short = Nothing
            ' The command runs against an Access database file through the Jet 4.0 OLE DB
            ' provider, with MDBFilename as the data source.
            OleDBCon = New System.Data.OleDb.OleDbConnection
            Dim OleCom As New System.Data.OleDb.OleDbCommand
            Dim strOleDBConnection As String = String.Empty
            Dim strOleDBColumn As New List(Of String)
            'connection string to database
            strOleDBConnection = New OleDbConnectionStringBuilder With {.Provider = "Microsoft.Jet.OLEDB.4.0", .DataSource = If(MDBFilename, String.Empty)}.ConnectionString
            'assigning connection string
            OleDBCon.ConnectionString = strOleDBConnection
            'open connection
            OleDBCon.Open()
            'assign connection string to command
            OleCom.Connection = OleDBCon
            'Sql Query
            OleCom.CommandText = StrQuery
            'Sql command
            OleCom.CommandType = CommandType.Text
            OleDbReader = OleCom.ExecuteReader()
            'Prepare the column header
            If OleDbReader IsNot Nothing Then
                For i = 0 To OleDbReader.FieldCount - 1
                    strOleDBColumn.Add(OleDbReader.GetName(i))
                Next
                If strOleDBColumn.Count > 0 Then
                    ' Routing matches the SQL variant: ACL comparison first, then IsSingleRow
                    ' between grdDataTable and the reader.
                    If IsCompareACLs = True Then
                        CustomformatObject.AppendDatareaderforCompareACLUsingMDB(OleDbReader, strOleDBColumn, IsHighlightNeeded, ItemstoHighlightwithColor, Columnkey, ItemstoHiglight, PermissionstoHighlight, AccounttoHighlight, IsCompareACLs, ItemstoHighlightwithBackColor, ColumnName)
                    Else
                        If cl.IsSingleRow Then
                            CustomformatObject.AppendDataFromDataTable(grdDataTable)
                        Else
                            CustomformatObject.AppendDatareaderforMDB(OleDbReader, strOleDBColumn, IsHighlightNeeded, ItemstoHighlightwithColor, Columnkey, ItemstoHiglight, PermissionstoHighlight, AccounttoHighlight, ItemstoHighlightwithBackColor)
                        End If
                    End If
                End If
            End If
            ' An explicit close on success. The Finally repeats it harmlessly and also covers a
            ' failure before this point.
            OleDbReader.Close()
            OleDBCon.Close()
        Catch ex As Exception
            Dim lngErr_Code As Integer = Err.Number
            Call WriteToLog(lngErr_Code.ToString, ex.Message, mstrModuleName, "ExportReportsInteractivewithMDB")
        Finally
            If OleDbReader IsNot Nothing Then OleDbReader.Close()
            If OleDBCon IsNot Nothing Then OleDBCon.Dispose()
        End Try

    End Sub
    '''''' <summary>
    ''''''-----------------------------------------------------------------------------
    '''''' Procedure	:   Export Reports Interactively
    '''''' Purpose      :	Populates the records to the Data Grid View
    '''''' --------------------------------------------------------------------------
    ''''''</summary>
    ''''''<param name="strQuery"></param>
    ''''''<remarks>
    ''''''</remarks>
    '''''' --------------------------------------------------------------------------

    Public Function ExportReportsUsingCustomExport() As Boolean
        Dim strTemp As String = ""
        Dim arrTemp() As String = Nothing
        Dim blnCheck As Boolean = False
        Try
            ' A fresh settings object replaces the one from the constructor, adding the Grd grid.
            ' Interactive calls made afterwards read IsSingleRow from this new object.
            cl = New ExportSettingsInfo
            cl.ReportName = ReportName
            cl.ReportGenerateDate = ReportGenerateDate
            cl.ErrorLogFilePath = ErrorLogFilePath
            cl.ApplicationName = ApplicationName
            cl.ApplicationVersion = ApplicationVersion
            cl.ApplicationDirectoryPath = ApplicationDirectoryPath
            cl.IsEval = IsEval
            cl.MaxEvalRecordCount = MaxEvalRecordCount
            cl.CurrentDateTime = CurrentDateTime
            cl.Grd = Grd
            cl.ReportHeadervalues = ReportHeaders

            strTemp = cl.ReportName

            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            Dim obj As New ExportOptions(cl)

            If obj.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                ' The whole export happens in ExportFromGridView from these settings, with no
                ' separate start or end step. The success message appears only if it returns
                ' without throwing.
                Dim objSubClass As New InteractiveExportProcess
                objSubClass.objExportSettingsInfo = cl
                objSubClass.ExportFromGridView()
                objSubClass = Nothing
                LockWindowUpdate(0)
                MessageBox.Show("Report exported successfully.", mGlob.ProductShortName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                blnCheck = True
            End If
            'Resetting 
            ReportHeaders.Clear()

        Catch ex As Exception
            Call WriteToLog(Err.Number, Err.Description, mstrModuleName, "ExportReportsUsingCustomExport")
            blnCheck = False
        Finally
            ' True only when the dialog returned OK and the export completed. A cancel or a logged
            ' exception gives False. After a normal run, whether OK or cancelled, ReportHeaders
            ' has been cleared.
            ExportReportsUsingCustomExport = blnCheck
        End Try

    End Function

    Public Sub EndCustomExportprocess(ByVal objCustomformat As Object, Optional ByVal legends As String = "")
        Try
            ' Closes the exporter created by the constructor, after the interactive Append calls,
            ' passing the legends text through. The success message is skipped if this call
            ' throws.
            objCustomformat.EndReportProcessing(legends)
            MessageBox.Show("Report exported successfully.", mGlob.ProductShortName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        Catch ex As Exception
            Call WriteToLog(Err.Number, Err.Description, mstrModuleName, "EndCustomExportprocess")
        End Try

    End Sub


End Class
