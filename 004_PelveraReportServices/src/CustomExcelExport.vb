Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports System.IO
Imports DocumentFormat.OpenXml.Spreadsheet
Imports A = DocumentFormat.OpenXml.Drawing


Partial Public Class CustomExcelExport
    ''' <summary>
    ''' The MODULE_NAME value.Used in WriteToLog function
    ''' </summary>
    ''' <remarks></remarks>
    Public Const MODULE_NAME As String = "Pelvera.ReportServices - CustomExcelExport"
    ''' <summary>
    ''' RecordSet added to the report
    ''' </summary>
    ''' <remarks></remarks>
    Dim _isRecordSetAdded As Boolean
    ''' <summary>
    ''' output stream for excel file
    ''' </summary>
    ''' <remarks></remarks>
    Dim _outputWriter As StreamWriter
    ''' <summary>
    ''' Flag to start new report
    ''' </summary>
    ''' <remarks></remarks>
    Dim _isReportInitialized As Boolean

    ''' <summary>
    ''' Holds the ReportHeaders entries which needs to be added in Report
    ''' </summary>
    ''' <remarks></remarks>
    Dim _reportHeaders As New Dictionary(Of String, String)
    ''' <summary>
    ''' Input file Name
    ''' </summary>
    ''' <remarks></remarks>
    Dim _inputFileName As String = String.Empty

    ''' <summary>
    ''' Flag which tells wheather the data is avalailable or not .Used for loop call in vb.net
    ''' </summary>
    ''' <remarks></remarks>
    Dim _dataAvailable As Boolean = False

    ''' <summary>
    ''' Set the reportheader Value
    ''' </summary>
    ''' <param name="HeaderName"></param>
    ''' <param name="HeaderValue"></param>
    ''' <remarks></remarks>

    Public Sub AddReportHeader(ByVal HeaderName As String, ByVal HeaderValue As String)
        ' Dictionary.Add throws on a duplicate or Nothing header name, so each header can be added
        ' only once. This goes through the ReportHeaders property, so it writes to whatever
        ' dictionary was last assigned there.
        ReportHeaders.Add(HeaderName, HeaderValue)
    End Sub

    ''' <summary>
    ''' Property for Ihas_Data
    ''' </summary>
    Public Property DataAvailable() As Boolean
        Get
            Return _dataAvailable
        End Get
        Set(ByVal Value As Boolean)
            _dataAvailable = Value
        End Set
    End Property

    ''' <summary>
    ''' Report Input file Name
    ''' </summary>
    Public Property InputFileName() As String
        Get
            Return _inputFileName
        End Get
        Set(ByVal Value As String)
            _inputFileName = Value
        End Set
    End Property
    ''' <summary>
    '''Gets or sets a value indicating whether RecordSet Added to the Report
    ''' </summary>
    Public Property IsRecordSetAdded() As Boolean
        Get
            Return _isRecordSetAdded
        End Get
        Set(ByVal Value As Boolean)
            _isRecordSetAdded = Value
        End Set
    End Property
    ''' <summary>
    '''Gets or sets a value indicating whether report is started to Initialized
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IsReportInitialized() As Boolean
        Get
            Return _isReportInitialized
        End Get
        Set(ByVal Value As Boolean)
            _isReportInitialized = Value
        End Set
    End Property
    ''' <summary>
    ''' Property to be used as output stream of adding items to List
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ItemWriter() As StreamWriter
        Get
            Return _outputWriter
        End Get
        Set(ByVal Value As StreamWriter)
            _outputWriter = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the ReportHeaders entries which needs to be added in Report
    '''</summary>
    ''' <remarks></remarks>
    Public Property ReportHeaders() As Dictionary(Of String, String)
        Get
            Return _reportHeaders
        End Get
        Set(ByVal Value As Dictionary(Of String, String))
            ' This replaces the dictionary that AddReportHeader writes to. Assigning Nothing makes
            ' later AddReportHeader calls throw.
            _reportHeaders = Value
        End Set
    End Property

    ''' <summary>
    ''' The steps run in order: create the file, insert the extra worksheets, reopen the package,
    ''' then start streaming. The Worksheet and SheetData elements are left open here, so rows can
    ''' be written into them later. Their end elements must be written before the writer and
    ''' document are closed.
    ''' </summary>
    Public Sub StartReportProcessing()
        Try
            CreateSpreadsheetWorkbook(InputFileName)
            'Insert Worksheet into the template excel workbook.
            'First sheet is used some other purpose so starting from count 1.
            GetRowsPerSheetInfo(ReportFormat)
            ' Outside evaluation mode one worksheet is inserted. In evaluation mode the second
            ' loop runs twice, so two worksheets are inserted.
            If Not IsEval Then
                For count As Integer = 1 To 1 Step +1
                    Call InsertWorksheet(InputFileName)
                Next
            Else
                For count As Integer = 1 To 2 Step +1
                    Call InsertWorksheet(InputFileName)
                Next
            End If

            'Open the screated Workbook to Write the Report Data
            myDoc = SpreadsheetDocument.Open(InputFileName, True)
            workbookPart = myDoc.WorkbookPart
            ' This is a snapshot of the worksheet parts after the insertions above. StartIndex is
            ' a position in this list, which follows WorksheetParts order rather than the tab
            ' order of the sheets.
            Items = (From item In workbookPart.WorksheetParts Select item).ToList()
            ' Get the sheet from the given position.
            If Items.Count > 0 Then
                ' StartIndex must be below Items.Count. With no worksheet parts, worksheetPartItem
                ' keeps its earlier value (Nothing on a new instance), and the Create call below
                ' then fails into the Catch.
                worksheetPartItem = Items(StartIndex)
            End If
            ' OpenXmlWriter.Create writes a fresh stream for the part, so anything already in this
            ' worksheet is replaced by what is written from here on.
            ExcelReportwriter = OpenXmlWriter.Create(worksheetPartItem)
            ExcelReportwriter.WriteStartElement(New Worksheet())
            ' The cols element must come before sheetData inside a worksheet, so it is written
            ' here, before SheetData starts. With a count of zero no cols element is written at
            ' all.
            If ExcelColumnCount <> 0 Then
                'Write the Column attribute while writing the Report
                ExcelReportwriter.WriteStartElement(New Columns())
                Dim attributes1 As New List(Of OpenXmlAttribute)()
                attributes1.Add(New OpenXmlAttribute("min", Nothing, "1"))
                ' min and max are 1-based and inclusive. For example, ExcelColumnCount 5 gives
                ' columns A through E a width of 25.
                attributes1.Add(New OpenXmlAttribute("max", Nothing, ExcelColumnCount))
                attributes1.Add(New OpenXmlAttribute("width", Nothing, "25"))
                attributes1.Add(New OpenXmlAttribute("bestFit", Nothing, "1"))
                ExcelReportwriter.WriteStartElement(New Column(), attributes1)
                ' The first end element closes the Column and the second closes Columns, leaving
                ' Worksheet open.
                ExcelReportwriter.WriteEndElement()
                ExcelReportwriter.WriteEndElement()

            End If
            'Start the Data Processing for the report
            ExcelReportwriter.WriteStartElement(New SheetData())

        Catch ex As Exception
            ' The exception is logged and then rethrown, so the caller sees the failure.
            ' ExcelReportwriter may be Nothing or may hold only part of the opening elements.
            WriteToLog(Err.Number, Err.Description, MODULE_NAME, "StartReportProcessing")
            Throw
        End Try
    End Sub
#Region "Property's For Excel Report Writer and Worksheet Part"
    ''' <summary>
    ''' Excel Open XMl writer used for Writing the Excel Report
    ''' </summary>
    ''' <remarks></remarks>
    Private Property ExcelReportwriter() As OpenXmlWriter
        Get
            Return _ExcelReportwriter
        End Get
        Set(ByVal Value As OpenXmlWriter)
            _ExcelReportwriter = Value
        End Set
    End Property
    Dim _ExcelReportwriter As OpenXmlWriter
    ''' <summary>
    ''' Contains the list worksheet part collection
    ''' </summary>
    ''' <remarks></remarks>
    Private Property Items() As List(Of Packaging.WorksheetPart)
        Get
            Return _Items
        End Get
        Set(ByVal Value As List(Of Packaging.WorksheetPart))
            _Items = Value
        End Set
    End Property
    Dim _Items As List(Of Packaging.WorksheetPart)
    ''' <summary>
    ''' Represent each worksheet. Each instance of this class represents a single worksheet in the workbook. 
    ''' </summary>
    ''' <remarks></remarks>
    Private Property worksheetPartItem() As Packaging.WorksheetPart
        Get
            Return _worksheetPartItem
        End Get
        Set(ByVal Value As Packaging.WorksheetPart)
            _worksheetPartItem = Value
        End Set
    End Property
    Dim _worksheetPartItem As Packaging.WorksheetPart
    ''' <summary>
    ''' Represent spreadsheet document package.
    ''' </summary>
    ''' <remarks></remarks>
    Private Property myDoc() As SpreadsheetDocument
        Get
            Return _myDoc
        End Get
        Set(ByVal Value As SpreadsheetDocument)
            _myDoc = Value
        End Set
    End Property
    Dim _myDoc As Packaging.SpreadsheetDocument
    ''' <summary>
    '''represent the Workboook part, It also Contains List of Worksheet
    ''' </summary>
    ''' <remarks></remarks>
    Private Property workbookPart() As Packaging.WorkbookPart
        Get
            Return _workbookPart
        End Get
        Set(ByVal Value As Packaging.WorkbookPart)
            _workbookPart = Value
        End Set
    End Property
    Dim _workbookPart As Packaging.WorkbookPart
    ''' <summary>
    '''Start the retrieve the WorkSheet in the workbook).GetpartbyId value. Starting from SHEET1
    ''' </summary>
    ''' <remarks></remarks>
    Private Property StartIndex() As Long
        Get
            Return _StartIndex
        End Get
        Set(ByVal Value As Long)
            _StartIndex = Value
        End Set
    End Property
    ''' <summary>
    ''' The default of 0 selects the first part in the Items list.
    ''' </summary>
    Dim _StartIndex As Long
