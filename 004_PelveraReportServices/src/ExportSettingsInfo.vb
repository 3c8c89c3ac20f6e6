''' <summary>
''' Holds the settings and context for one report export as plain auto-implemented properties with
''' no logic: a DataGridView and its parent Form, a format string, evaluation record limits, server
''' and domain names, application details and SQL strings. SQLQueryList starts as an empty list and
''' IsSQLExportSupported as False. ReportHeadervalues and the other reference properties stay
''' Nothing until assigned.
''' </summary>
Public Class ExportSettingsInfo

    Public Property EvalRecordInfo() As Integer

    Public Property MaxEvalRecordCount() As Integer

    Public Property ExportFormat As String


    Public Property Grd As Windows.Forms.DataGridView

    Public Property ReportGenerateDate As String

    Public Property DomainName As String

    Public Property ServerName As String

    Public Property ParentForm As Windows.Forms.Form


    Public Property XLSVersion As String


    Public Property SQLQueryList() As List(Of String) = New List(Of String)

    Public Property IsSQLExportSupported() As Boolean = False

    Public Property ReportName As String

    Public Property ApplicationDirectoryPath As String

    Public Property ApplicationName As String

    Public Property ApplicationVersion As String

    Public Property CurrentDateTime As DateTime

    Public Property ErrorLogFilePath As String

    Public Property IsEval As Boolean

    Public Property ReportHeadervalues As Dictionary(Of String, String)

    Public Property IncludeSQLFormat As Boolean

    Public Property LicenseType As String

    Public Property IncludeRecordFormat As Boolean

    Public Property IsSingleRow As Boolean

End Class
