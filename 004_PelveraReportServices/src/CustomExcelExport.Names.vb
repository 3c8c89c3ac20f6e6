Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging

' The Append* pieces of CustomExcelExport (CompareAclSql ... UserReport) each name the writer state of the base file
' (CustomExcelExport.vb) in their own way. These properties join every such name onto the one
' member the base file declares, so all pieces write through the writer and the sheet list that
' StartReportProcessing opens.
Partial Public Class CustomExcelExport

#Region "ExcelReportwriter: the sheet writer opened by StartReportProcessing"
    Private Property m_oOpenXmlWriter() As OpenXmlWriter
        Get
            Return ExcelReportwriter
        End Get
        Set(ByVal Value As OpenXmlWriter)
            ExcelReportwriter = Value
        End Set
    End Property
    Private Property myWriter() As OpenXmlWriter
        Get
            Return ExcelReportwriter
        End Get
        Set(ByVal Value As OpenXmlWriter)
            ExcelReportwriter = Value
        End Set
    End Property
    Private Property sheetWriter() As OpenXmlWriter
        Get
            Return ExcelReportwriter
        End Get
        Set(ByVal Value As OpenXmlWriter)
            ExcelReportwriter = Value
        End Set
    End Property
    Private Property writer() As OpenXmlWriter
        Get
            Return ExcelReportwriter
        End Get
        Set(ByVal Value As OpenXmlWriter)
            ExcelReportwriter = Value
        End Set
    End Property
    Private Property objOpenXmlWriter() As OpenXmlWriter
        Get
            Return ExcelReportwriter
        End Get
        Set(ByVal Value As OpenXmlWriter)
            ExcelReportwriter = Value
        End Set
    End Property
#End Region

#Region "Items: the worksheet parts of the open workbook"
    Private Property m_oWorksheetParts() As List(Of WorksheetPart)
        Get
            Return Items
        End Get
        Set(ByVal Value As List(Of WorksheetPart))
            Items = Value
        End Set
    End Property
    Private Property worksheetParts() As List(Of WorksheetPart)
        Get
            Return Items
        End Get
        Set(ByVal Value As List(Of WorksheetPart))
            Items = Value
        End Set
    End Property
    Private Property sheetParts() As List(Of WorksheetPart)
        Get
            Return Items
        End Get
        Set(ByVal Value As List(Of WorksheetPart))
            Items = Value
        End Set
    End Property
    Private Property openxmlSheets() As List(Of WorksheetPart)
        Get
            Return Items
        End Get
        Set(ByVal Value As List(Of WorksheetPart))
            Items = Value
        End Set
    End Property
#End Region

#Region "worksheetPartItem: the worksheet part being written"
    Private Property m_oWorksheetPart() As WorksheetPart
        Get
            Return worksheetPartItem
        End Get
        Set(ByVal Value As WorksheetPart)
            worksheetPartItem = Value
        End Set
    End Property
    Private Property worksheetPart() As WorksheetPart
        Get
            Return worksheetPartItem
        End Get
        Set(ByVal Value As WorksheetPart)
            worksheetPartItem = Value
        End Set
    End Property
    Private Property currentSheetPart() As WorksheetPart
        Get
            Return worksheetPartItem
        End Get
        Set(ByVal Value As WorksheetPart)
            worksheetPartItem = Value
        End Set
    End Property
    Private Property SheetPart() As WorksheetPart
        Get
            Return worksheetPartItem
        End Get
        Set(ByVal Value As WorksheetPart)
            worksheetPartItem = Value
        End Set
    End Property
    Private Property objWorkSheetPart() As WorksheetPart
        Get
            Return worksheetPartItem
        End Get
        Set(ByVal Value As WorksheetPart)
            worksheetPartItem = Value
        End Set
    End Property
#End Region

#Region "workbookPart: the workbook part of the open document"
    Private Property m_oWorkbookPart() As WorkbookPart
        Get
            Return workbookPart
        End Get
        Set(ByVal Value As WorkbookPart)
            workbookPart = Value
        End Set
    End Property
    Private Property currentWorkbookPart() As WorkbookPart
        Get
            Return workbookPart
        End Get
        Set(ByVal Value As WorkbookPart)
            workbookPart = Value
        End Set
    End Property
    Private Property objWorkbookPart() As WorkbookPart
        Get
            Return workbookPart
        End Get
        Set(ByVal Value As WorkbookPart)
            workbookPart = Value
        End Set
    End Property