#End Region
#Region "Declared variables for inserting additional OpenXmlElement"
    ''' <summary>
    '''Property to add number of rows need to be added in a single worksheet.
    ''' </summary>
    ''' <remarks></remarks>
    Private Property AddedRowIndex() As Long
        Get
            Return _AddedRowIndex
        End Get
        Set(ByVal Value As Long)
            _AddedRowIndex = Value
        End Set
    End Property
    Dim _AddedRowIndex As Long
    ''' <summary>
    ''' Property to remove image and redundant data reader sheets from the workbook  before ending the Report
    ''' </summary>
    ''' <remarks></remarks>
    Private Property RemoveItems() As List(Of Packaging.WorksheetPart)
        Get
            Return _RemoveItems
        End Get
        Set(ByVal Value As List(Of Packaging.WorksheetPart))
            _RemoveItems = Value
        End Set
    End Property
    Dim _RemoveItems As List(Of Packaging.WorksheetPart)

#End Region
    ''' <summary>
    ''' Flag to identify whether the product info is Writeen or not
    ''' </summary>
    ''' <remarks></remarks>
    Private Property IsProductInfoWritten() As Boolean
        Get
            Return _IsProductInfoWritten
        End Get
        Set(ByVal Value As Boolean)
            _IsProductInfoWritten = Value
        End Set
    End Property
    Dim _IsProductInfoWritten As Boolean = False
    ''' <summary>
    ''' Flag to identify whether the Report Header is Writeen or not
    ''' </summary>
    ''' <remarks></remarks>
    Private Property IsHeaderWritten() As Boolean
        Get
            Return _IsHeaderWritten
        End Get
        Set(ByVal Value As Boolean)
            _IsHeaderWritten = Value
        End Set
    End Property
    Dim _IsHeaderWritten As Boolean = False
    ''' <summary>
    ''' Defines the versioning of excel file.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property XLSVersion() As String
        Get
            Return _XLSVersion
        End Get
        Set(ByVal Value As String)
            _XLSVersion = Value
        End Set
    End Property
    Dim _XLSVersion As String
    ''' <summary>
    ''' Variable to hold the rows available for the one WorkSheet in the workbook
    ''' </summary>
    ''' <remarks></remarks>
    Private Property RowsPerPage() As Long
        Get
            Return _RowsPerPage
        End Get
        Set(ByVal Value As Long)
            _RowsPerPage = Value
        End Set
    End Property
    ''' <summary>
    ''' 1048576 is the row limit of one worksheet in the xlsx format, 2 to the power of 20.
    ''' </summary>
    Dim _RowsPerPage As Long = 1048576

    ''' <summary>
    '''Report Header Information of the Product Name
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Productname() As String
        Get
            Return _Productname
        End Get
        Set(ByVal Value As String)
            _Productname = Value
        End Set
    End Property
    Dim _Productname As String
    ''' <summary>
    '''Report Header Information of the Product Version
    ''' </summary>
    ''' <remarks></remarks>
    Public Property productVersion() As String
        Get
            Return _productVersion
        End Get
        Set(ByVal Value As String)
            _productVersion = Value
        End Set
    End Property
    Dim _productVersion As String
    ''' <summary>
    ''' Report Header Information of the Report Name
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Reportname() As String
        Get
            Return _Reportname
        End Get
        Set(ByVal Value As String)
            _Reportname = Value
        End Set
    End Property
    Dim _Reportname As String
    ''' <summary>
    ''' Define for the Product Evaluation Version
    ''' If Property Set ==True Insert Evalutation Information , Report Row Level will be restricted to 10 and new Worksheet insertion will be disabled.
    ''' Default value is True because its EvalVersion
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IsEval() As Boolean
        Get
            Return _IsEval
        End Get
        Set(ByVal Value As Boolean)
            _IsEval = Value
        End Set
    End Property
    ''' <summary>
    ''' A new instance starts in evaluation mode and inserts two worksheets, unless this is set to
    ''' False before StartReportProcessing.
    ''' </summary>
    Dim _IsEval As Boolean = True

    ''' <summary>
    ''' Variable for insert the image in the Excel sheet
    ''' </summary>
    ''' <remarks></remarks>
    Private Property EvalLimiter() As Boolean
        Get
            Return _EvalLimiter
        End Get
        Set(ByVal Value As Boolean)
            _EvalLimiter = Value
        End Set
    End Property
    Dim _EvalLimiter As Boolean = False
#Region "Holds the Column Reference value"
    ''' <summary>
    ''' Holds the Column Cell Reference of each excel Column 
    ''' </summary>
    ''' <remarks></remarks>
    Private Property ColumnCells() As Dictionary(Of String, String)
        Get
            Return _ColumnCells
        End Get
        Set(ByVal Value As Dictionary(Of String, String))
            _ColumnCells = Value
        End Set
    End Property
    Dim _ColumnCells As New Dictionary(Of String, String)
#End Region

End Class
