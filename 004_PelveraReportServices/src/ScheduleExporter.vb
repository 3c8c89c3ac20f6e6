' Runs one report export for a calling application in HTML, CSV or Excel form. The constructor
' picks the export object for the requested format and hands it back through its ByRef argument.
' It also fills shared settings that are not members of this class, such as EvalCounter and
' EVAL_RECORD_COUNT, sets the report headers and starts processing on that object. Callers then
' run ScheduleReportExportSQL or ScheduleReportExportMDB to feed query rows into the same object,
' and finish with EndCustomExportprocess. Calls must follow that order, because each step works on
' the object and shared values the constructor set up.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports System.IO
Imports Pelvera.ReportServices.mGlob


''' <summary>
''' Public entry point for running the reports from third party applications.
''' </summary>
''' <remarks></remarks>
Public Class ScheduleExporter

    ''' <summary>
    ''' Passed as the module argument of every WriteToLog call in this class, so log entries can be
    ''' traced back here.
    ''' </summary>
    Private ModuleName As String = "Pelvera.ReportServices - ScheduleExporter"
    Private objCSVExport As New CustomCSVExport
    Private objHTMLExport As New CustomHTMLExport
    Private objXLSExport As New CustomExcelExport
    ''' <summary>
    ''' Rebuilt from this instance's properties at the start of each export call, so values from an
    ''' earlier call never carry over.
    ''' </summary>
    Private objExportSettings As ExportSettingsInfo = Nothing
    Dim ProcessObject As Object = Nothing
    Private Pelvera_RSP_Excel As Object = Nothing
    Public Property ReportGenerateDate As String
    ''' <summary>
    ''' When True, each export call returns at once, before any database work, once the shared
    ''' EvalCounter has reached EVAL_RECORD_COUNT.
    ''' </summary>
    Public IsEval As Boolean
    Public EvalMessage As String
    ''' <summary>
    ''' The constructor takes this as a Long and narrows it to Integer here. A value above
    ''' Integer.MaxValue raises an overflow inside the constructor's Try, which is logged and stops
    ''' the rest of the setup.
    ''' </summary>
    Public MaxEvalRecordCount As Integer
    Public Property ApplicationDirectoryPath As String
    Public Property ApplicationVersion As String
    Public Property ApplicationName As String
    Public Property ApplicationShortName As String
    Public Property ReportName As String
    Public Property ErrorLogFilePath As String
    Public Property CurrentDateTime As String
    ''' <summary>
    ''' Holds "Report Name" first, then any caller headers whose keys are not already present; the
    ''' whole dictionary is given to the export object as its headers.
    ''' </summary>
    Public Property ReportHeadervalues As New Dictionary(Of String, String)

    ''' <summary>
    ''' Constructor 
    ''' </summary>
    ''' <param name="strapplicationName">Product Name</param>
    ''' <param name="strApplicationShortName">Product Short Name</param>
    ''' <param name="strapplicationVersion">Product Version</param>
    ''' <param name="strapplicationDirectoryPath">Application Directory path for storing the sreport</param>
    ''' <param name="strerrorLogFilePath">Log file Path where it logs the errors</param>
    ''' <param name="isEvalVersion">True if your application is trail false if it is registerd </param>
    ''' <param name="strReportName">Report Name</param>
    ''' <param name="strReportGeneratedDate">Report Generated Date</param>
    ''' <param name="strReportFormat">Report Format </param>
    ''' <param name="ColumnCount"> Number of columns in the report used for Excel notifications.</param>
    ''' <param name="objCustomformat">Generates the report file in the specified application folder</param>
    ''' <param name="ReportHeaders">Report Headers </param>
    ''' <param name="strLicenseType">License Type</param>
    ''' <remarks>Log file Path where it logs the errors</remarks>
    Public Sub New(ByVal strapplicationName As String, _
                       ByVal strApplicationShortName As String, _
                       ByVal strapplicationVersion As String, _
                       ByVal strapplicationDirectoryPath As String, _
                       ByVal strerrorLogFilePath As String, _
                       ByVal isEvalVersion As Boolean, _
                       ByVal strReportName As String, _
                       ByVal strReportGeneratedDate As String, _
                       ByVal strReportFormat As String, _
                       ByRef objCustomformat As Object, _
                       Optional ByVal ReportHeaders As Dictionary(Of String, String) = Nothing, Optional MaxiEvalRecordCount As Long = 10, Optional ColumnCount As Integer = 0, Optional strLicenseType As String = "")

        ' Any failure in setup is logged and not rethrown, so the caller can get back an export
        ' object that never started processing.
        Try
            ApplicationName = strapplicationName
            ApplicationVersion = strapplicationVersion
            ApplicationDirectoryPath = strapplicationDirectoryPath
            ReportName = strReportName
            ' The path goes into the shared ErrLogFilePath, which both export methods copy into
            ' their settings; the ErrorLogFilePath property is not assigned here.
            ErrLogFilePath = strerrorLogFilePath
            ReportGenerateDate = strReportGeneratedDate
            IsEval = isEvalVersion
            ' Now() is turned into a string using the current culture's date format.
            CurrentDateTime = Now()
            MaxEvalRecordCount = MaxiEvalRecordCount
            Productname = strapplicationName
            productVersion = strapplicationVersion
            ' This shared value is the limit the export methods check before they run.
            EVAL_RECORD_COUNT = MaxiEvalRecordCount
            ReportFormat = strReportFormat
            LicenseType = strLicenseType
            ' The counter is shared, so building a new exporter resets the evaluation count for
            ' every exporter that uses it.
            EvalCounter = 0
            ExcelColumnCount = ColumnCount

            ' Added before caller headers, so a caller key "Report Name" is skipped by the
            ' ContainsKey test below and cannot replace the report name.
            ReportHeadervalues.Add("Report Name", strReportName)

            ' CheckDictinary returns False for Nothing, so a missing header dictionary is skipped;
            ' the Count test then skips an empty one. For example, {"Report
            ' Name":"X","Server":"S1"} adds only "Server".
            If CheckDictinary(ReportHeaders) Then
                If Not ReportHeaders.Count = 0 Then

                    Dim HeaderValue As String = String.Empty
                    For Each HeaderKey As String In ReportHeaders.Keys
                        If Not ReportHeadervalues.ContainsKey(HeaderKey) Then
                            ' The key comes from the same dictionary's Keys, so the lookup always
                            ' finds it.
                            ReportHeaders.TryGetValue(HeaderKey, HeaderValue)
                            ReportHeadervalues.Add(HeaderKey, HeaderValue)
                        End If
                    Next
                End If
            End If

            ' Format names are matched exactly and case-sensitively. Any other value, such as
            ' "html", leaves objCustomformat as the caller passed it, and the With block below
            ' calls members on it late-bound.
            If strReportFormat = "HTML" Then
                objCustomformat = New CustomHTMLExport
            ElseIf strReportFormat = "CSV" Then
                objCustomformat = New CustomCSVExport
            ElseIf strReportFormat = "XLS" Or strReportFormat = "XLSX" Then
                objCustomformat = New CustomExcelExport
            End If

            ' Only the file extension changes; the shared ReportFormat set above keeps "XLS". A
            ' report "Audit" in folder Reports gives Reports\Audit.XLSX.
            If strReportFormat = "XLS" Then
                strReportFormat = "XLSX"
            End If
            ' objCustomformat is typed Object, so these members are looked up at run time; a
            ' member the object lacks raises an error that the Catch logs.
            With objCustomformat
                .ReportHeaders = ReportHeadervalues
                .ReportName = ReportName
                .Productname = ApplicationName
                .ProductVersion = ApplicationVersion
                .InputFileName = Path.Combine(ApplicationDirectoryPath, ReportName & "." & strReportFormat)
                .IsEval = IsEval

                ' Called after every property above is set, so processing starts with the headers,
                ' names and file path already in place.
                .StartReportProcessing()
            End With
        Catch ex As Exception
            ' Err.Number is filled in from the caught exception and logged along with its message.
            Dim errNumber As Integer
            errNumber = Err.Number
            WriteToLog(errNumber.ToString, ex.Message, ModuleName, "New")
        End Try

    End Sub

    ''' <summary>
    ''' Returns True for any non-null dictionary, because Count is never below zero. A Nothing
    ''' argument throws on Count, and the Catch turns that into False.
    ''' </summary>
    Public Function CheckDictinary(ByVal Dictionaryvalues As Dictionary(Of String, String)) As Boolean

        Try

            If Not Dictionaryvalues.Count < 0 Then
                Return True
            End If


        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' End report file writing to custom formats .
    ''' </summary>
    ''' <param name="objCustomformat"></param>
    ''' <param name="Legends">Report legends</param>
    ''' <remarks></remarks>
    Public Sub EndCustomExportprocess(ByVal objCustomformat As Object, Optional ByVal Legends As String = "")
        ' Errors are logged and swallowed here, unlike the export methods, which log and then
        ' rethrow.
        Try
            With objCustomformat
                ' Legends is passed straight through; the default empty string is used when the
                ' caller gives none.
                .EndReportProcessing(Legends)
            End With
        Catch ex As Exception
            WriteToLog(Err.Number.ToString, ex.Message, ModuleName, "EndCustomExportprocess")
        End Try
    End Sub

    ''' <summary>
    ''' Add's content to a custom export object data reader using sql database.
    ''' </summary>
    ''' <param name="CustomformatObject">Custom format object.</param>
    ''' <param name="SQLQuery">Sql Query </param>
    ''' <param name="DatabaseName">Sql server database </param>
    ''' <param name="SqlServername">Sql Server Name</param>
    ''' <param name="AuthenticationMode">Authentication mode SqlAuth or WinsowsAuth</param>
    ''' <param name="UserName">SQL User Name</param>
    ''' <param name="Password">Sql server Password </param>
    ''' <param name="IsHighlightNeeded">Sets true of highlighting is needed else sets false.</param>
    ''' <param name="ItemstoHighlightwithColor">Dictionary containing item and its color to highlight</param>
    ''' <remarks></remarks>
    Public Sub ScheduleReportExportSQL(ByVal CustomformatObject As Object, _
                                       ByVal SQLQuery As String,
                                        ByVal DatabaseName As String, _
                                        ByVal SqlServername As String, _
                                        ByVal AuthenticationMode As mGlob.AuthenticationMode, _
                                        ByVal UserName As String, _
                                        ByVal Password As String, _
                                        Optional ByVal IsHighlightNeeded As Boolean = False, _
                                        Optional ByVal ItemstoHighlightwithColor As Dictionary(Of String, String) = Nothing, _
                                        Optional ByVal Columnkey As String = "", _
                                        Optional ByVal ItemstoHiglight As List(Of String) = Nothing, _
                                        Optional ByVal PermissionstoHighlight As List(Of String) = Nothing, _
                                        Optional ByVal AccounttoHighlight As List(Of String) = Nothing, _
                                        Optional ByVal IsCompareACLs As Boolean = False, _
                                         Optional ByVal ItemstoHighlightwithBackColor As Dictionary(Of String, String) = Nothing, Optional ByVal ColumnName As String = "")


        ' Declared outside the Try so the Finally block can close whatever was opened before a
        ' failure.
        Dim dtrReader As SqlDataReader = Nothing
        Dim conn As SqlConnection = Nothing
        Try
            ' The evaluation check runs before anything else. EvalCounter is not changed in this
            ' class after the constructor resets it.
            If IsEval Then
                If EvalCounter >= mGlob.EVAL_RECORD_COUNT Then
                    Exit Sub
                End If
            End If
            Dim strConnString As String = String.Empty
            Dim ProcessObject As Object = New Object()
            Dim Key As String = ""
            Dim ColArray() As String = Nothing
            Dim HighLightRecord As Boolean = False
            Dim colcnt As Short = 0
            ' These shared values are overwritten on each call, so they always reflect the most
            ' recent SQL export.
            strSQLDBname = DatabaseName
            strSQLServerName = SqlServername
            strSQLServerUserName = UserName
            strSQLServerUserPassword = Password
            CurrentAuthMode = AuthenticationMode
            strSqlQuery = SQLQuery

            objExportSettings = New ExportSettingsInfo
            objExportSettings.ReportName = ReportName
            objExportSettings.ReportGenerateDate = ReportGenerateDate
            objExportSettings.ErrorLogFilePath = ErrLogFilePath
            objExportSettings.ApplicationName = ApplicationName
            objExportSettings.ApplicationVersion = ApplicationVersion
            objExportSettings.ApplicationDirectoryPath = ApplicationDirectoryPath
            objExportSettings.IsEval = IsEval
            objExportSettings.MaxEvalRecordCount = MaxEvalRecordCount
            objExportSettings.CurrentDateTime = CurrentDateTime
            objExportSettings.ReportHeadervalues = ReportHeadervalues

            Dim connString As String = String.Empty

            Dim cmdSql As New SqlCommand
            Dim colNameList As New List(Of String)()

            ' Only SQLAuthentication uses UserName and Password. Any other mode connects with
            ' integrated Windows security and ignores them, although they are still stored above.
            If CurrentAuthMode = mGlob.AuthenticationMode.SQLAuthentication Then

                ' The builder escapes values containing characters such as ';' or '='. Nothing
                ' values become empty strings through If().
                Dim csb As New SqlConnectionStringBuilder()
                csb.DataSource = If(strSQLServerName, String.Empty)
                csb.InitialCatalog = If(DatabaseName, String.Empty)
                csb.UserID = If(strSQLServerUserName, String.Empty)
                csb.Password = If(strSQLServerUserPassword, String.Empty)
                connString = csb.ConnectionString

            Else
                Dim csb As New SqlConnectionStringBuilder()
                csb.DataSource = If(strSQLServerName, String.Empty)
                csb.InitialCatalog = If(DatabaseName, String.Empty)
                csb.IntegratedSecurity = True
                connString = csb.ConnectionString

            End If

            conn = New SqlConnection(connString)
            conn.Open()
            cmdSql = New SqlCommand()
            cmdSql.Connection = conn
            ' The query text runs exactly as supplied, without parameters.
            cmdSql.CommandText = SQLQuery


            dtrReader = cmdSql.ExecuteReader()


            ' Column names are gathered in ordinal order. A result with no columns is never handed
            ' to the export object.
            If Not (dtrReader Is Nothing) Then
                For i As Integer = 0 To dtrReader.FieldCount - 1
                    colNameList.Add(dtrReader.GetName(i))
                Next

                If colNameList.Count > 0 Then

                    ' The compare variant also receives IsCompareACLs and ColumnName; the ordinary
                    ' variant gets neither.
                    If IsCompareACLs Then

                        CustomformatObject.AppendDatareaderforCompareACLUsingSQL(dtrReader, colNameList, IsHighlightNeeded, ItemstoHighlightwithColor, Columnkey, ItemstoHiglight, PermissionstoHighlight, AccounttoHighlight, IsCompareACLs, ItemstoHighlightwithBackColor, ColumnName)
                    Else
                        CustomformatObject.AppendDatareaderforSQL(dtrReader, colNameList, IsHighlightNeeded, ItemstoHighlightwithColor, Columnkey, ItemstoHiglight, PermissionstoHighlight, AccounttoHighlight, ItemstoHighlightwithBackColor)
                    End If

                End If
            End If
            ' Closing here and again in Finally is harmless, because closing an already closed
            ' reader or connection does nothing.
            dtrReader.Close()
            conn.Close()
            ' The wait cursor is set only after a successful export; the MDB method sets it before
            ' connecting instead.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Catch ex As Exception
            Dim errNumber As Integer
            errNumber = Err.Number
            WriteToLog(errNumber.ToString, ex.Message, ModuleName, "ScheduleReportExportSQL")
            ' Rethrowing after logging keeps the original stack trace, so the caller still sees
            ' the failure.
            Throw
        Finally
            If dtrReader IsNot Nothing Then dtrReader.Close()
            ' Dispose also closes the connection if an exception left it open.
            If conn IsNot Nothing Then conn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Add's content to a custom export object data reader using mdb database.
    ''' </summary>
    ''' <param name="CustomformatObject">Custom format object.</param>
    ''' <param name="MDBFilename">MDB FileName with path.</param>
    ''' <param name="StrQuery">Sql Query</param>
    ''' <param name="IsHighlightNeeded">Sets true of highlighting is needed else sets false.</param>
    ''' <param name="ItemstoHighlightwithColor">Dictionary containing item and its color to highlight</param>
    ''' <remarks></remarks>
    Public Sub ScheduleReportExportMDB(ByVal CustomformatObject As Object, _
                                       ByVal MDBFilename As String, _
                                       ByVal StrQuery As String, _
                                       Optional ByVal IsHighlightNeeded As Boolean = False, _
                                       Optional ByVal ItemstoHighlightwithColor As Dictionary(Of String, String) = Nothing, _
                                       Optional ByVal Columnkey As String = "", _
                                       Optional ByVal ItemstoHiglight As List(Of String) = Nothing, _
                                       Optional ByVal PermissionstoHighlight As List(Of String) = Nothing, _
                                       Optional ByVal AccounttoHighlight As List(Of String) = Nothing, _
                                       Optional ByVal IsCompareACLs As Boolean = False, _
                                        Optional ByVal ItemstoHighlightwithBackColor As Dictionary(Of String, String) = Nothing, Optional ByVal ColumnName As String = "")
        Dim strConnString As String = String.Empty
        Dim ProcessObject As Object = New Object()
        Dim Key As String = ""
        Dim ColArray() As String = Nothing
        Dim HighLightRecord As Boolean = False
        Dim dtrReader As OleDbDataReader = Nothing
        Dim con As OleDbConnection = Nothing
        Try
            ' The same evaluation cap as the SQL method: nothing is opened once the shared counter
            ' has reached the limit.
            If IsEval Then
                If EvalCounter >= mGlob.EVAL_RECORD_COUNT Then
                    Exit Sub
                End If
            End If
            Dim colcnt As Short = 0
            ' Filled in the same way as in ScheduleReportExportSQL, except that no SQL Server
            ' values are stored in shared fields.
            objExportSettings = New ExportSettingsInfo
            objExportSettings.ReportName = ReportName
            objExportSettings.ReportGenerateDate = ReportGenerateDate
            objExportSettings.ErrorLogFilePath = ErrLogFilePath
            objExportSettings.ApplicationName = ApplicationName
            objExportSettings.ApplicationVersion = ApplicationVersion
            objExportSettings.ApplicationDirectoryPath = ApplicationDirectoryPath
            objExportSettings.IsEval = IsEval
            objExportSettings.MaxEvalRecordCount = MaxEvalRecordCount
            objExportSettings.CurrentDateTime = CurrentDateTime
            objExportSettings.ReportHeadervalues = ReportHeadervalues
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            Dim cmd As OleDbCommand
            Dim colNameList As List(Of String)
            Dim constring As String


            con = New OleDbConnection()
            cmd = New OleDbCommand()
            colNameList = New List(Of String)()

            constring = String.Empty
            Dim ocsb As New OleDbConnectionStringBuilder()
            ' The Jet 4.0 provider reads .mdb files and is available only to 32-bit processes.
            ocsb.Provider = "Microsoft.Jet.OLEDB.4.0"
            ' The builder quotes the file path, so paths with spaces or semicolons stay a single
            ' value; Nothing becomes an empty string.
            ocsb.DataSource = If(MDBFilename, String.Empty)
            constring = ocsb.ConnectionString
            con.ConnectionString = constring
            con.Open()

            cmd.Connection = con
            cmd.CommandText = StrQuery
            ' The text runs as a plain command, exactly as supplied, without parameters.
            cmd.CommandType = System.Data.CommandType.Text

            dtrReader = cmd.ExecuteReader()

            If Not (dtrReader Is Nothing) Then
                For i As Integer = 0 To dtrReader.FieldCount - 1
                    colNameList.Add(dtrReader.GetName(i))
                Next

                If colNameList.Count > 0 Then

                    If IsCompareACLs Then

                        ' Uses the MDB-specific append methods of the export object, chosen by
                        ' IsCompareACLs just as in the SQL method.
                        CustomformatObject.AppendDatareaderforCompareACLUsingMDB(dtrReader, colNameList, IsHighlightNeeded, ItemstoHighlightwithColor, Columnkey, ItemstoHiglight, PermissionstoHighlight, AccounttoHighlight, IsCompareACLs, ItemstoHighlightwithBackColor, ColumnName)
                    Else
                        CustomformatObject.AppendDatareaderforMDB(dtrReader, colNameList, IsHighlightNeeded, ItemstoHighlightwithColor, Columnkey, ItemstoHiglight, PermissionstoHighlight, AccounttoHighlight, ItemstoHighlightwithBackColor)
                    End If

                End If

            End If
            dtrReader.Close()
            con.Close()
        Catch ex As Exception
            Dim errNumber As Integer
            errNumber = Err.Number
            WriteToLog(errNumber.ToString, ex.Message, ModuleName, "ScheduleReportExportMDB")
            ' Logged and rethrown, so a failed MDB export stops the caller just as a failed SQL
            ' export does.
            Throw
        Finally
            If dtrReader IsNot Nothing Then dtrReader.Close()
            ' Runs on both success and failure, so the .mdb file's connection is released even
            ' when the export throws.
            If con IsNot Nothing Then con.Dispose()
        End Try
    End Sub

End Class