#End Region

#Region "myDoc: the open spreadsheet document"
    Private Property spreadsheetDoc() As SpreadsheetDocument
        Get
            Return myDoc
        End Get
        Set(ByVal Value As SpreadsheetDocument)
            myDoc = Value
        End Set
    End Property
#End Region

#Region "StartIndex: the position of the current sheet in Items"
    Private Property m_lSheetCount() As Long
        Get
            Return StartIndex
        End Get
        Set(ByVal Value As Long)
            StartIndex = Value
        End Set
    End Property
    Private Property sheetIndex() As Long
        Get
            Return StartIndex
        End Get
        Set(ByVal Value As Long)
            StartIndex = Value
        End Set
    End Property
    Private Property sheetCount() As Long
        Get
            Return StartIndex
        End Get
        Set(ByVal Value As Long)
            StartIndex = Value
        End Set
    End Property
    Private Property workbookCounter() As Long
        Get
            Return StartIndex
        End Get
        Set(ByVal Value As Long)
            StartIndex = Value
        End Set
    End Property
    Private Property sheet_counter() As Long
        Get
            Return StartIndex
        End Get
        Set(ByVal Value As Long)
            StartIndex = Value
        End Set
    End Property
    Private Property intSheetCount() As Long
        Get
            Return StartIndex
        End Get
        Set(ByVal Value As Long)
            StartIndex = Value
        End Set
    End Property
#End Region

#Region "AddedRowIndex: the data rows written on the current sheet"
    Private Property m_i64RecordCount() As Long
        Get
            Return AddedRowIndex
        End Get
        Set(ByVal Value As Long)
            AddedRowIndex = Value
        End Set
    End Property
    Private Property rowCount() As Long
        Get
            Return AddedRowIndex
        End Get
        Set(ByVal Value As Long)
            AddedRowIndex = Value
        End Set
    End Property
    Private Property rowCounter() As Long
        Get
            Return AddedRowIndex
        End Get
        Set(ByVal Value As Long)
            AddedRowIndex = Value
        End Set
    End Property
    Private Property dr_counter() As Long
        Get
            Return AddedRowIndex
        End Get
        Set(ByVal Value As Long)
            AddedRowIndex = Value
        End Set
    End Property
    Private Property intRowCount() As Long
        Get
            Return AddedRowIndex
        End Get
        Set(ByVal Value As Long)
            AddedRowIndex = Value
        End Set
    End Property
#End Region

#Region "RowsPerPage: the data rows one sheet takes before the next sheet is used"
    Private Property m_i64MaxNumberOfRecord() As Long
        Get
            Return RowsPerPage
        End Get
        Set(ByVal Value As Long)
            RowsPerPage = Value
        End Set
    End Property
    Private Property MAX_ROW_COUNT() As Long
        Get
            Return RowsPerPage
        End Get
        Set(ByVal Value As Long)
            RowsPerPage = Value
        End Set
    End Property
    Private Property rowsPerTab() As Long
        Get
            Return RowsPerPage
        End Get
        Set(ByVal Value As Long)
            RowsPerPage = Value
        End Set
    End Property
    Private Property MAX_RECORD_PER_SHEET() As Long
        Get
            Return RowsPerPage
        End Get
        Set(ByVal Value As Long)
            RowsPerPage = Value
        End Set
    End Property
    Private Property rowsPerSheet() As Long
        Get
            Return RowsPerPage
        End Get
        Set(ByVal Value As Long)
            RowsPerPage = Value
        End Set
    End Property
    Private Property ROWS_PER_WORKSHEET() As Long
        Get
            Return RowsPerPage
        End Get
        Set(ByVal Value As Long)
            RowsPerPage = Value
        End Set
    End Property
    Private Property intRowLimit() As Long
        Get
            Return RowsPerPage
        End Get
        Set(ByVal Value As Long)
            RowsPerPage = Value
        End Set
    End Property
#End Region

#Region "EvalLimiter: set once the evaluation row cap is reached; later rows are skipped"
    Private Property m_bReportCompleted() As Boolean
        Get
            Return EvalLimiter
        End Get
        Set(ByVal Value As Boolean)
            EvalLimiter = Value
        End Set
    End Property
    Private Property EvaluationLimitExceeded() As Boolean
        Get
            Return EvalLimiter
        End Get
        Set(ByVal Value As Boolean)
            EvalLimiter = Value
        End Set
    End Property
    Private Property IsEvalized() As Boolean
        Get
            Return EvalLimiter
        End Get
        Set(ByVal Value As Boolean)
            EvalLimiter = Value
        End Set
    End Property
    Private Property IsReportExecutionComplete() As Boolean
        Get
            Return EvalLimiter
        End Get
        Set(ByVal Value As Boolean)
            EvalLimiter = Value
        End Set
    End Property
    Private Property stopExport() As Boolean
        Get
            Return EvalLimiter
        End Get
        Set(ByVal Value As Boolean)
            EvalLimiter = Value
        End Set
    End Property
    Private Property dataviewDisposed() As Boolean
        Get
            Return EvalLimiter
        End Get
        Set(ByVal Value As Boolean)
            EvalLimiter = Value
        End Set
    End Property
    Private Property blnEvalLimitReached() As Boolean
        Get
            Return EvalLimiter
        End Get
        Set(ByVal Value As Boolean)
            EvalLimiter = Value
        End Set
    End Property
#End Region

#Region "IsProductInfoWritten: the product line has been written"
    Private Property m_bReportTitleInitialized() As Boolean
        Get
            Return IsProductInfoWritten
        End Get
        Set(ByVal Value As Boolean)
            IsProductInfoWritten = Value
        End Set
    End Property
    Private Property IsTitleWritten() As Boolean
        Get
            Return IsProductInfoWritten
        End Get
        Set(ByVal Value As Boolean)
            IsProductInfoWritten = Value
        End Set
    End Property
    Private Property IsReportTitleAdded() As Boolean
        Get
            Return IsProductInfoWritten
        End Get
        Set(ByVal Value As Boolean)
            IsProductInfoWritten = Value
        End Set
    End Property
    Private Property productInfoWritten() As Boolean
        Get
            Return IsProductInfoWritten
        End Get
        Set(ByVal Value As Boolean)
            IsProductInfoWritten = Value
        End Set
    End Property
    Private Property blnProductInfoWritten() As Boolean
        Get
            Return IsProductInfoWritten
        End Get
        Set(ByVal Value As Boolean)
            IsProductInfoWritten = Value
        End Set
    End Property
#End Region

#Region "IsHeaderWritten: the report header rows have been written"
    Private Property m_bReportHeadersInitialized() As Boolean
        Get
            Return IsHeaderWritten
        End Get
        Set(ByVal Value As Boolean)
            IsHeaderWritten = Value
        End Set
    End Property
    Private Property IsHeaderInfoWritten() As Boolean
        Get
            Return IsHeaderWritten
        End Get
        Set(ByVal Value As Boolean)
            IsHeaderWritten = Value
        End Set
    End Property
    Private Property isReportHeaderadded() As Boolean
        Get
            Return IsHeaderWritten
        End Get
        Set(ByVal Value As Boolean)
            IsHeaderWritten = Value
        End Set
    End Property
    Private Property IsReportHeaderWritten() As Boolean
        Get
            Return IsHeaderWritten
        End Get
        Set(ByVal Value As Boolean)
            IsHeaderWritten = Value
        End Set
    End Property
    Private Property reportHeadersWritten() As Boolean
        Get
            Return IsHeaderWritten
        End Get
        Set(ByVal Value As Boolean)
            IsHeaderWritten = Value
        End Set
    End Property
    Private Property IsReportHeadersWritten() As Boolean
        Get
            Return IsHeaderWritten
        End Get
        Set(ByVal Value As Boolean)
            IsHeaderWritten = Value
        End Set
    End Property
    Private Property blnReportHeadersWritten() As Boolean
        Get
            Return IsHeaderWritten
        End Get
        Set(ByVal Value As Boolean)
            IsHeaderWritten = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Values of the previous data row, by column name; the reader pieces blank the leading cells
    ''' that repeat it.
    ''' </summary>
    Private Property previousRowValues() As New Dictionary(Of String, String)

    Private Property lastReadRow() As Dictionary(Of String, String)
        Get
            Return previousRowValues
        End Get
        Set(ByVal Value As Dictionary(Of String, String))
            previousRowValues = Value
        End Set
    End Property

    ''' <summary>
    ''' Called by the Append* pieces when a sheet is full, after its writer is closed and before the
    ''' writer is opened on the next sheet, which the caller has already checked exists in Items.
    ''' It frees what the closed writer held.
    ''' </summary>
    Private Sub ClearResource()
        GC.Collect()
    End Sub
End Class
