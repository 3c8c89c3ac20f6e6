' Builds an HTML report file at InputFileName in stages that must run in order.
' StartReportProcessing truncates the file and writes the page head, styles, a product banner and
' the ReportHeaders table, leaving a data table and its first row open. One or more Append methods
' then write the column header cells once, followed by data rows. EndReportProcessing closes the
' table and adds the footer. Each writing call opens the file itself (Start truncates, the others
' append) and closes it before returning. DataAvailable, IsReportInitialized and EvalLimiter
' persist on the instance between calls, and errors are logged through WriteToLog rather than
' rethrown.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms
Imports System.Data.Sql
Imports DocumentFormat.OpenXml
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Text

''' <summary>
''' Each instance serves one report file. IsReportInitialized, DataAvailable and EvalLimiter are
''' only ever set to True in this class and never cleared, so reusing an instance for a second
''' report would skip the column header row and keep any row cap already reached. Set InputFileName,
''' ReportName, Productname, ProductVersion and the headers before StartReportProcessing, because
''' that call is the one that reads them.
''' </summary>
Public Class CustomHTMLExport

    Public Property ReportName As String
    Public Property Productname As String
    Public Property ProductVersion As String
    Public Property InputFileName As String
    ''' <summary>
    ''' Name/value pairs that StartReportProcessing prints in the info table under the banner, in
    ''' the dictionary's enumeration order. Names go through HtmlEncode, but values only have angle
    ''' brackets replaced. A Nothing value makes that Replace call throw; the Catch in
    ''' StartReportProcessing logs it and leaves the head of the file unfinished.
    ''' </summary>
    Public Property ReportHeaders As New Dictionary(Of String, String)
    ''' <summary>
    ''' Defaults to True, which makes every Append method stop after EVAL_RECORD_COUNT rows in
    ''' total. With False, the cap applies only when LicenseType is the NFR or Consulting licence
    ''' and EVAL_RECORD_COUNT is not -1.
    ''' </summary>
    Public Property IsEval As Boolean = True

    ''' <summary>
    ''' Set by the first data row any Append method handles. EndReportProcessing reads it to decide
    ''' whether to print the no-data message, so it must stay False until a row exists.
    ''' </summary>
    Private Property DataAvailable As Boolean
    ''' <summary>
    ''' Guards the single column header row. The first Append call writes the header cells and the
    ''' closing &lt;/Tr&gt; for the row that StartReportProcessing left open. Later calls skip this,
    ''' so several result sets can be appended into the same table.
    ''' </summary>
    Private Property IsReportInitialized As Boolean
    Private Property IsRecordSetAdded As Boolean
    ''' <summary>
    ''' Becomes True when the running EvalCounter reaches EVAL_RECORD_COUNT. After that, the
    ''' DataTable and grid methods keep looping but write no more rows. The data reader methods only
    ''' set this flag and do not test it before writing.
    ''' </summary>
    Private Property EvalLimiter As Boolean = False
    ''' <summary>
    ''' Shared by all writing methods, but each call creates a fresh StreamWriter and closes it
    ''' before returning, both on success and in the Catch, so no handle stays open between calls.
    ''' </summary>
    Private Property HTMLWriter As IO.StreamWriter
    Private mModuleName As String = "Pelvera.ReportServices - CustomHTMLExport"
    ''' <summary>
    ''' Only written into the meta charset tag. The writers themselves use either the StreamWriter
    ''' default or an explicit Encoding.UTF8.
    ''' </summary>
    Private mEncoding As String = "UTF-8"

    ''' <summary>
    ''' Stores one line for the header table. Dictionary.Add throws on a duplicate or Nothing name;
    ''' the Catch logs it, so the first value for a name is kept and the call still returns
    ''' normally. Headers must be added before StartReportProcessing, the only reader of the
    ''' dictionary.
    ''' </summary>
    Sub AddReportHeader(HeaderName As String, HeaderValue As String)
        Try
            ReportHeaders.Add(HeaderName, HeaderValue)
        Catch
            WriteToLog(Err.Number, Err.Description, mModuleName, "AddReportHeader")
        End Try
    End Sub

    ''' <summary>
    ''' Finishes the document begun by StartReportProcessing and filled by the Append methods,
    ''' appending the table close, an optional legend and the footer. It must be the last call,
    ''' since it writes the closing Body and Html tags.
    ''' </summary>
    Sub EndReportProcessing(Optional legends As String = "")
        Dim LegendTexts As String
        Try
            HTMLWriter = New IO.StreamWriter(InputFileName, True)
            LegendTexts = ""
            With HTMLWriter
                ' When no Append method wrote a row, a red message goes below the table. The extra
                ' table close comes first so that the message sits outside the data table.
                If DataAvailable = False Then
                    .WriteLine("   </Table>")
                    .WriteLine("   <Br/>")
                    .WriteLine("   <Font Color='Red'>No data is available</Font><Br><Br>")
                End If
                .WriteLine("   </Table>")
                .WriteLine("   <Br/>")
                ' The ignore-case comparison with String.Empty is only an emptiness test here. The
                ' legend is written as raw HTML without escaping, so callers can pass markup but
                ' must escape literal text themselves.
                If Not [String].Equals(String.Empty, legends, StringComparison.InvariantCultureIgnoreCase) Then
                    LegendTexts = legends
                    .WriteLine(" <Br/><Font Style='width:100%;text-align:left'>" + LegendTexts + "</Font>")
                End If
                ' The footer band is written whether or not data was found, so every finished
                ' report ends with the End of report line.
                .WriteLine("   <Br/><Font style='width:100%;background-color:#ffeee0;text-align:center'>End of report</Font>")
                .WriteLine(" </Body>")
                .WriteLine("</Html>")
            End With
            HTMLWriter.Flush()
            HTMLWriter.Close()
        Catch
            WriteToLog(Err.Number, Err.Description, mModuleName, "EndReportProcessing")
            If HTMLWriter IsNot Nothing Then HTMLWriter.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Creates or truncates InputFileName and writes everything above the data: the head, inline
    ''' styles, the product banner with the current time, and the header table built from
    ''' ReportHeaders. It ends inside an open Table and Tr so that the first Append call can add its
    ''' Th cells to that row.
    ''' </summary>
    Sub StartReportProcessing()
        Dim HeaderCounter As Integer
        Dim HeaderName As String
        Dim HeaderValue As String

        Try
            ' Append False means any earlier report at this path is overwritten. Every later stage
            ' opens with append True and relies on this call having run first.
            HTMLWriter = New IO.StreamWriter(InputFileName, False)
            With HTMLWriter
                .WriteLine("<Html>")
                .WriteLine(" <Head>")
                .WriteLine("<Meta charset=" + mEncoding + "></Meta>")
                ' ReportName, and below it Productname and ProductVersion, are concatenated
                ' without encoding, so any markup in them reaches the page as markup.
                .WriteLine("  <Title>" + ReportName + "</Title>")
                .WriteLine(" </Head>")
                .WriteLine("  <Style>")
                .WriteLine("  <!--")
                .WriteLine("  HR     {Height:1Px;Width:100%;}")
                .WriteLine("  Table  {Width:100%;Border-Collapse:Collapse;Border:1px Outset}")
                .WriteLine("  TH     {background-color:#d4d0c8;Border:1Px Outset}")
                .WriteLine("  TR     {Text-Align:Left;Vertical-Align:Top;Font-Size:14;Font-Weight:regular}")
                .WriteLine("  TD     {Border-Right:1Px Solid;;Vertical-Align:Top;Font-Size:16;}")
                .WriteLine("  .TableNone {Width:100%;Border:0Px}")
                .WriteLine("  .TableInfo {Width:0%;Border:0Px}")
                .WriteLine("  .TdNone {Border:0Px}")
                .WriteLine("  .Tr0    {BackGround-Color:#FFFFFF}")
                .WriteLine("  .Tr1    {BackGround-Color:#EEEEEE}")
                .WriteLine("  -->")
                .WriteLine("  </Style>")
                .WriteLine(" <Body>")
                .WriteLine("  <Table Class='TableNone'Border='1'>")
                .WriteLine("    <Tr>")
                .WriteLine("    <Td Class='TdNone'><Font Size='4'><B>" + Productname + " v" + ProductVersion + "</B></Font></Td>")
                ' The & operator formats DateTime.Now with the current culture, so the timestamp
                ' layout follows the machine's regional settings.
                .WriteLine("    <Td Class='TdNone' Align='Right'>" & DateTime.Now & "</Td>")
                .WriteLine("    </Tr>")
                .WriteLine("    <Tr><Td Class='TdNone' Colspan='3'><Hr/></Td></Tr>")
                .WriteLine("    <Tr>")
                .WriteLine("    <Td Class='TdNone' ColSpan='3'>")
                .WriteLine("    <Table Border='1' Class='TableInfo'>")
                .WriteLine("    </Tr>")
                ' HeaderCounter is the zero-based position of the header about to be written, and
                ' it drives the table breaks below.
                HeaderCounter = 0
                For Each HeaderName In ReportHeaders.Keys
                    'Create new Table
                    If ReportHeaders.Keys.Count > 3 Then
                        ' Positions 5 and 7 are reached only with six or more headers, which also
                        ' satisfies the count test above. With eight headers, a horizontal rule
                        ' and a new info table start before the sixth header (counter 5) and again
                        ' before the eighth (counter 7). With five or fewer headers, all go in one
                        ' table.
                        If HeaderCounter = 5 Or HeaderCounter = 7 Then
                            .WriteLine("  <Table Class='TableNone'>")
                            .WriteLine("   <Tr><Td Class='TdNone' Colspan='2'><Hr/></Td></Tr>")
                            .WriteLine("  </Table>")
                            .WriteLine("    <Tr>")
                            .WriteLine("    <Td Class='TdNone' ColSpan='3'>")
                            .WriteLine("    <Table Border='1' Class='TableInfo'>")
                            .WriteLine("    </Tr>")
                        End If
                    End If
                    HeaderValue = String.Empty
                    ' The key comes from the same dictionary, so the lookup finds it. HeaderValue
                    ' is pre-set to String.Empty only as a starting value for the out argument.
                    ReportHeaders.TryGetValue(HeaderName, HeaderValue)
                    .WriteLine("    <Tr>")
                    ' Names are HTML-encoded in full, while the value on the next line only has <
                    ' and > replaced.
                    .WriteLine("    <Td Class='TdNone' VAlign='Top'><B>" + System.Net.WebUtility.HtmlEncode(HeaderName) + ":&nbsp;</B></Td>")
                    .WriteLine("    <Td Class='TdNone'>" + HeaderValue.Replace("<", "&lt;").Replace(">", "&gt;") + "</Td>")
                    .WriteLine("    </Tr>")
                    HeaderCounter = HeaderCounter + 1
                Next
                ' Closes the last info table and the outer banner table, then opens the data table
                ' and its first row without closing them. The first Append call fills and closes
                ' that row with column headers, and EndReportProcessing closes the table.
                .WriteLine("    </Table>")
                .WriteLine("    </Td>")
                .WriteLine("    </Table>")
                .WriteLine("   <Br>")
                .WriteLine("   <Table>")
                .WriteLine("    <Tr>")
            End With
            HTMLWriter.Close()
        Catch
            WriteToLog(Err.Number, Err.Description, mModuleName, "StartReportProcessing")
            If HTMLWriter IsNot Nothing Then HTMLWriter.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Appends the grid's column header texts once, then one row per grid row, escaping cell text
    ''' and turning line breaks into &lt;Br/&gt;. Rows stop being written once EvalLimiter is set,
    ''' whether by this call or an earlier Append call on the same instance.
    ''' </summary>
    Sub AppendDataFromGridView(ByRef objRecords As System.Windows.Forms.DataGridView)
        Dim i As Long
        Dim objColumn As System.Windows.Forms.DataGridViewColumn
        Dim objRow As System.Windows.Forms.DataGridViewRow
        Dim iColumnCount As Integer
        Dim iColumnIndex As Integer
        Dim objVal As New Text.StringBuilder
        Try
            HTMLWriter = New IO.StreamWriter(InputFileName, True)
            With HTMLWriter
                ' Only the first Append call on an instance writes the Th cells and closes the row
                ' StartReportProcessing left open. Every later call's rows must therefore share
                ' these columns.
                If IsReportInitialized = False Then
                    IsReportInitialized = True
                    For Each objColumn In objRecords.Columns
                        If objRecords.Columns.Count >= 1 Then
                            HTMLWriter.WriteLine("     <Th>" + System.Net.WebUtility.HtmlEncode(objColumn.HeaderText) + "</Th>")
                        End If
                    Next
                    HTMLWriter.WriteLine("    </Tr>")
                End If

                For Each objRow In objRecords.Rows
                    ' Once the cap is reached, the For Each still walks the remaining rows but
                    ' writes nothing. The method returns without error and the report simply stops
                    ' growing.
                    If EvalLimiter = False Then
                        If DataAvailable = False Then
                            DataAvailable = True
                        End If
                        .WriteLine("    <Tr Class='Tr'>")
                        ' Cells are read by index, so each row gets one Td per column in Columns
                        ' order, matching the header row written above.
                        iColumnCount = objRecords.Columns.Count - 1
                        For iColumnIndex = 0 To iColumnCount
                            If objRecords.Columns.Count >= 1 Then
                                ' Or evaluates both tests. IsDBNull on Nothing returns False, so
                                ' the second test is what catches an empty grid cell. Both null
                                ' forms end up as a single &nbsp; cell.
                                If IsDBNull(objRow.Cells(iColumnIndex).Value) Or objRow.Cells(iColumnIndex).Value Is Nothing Then
                                    objVal.Append(Replace(Replace(Replace("", "<", "&lt;"), ">", "&gt;"), vbNewLine, "<Br/>"))
                                    ' An empty value is written as &nbsp; so that the cell still
                                    ' renders with its border and height.
                                    If objVal.ToString = "" Then
                                        objVal.Append("&nbsp;")
                                    End If
                                    .WriteLine("     <Td>" & objVal.ToString & "</Td>")

                                Else
                                    ' Angle brackets are escaped before vbNewLine becomes <Br/>;
                                    ' reversing the order would escape the inserted tag and show
                                    ' it as text. Example: a<b, a CR LF, then c becomes
                                    ' a&lt;b<Br/>c. Only the CR LF pair of vbNewLine is replaced,
                                    ' so a lone LF stays in the text. A value that prints as an
                                    ' empty string also falls through to &nbsp;.
                                    objVal.Append(Replace(Replace(Replace(objRow.Cells(iColumnIndex).Value.ToString, "<", "&lt;"), ">", "&gt;"), vbNewLine, "<Br/>"))
                                    If objVal.ToString = "" Then
                                        objVal.Append("&nbsp;")
                                    End If
                                    .WriteLine("     <Td>" & objVal.ToString & "</Td>")
                                End If
                            End If
                            ' The builder is reused for every cell, so it is emptied after each
                            ' one. Without this, each Td would carry all earlier values of the
                            ' row.
                            objVal.Length = 0
                        Next
                        .WriteLine("    </Tr>")

                        i = i + 1
                        ' EvalCounter is not reset by this class, so the cap covers the whole
                        ' report. The row is written before it is counted. Example: with
                        ' EVAL_RECORD_COUNT 100 and 60 rows already written, a second call writes
                        ' 40 rows; the counter then reaches 100, EvalLimiter is set, and the loop
                        ' exits.
                        If IsEval Then
                            EvalCounter = EvalCounter + 1
                            If EvalCounter >= EVAL_RECORD_COUNT Then
                                EvalLimiter = True
                                Exit For
                            End If
                        Else
                            'Record count limit for NFR and Consulting licenses.
                            If LicenseType = "NFR License" Or LicenseType = "Consulting License" Then
                                If EVAL_RECORD_COUNT <> -1 Then
                                    EvalCounter = EvalCounter + 1

                                    If EvalCounter >= EVAL_RECORD_COUNT Then
                                        EvalLimiter = True
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                        objVal.Length = 0
                    End If
                Next
            End With
            HTMLWriter.Flush()
            HTMLWriter.Close()

        Catch
            WriteToLog(Err.Number, Err.Description, mModuleName, "AppendDataFromGridView")
            If HTMLWriter IsNot Nothing Then HTMLWriter.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as AppendDataFromGridView, but headers come from ColumnName and values from the
    ''' DataRow by column index, so the output column order is the table's column order.
    ''' </summary>
    Sub AppendDataFromDataTable(ByRef objRecords As System.Data.DataTable)
        Dim i As Long
        Dim objColumn As System.Data.DataColumn
        Dim objRow As System.Data.DataRow
        Dim iColumnCount As Integer
        Dim iColumnIndex As Integer
        Dim objVal As New Text.StringBuilder
        Try
            HTMLWriter = New IO.StreamWriter(InputFileName, True)
            With HTMLWriter
                If IsReportInitialized = False Then
                    IsReportInitialized = True
                    For Each objColumn In objRecords.Columns
                        If objRecords.Columns.Count >= 1 Then
                            HTMLWriter.WriteLine("     <Th>" + System.Net.WebUtility.HtmlEncode(objColumn.ColumnName) + "</Th>")
                        End If
                    Next
                    HTMLWriter.WriteLine("    </Tr>")
                End If

                For Each objRow In objRecords.Rows
                    If EvalLimiter = False Then
                        If DataAvailable = False Then
                            DataAvailable = True
                        End If
                        .WriteLine("    <Tr Class='Tr'>")
                        iColumnCount = objRecords.Columns.Count - 1
                        For iColumnIndex = 0 To iColumnCount
                            If objRecords.Columns.Count >= 1 Then
                                If IsDBNull(objRow(iColumnIndex).ToString) = True Then
                                    objVal.Append(Replace(Replace(Replace("", "<", "&lt;"), ">", "&gt;"), vbNewLine, "<Br/>"))
                                    If objVal.ToString = "" Then
                                        objVal.Append("&nbsp;")
                                    End If
                                    .WriteLine("     <Td>" & objVal.ToString & "</Td>")

                                Else
                                    ' A DBNull field converts to an empty string through ToString,
                                    ' so null fields pass through this escaping and are written as
                                    ' &nbsp; by the empty-value check.
                                    objVal.Append(Replace(Replace(Replace(objRow(iColumnIndex).ToString, "<", "&lt;"), ">", "&gt;"), vbNewLine, "<Br/>"))
                                    If objVal.ToString = "" Then
                                        objVal.Append("&nbsp;")
                                    End If
                                    .WriteLine("     <Td>" & objVal.ToString & "</Td>")
                                End If
                            End If
                            objVal.Length = 0
                        Next
                        .WriteLine("    </Tr>")
                        i = i + 1
                        ' Same cap as in the grid method. The row is written first and then
                        ' counted, so the row that reaches EVAL_RECORD_COUNT is still included.
                        If IsEval Then
                            EvalCounter = EvalCounter + 1
                            If EvalCounter >= EVAL_RECORD_COUNT Then
                                EvalLimiter = True
                                Exit For
                            End If
                        Else
                            'Record count limit for NFR and Consulting licenses.
                            If LicenseType = "NFR License" Or LicenseType = "Consulting License" Then
                                If EVAL_RECORD_COUNT <> -1 Then
                                    EvalCounter = EvalCounter + 1

                                    If EvalCounter >= EVAL_RECORD_COUNT Then
                                        EvalLimiter = True
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                        objVal.Length = 0
                    End If
                Next
            End With
            HTMLWriter.Flush()
            HTMLWriter.Close()

        Catch
            WriteToLog(Err.Number, Err.Description, mModuleName, "AppendDataFromGridView")
            If HTMLWriter IsNot Nothing Then HTMLWriter.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Writes rows of a grouped user report. Before a row's data cells it may write a light-blue
    ''' band showing the value of the ParentExpanderName column and, for two-level reports, a paler
    ''' band showing the ChildExpanderName column. A band is written when the row's key column at
    ''' ParentColumnIndex equals ParentColumnName. Key columns before ParentColumnIndex are left out
    ''' of the data cells.
    ''' </summary>
    Sub AppendUserReportDataFromDataTable(ByRef objRecords As System.Data.DataTable, ByRef UserReport As String, Optional ByVal ParentExpanderName As String = Nothing, Optional ByVal ChildExpanderName As String = Nothing, Optional ByVal ParentColumnName As String = Nothing, Optional ByVal ChildColumnName As String = Nothing)
        Dim iRecordCounter As Long
        Dim objRow As System.Data.DataRow
        Dim objVal As New Text.StringBuilder
        Dim isParentExpanderNameIsAvailable As Boolean = False
        Dim isChildExpanderNameIsAvailable As Boolean = False
        Dim isChildColumnNameIsAvailable As Boolean = False
        Dim isParentColumnNameIsAvailable As Boolean = False
        Dim ParentExpnderColumnIndex As Integer = 0
        Dim ChildExpnderColumnIndex As Integer = 0
        Dim ParentColumnIndex As Integer = 0
        Dim ChildColumnIndex As Integer = 0
        Dim iColumnIndex As Integer

        Dim ChildstartcolumnIndex As Integer


        Try
            HTMLWriter = New IO.StreamWriter(InputFileName, True)
            With HTMLWriter
                ' No Th cells are written on this path; it only closes the header row
                ' StartReportProcessing opened, so the report table has no column titles.
                If IsReportInitialized = False Then
                    IsReportInitialized = True
                    .WriteLine("    </Tr >")
                End If
                Dim iCount As Integer = 0
                ' This test is True for any value other than Nothing, an empty string included.
                ' IndexOf returns -1 when no column has the name, and for a non-empty unmatched
                ' name the Item(-1) lookup throws when a band is written; the Catch then logs the
                ' error and ends the call.
                If Not ParentExpanderName Is Nothing Or Not String.IsNullOrEmpty(ParentExpanderName) Then
                    isParentExpanderNameIsAvailable = True
                    ParentExpnderColumnIndex = objRecords.Columns.IndexOf(ParentExpanderName)
                End If

                If Not ChildExpanderName Is Nothing Or Not String.IsNullOrEmpty(ChildExpanderName) Then
                    isChildExpanderNameIsAvailable = True
                    ChildExpnderColumnIndex = objRecords.Columns.IndexOf(ChildExpanderName)
                End If

                ' Key columns are found by position, not by name. With both ParentColumnName and
                ' ChildColumnName given, the parent key is read from column 2 and the child key
                ' from column 1. With only ParentColumnName, they come from columns 1 and 0.
                ' Without ParentColumnName, both indexes stay 0.
                If Not ParentColumnName Is Nothing Or Not String.IsNullOrEmpty(ParentColumnName) Then
                    isChildColumnNameIsAvailable = True
                    If Not ChildColumnName Is Nothing Or Not String.IsNullOrEmpty(ChildColumnName) Then
                        isParentColumnNameIsAvailable = True
                        ParentColumnIndex = 2
                        ChildColumnIndex = 1
                    Else
                        ParentColumnIndex = 1
                        ChildColumnIndex = 0
                    End If
                End If


                For Each objRow In objRecords.Rows
                    ' Reset for each row. Once a cell in this row equals ParentColumnName, this
                    ' flag makes every later cell of the same row lavender and bold.
                    Dim PrintChildRecord As Boolean = False
                    ' Here EvalLimiter only gates DataAvailable and iCount. The row itself is
                    ' written regardless, and the cap is applied by the counter test at the end of
                    ' the row.
                    If EvalLimiter = False Then
                        If DataAvailable = False Then
                            DataAvailable = True
                        End If
                        ' iCount numbers the rows of this call from 1. It is used below to force a
                        ' parent band on the first row when that row's parent key matches.
                        iCount = iCount + 1

                    End If


                    ' Band rows span Columns.Count - ChildstartcolumnIndex + 1 cells. Example:
                    ' with 6 columns and no ChildExpanderName, cells 0 to 4 give five cells; with
                    ' a child expander, cells 0 to 3 give four. This equals the number of data
                    ' cells when the key indexes are set as above (one key column hidden versus
                    ' two).
                    ChildstartcolumnIndex = 0
                    If (ChildExpanderName Is Nothing = True Or String.IsNullOrEmpty(ChildExpanderName)) Then
                        ChildstartcolumnIndex = 2
                    Else
                        ChildstartcolumnIndex = 3

                    End If

                    ' Without a parent expander name, no band rows are written. The log call
                    ' records this, and the row's data cells are still written below.
                    If String.IsNullOrEmpty(ParentExpanderName) Then
                        WriteToLog(Err.Number, "The parent Expander Name is Empty", mModuleName, "AppendUserReportDataFromDatatable")
                    Else


                        ' Single-level case: a parent band is written whenever this row's parent
                        ' key equals ParentColumnName, compared in lower case. ParentColumnName
                        ' must not be Nothing once ParentExpanderName is set, because ToLower on
                        ' it would throw into the Catch.
                        If ChildExpanderName Is Nothing Or String.IsNullOrEmpty(ChildExpanderName) Then
                            If objRow.Item(ParentColumnIndex).ToString.ToLower = (ParentColumnName.ToLower) Then
                                For cell = 0 To objRecords.Columns.Count - ChildstartcolumnIndex
                                    If (cell = 0) Then
                                        HTMLWriter.WriteLine("    <Tr Class='Tr' style='border-top:1px solid' >")
                                        ' The band's first cell shows the parent expander column's
                                        ' value, HTML-encoded. The other cells are filler in the
                                        ' same blue, given there as a hex code.
                                        HTMLWriter.WriteLine("<Td style='background-color:rgb(200,217,237);white-space:nowrap;font-family:Calibri;'><font size=5><b>" + System.Net.WebUtility.HtmlEncode(objRow.Item(ParentExpnderColumnIndex).ToString()) + "</b></font></Td>")

                                    Else
                                        HTMLWriter.WriteLine("<Td style=background-color:#C8D9ED;font-family:Calibri;> </font></Td>")
                                    End If
                                Next
                                ' Opens the row that this record's data cells go into; it is
                                ' closed by the </Tr> after the cell loop.
                                HTMLWriter.WriteLine("    <Tr Class='Tr'>")

                            End If
                        Else
                            If objRow.Item(ParentColumnIndex).ToString.ToLower = (ParentColumnName.ToLower) Then
                                ' And binds tighter than Or in Visual Basic, so this reads: child
                                ' key equals ChildColumnName, or (parent key matches and this is
                                ' the first row of the call). Inside the enclosing parent test,
                                ' the second part reduces to iCount = 1. The first row of a call
                                ' therefore gets a parent band even when its child key does not
                                ' match.
                                If objRow.Item(ChildColumnIndex).ToString.ToLower = (ChildColumnName.ToLower) Or objRow.Item(ParentColumnIndex).ToString.ToLower = (ParentColumnName.ToLower) And iCount = 1 Then
                                    For cell = 0 To objRecords.Columns.Count - ChildstartcolumnIndex
                                        If (cell = 0) Then
                                            HTMLWriter.WriteLine("    <Tr Class='Tr' style='border-top:1px solid' >")
                                            HTMLWriter.WriteLine("<Td style='background-color:rgb(200,217,237);white-space:nowrap;font-family:Calibri;'><font size=5><b>" + System.Net.WebUtility.HtmlEncode(objRow.Item(ParentExpnderColumnIndex).ToString()) + "</b></font></Td>")

                                        Else
                                            HTMLWriter.WriteLine("<Td style=background-color:#C8D9ED;font-family:Calibri;> </font></Td>")
                                        End If
                                    Next
                                    HTMLWriter.WriteLine("    <Tr Class='Tr'>")
                                End If

                                ' Unless UserReport is TRUE in any letter case, each record whose
                                ' parent key matches also gets a child band showing the child
                                ' expander column's value before its data cells.
                                If UserReport.ToUpper <> ("TRUE") Then
                                    For cell = 0 To objRecords.Columns.Count - ChildstartcolumnIndex
                                        If (cell = 0) Then
                                            HTMLWriter.WriteLine("    <Td style=background-color:#E1F1FE;white-space:nowrap;font-family:Calibri;><font size=4><b>" + System.Net.WebUtility.HtmlEncode(objRow.Item(ChildExpnderColumnIndex).ToString()) + "</b></font></Td>")
                                        Else
                                            HTMLWriter.WriteLine("    <Td style=background-color:#E1F1FE;font-family:Calibri;> </font></Td>")
                                        End If
                                    Next
                                    HTMLWriter.WriteLine("    <Tr Class='Tr'>")
                                End If

                            End If

                        End If
                    End If

                    For iColumnIndex = 0 To objRecords.Columns.Count - 1
                        If objRecords.Columns.Count >= 1 Then
                            If IsDBNull(objRow(iColumnIndex).ToString()) Then
                                objVal.Append(Replace(Replace(Replace("", "<", "&lt;"), ">", "&gt;"), vbNewLine, "<Br/>"))
                                If objVal.ToString = "" Then
                                    objVal.Append("&nbsp;")
                                End If
                                If iColumnIndex > 1 Then
                                    If objRow.Item(iColumnIndex).ToString.ToLower = (ParentColumnName.ToLower) Then
                                        HTMLWriter.WriteLine("    <Td style=background-color:" + "Lavender" + ";white-space:nowrap;font-family:Calibri;><font size=3><b>" + objVal.ToString + "</b></font></Td>")
                                        PrintChildRecord = True
                                    ElseIf PrintChildRecord Then
                                        HTMLWriter.WriteLine("     <Td style=background-color:" + "Lavender" + ";white-space:nowrap;font-family:Calibri;><font size=3><b>" & objVal.ToString & "</b></font></Td>")
                                    Else
                                        If iColumnIndex = ParentColumnIndex Then
                                            HTMLWriter.WriteLine("     <Td style=white-space:nowrap;font-family:Calibri;>" & objVal.ToString & "</font></Td>")
                                        Else
                                            HTMLWriter.WriteLine("     <Td font-family:Calibri;>" & objVal.ToString & "</Td>")
                                        End If
                                    End If
                                End If


                            Else
                                ' Escaping follows the other Append methods, and empty text
                                ' becomes &nbsp;.
                                objVal.Append(Replace(Replace(Replace(objRow(iColumnIndex).ToString, "<", "&lt;"), ">", "&gt;"), vbNewLine, "<Br/>"))
                                If objVal.ToString = "" Then
                                    objVal.Append("&nbsp;")
                                End If
                                ' Columns before ParentColumnIndex are key columns and produce no
                                ' cell. Example: with ParentColumnIndex 2 in a six-column table,
                                ' only columns 2 to 5 are written.
                                If ParentColumnIndex > iColumnIndex Then
                                Else
                                    ' A cell whose text equals ParentColumnName, ignoring case,
                                    ' starts the lavender bold run for the rest of the row. Before
                                    ' that, the cell at ParentColumnIndex is kept on one line and
                                    ' the others are plain. ParentColumnName is lowercased for
                                    ' every written cell, so a Nothing value throws into the Catch
                                    ' on the first row.
                                    If (objRow.Item(iColumnIndex).ToString.ToLower = (ParentColumnName.ToLower)) Then
                                        HTMLWriter.WriteLine("     <Td style=background-color:" + "Lavender" + ";white-space:nowrap;font-family:Calibri;><font size=3><b>" + objVal.ToString + "</b></font></Td>")
                                        PrintChildRecord = True
                                    ElseIf PrintChildRecord Then
                                        HTMLWriter.WriteLine("     <Td style=background-color:" + "Lavender" + ";white-space:nowrap;font-family:Calibri;><font size=3><b>" & objVal.ToString & "</b></font></Td>")
                                    Else
                                        If iColumnIndex = ParentColumnIndex Then
                                            HTMLWriter.WriteLine("     <Td style=white-space:nowrap;font-family:Calibri;>" & objVal.ToString & "</font></Td>")
                                        Else
                                            HTMLWriter.WriteLine("     <Td font-family:Calibri;>" & objVal.ToString & "</Td>")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        objVal.Length = 0
                    Next

                    HTMLWriter.WriteLine("    </Tr>")
                    iRecordCounter = iRecordCounter + 1
                    ' Counted and capped as in AppendDataFromDataTable. Because output here does
                    ' not check EvalLimiter, a later call still writes its first row before the
                    ' counter, already at the limit, stops the loop.
                    If IsEval Then
                        EvalCounter = EvalCounter + 1
                        If EvalCounter >= EVAL_RECORD_COUNT Then
                            EvalLimiter = True
                            Exit For
                        End If
                    Else
                        'Record count limit for NFR and Consulting licenses.
                        If LicenseType = "NFR License" Or LicenseType = "Consulting License" Then
                            If EVAL_RECORD_COUNT <> -1 Then
                                EvalCounter = EvalCounter + 1

                                If EvalCounter >= EVAL_RECORD_COUNT Then
                                    EvalLimiter = True
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                    objVal.Length = 0
                Next


            End With

            HTMLWriter.Flush()
            HTMLWriter.Close()

        Catch
            WriteToLog(Err.Number, Err.Description, mModuleName, "AppendUserReportDataFromGridView")
            If HTMLWriter IsNot Nothing Then HTMLWriter.Close()
        End Try
    End Sub

#Region "Compare AD Objects - Datareader for MSSQL"
    ''' <summary>
    ''' Streams rows from a SQL Server data reader, taking only the columns named in Headers, in
    ''' that order. Optional highlighting colors a whole row: with a dictionary-driven foreground
    ''' color; with red for listed items, permissions or accounts, plus an extra comments column; or
    ''' with a dictionary-driven background. Every name in Headers must exist in the reader, because
    ''' values are fetched by name and an unknown name throws into the Catch.
    ''' </summary>
    Sub AppendDatareaderforSQL(dataReader As System.Data.SqlClient.SqlDataReader, Headers As List(Of String), Optional IsHighlightNeeded As Boolean = False, Optional ItemstoHighlightwithColor As Dictionary(Of String, String) = Nothing, Optional Columnkey As String = "",
                               Optional ItemstoHiglight As List(Of String) = Nothing, Optional PermissionstoHighlight As List(Of String) = Nothing, Optional AccounttoHighlight As List(Of String) = Nothing,
                               Optional ItemstoHighlightwithBackColor As Dictionary(Of String, String) = Nothing)

        Dim BoolAddedCommentsColumn As Boolean
        Dim iCounter As Long
        Dim Columnname As String
        Dim objVal As New Text.StringBuilder
        Dim ishighlight As Boolean = False
        Dim ForegroundColor As String = "red"
        Dim StrHighlightcomments As String = Nothing
        Dim iCount As Integer = 0
        Dim isItemToHighlight As Boolean = False
        Dim isPermissionToHighlight As Boolean = False
        Dim isselectedaccountHighlight As Boolean = False
        Dim ismissingtoHighlight As Boolean = False
        Dim isReadonlyHighlight As Boolean = False
        Dim itemstoHighlightwithReadonlyAr As New List(Of String)
        Dim Colorbasedexisting As New List(Of String)
        Dim BackReadonlyColor As String = ""
        Dim Highlighttextwithcolor As Boolean = False

        Try


            ' Appending with an explicit UTF8 encoding keeps the bytes in line with the charset
            ' declared in the head.
            HTMLWriter = New IO.StreamWriter(InputFileName, True, System.Text.Encoding.UTF8)
            With HTMLWriter
                'Writes Report headers
                If IsReportInitialized = False Then
                    IsReportInitialized = True

                    For Each Columnname In Headers

                        If Headers.Count >= 1 Then
                            HTMLWriter.WriteLine("     <Th>" + System.Net.WebUtility.HtmlEncode(Columnname) + "</Th>")
                        End If

                    Next
                    'Writes additional columns if needed to the header
                    If IsHighlightNeeded And ItemstoHighlightwithColor Is Nothing And ItemstoHighlightwithBackColor Is Nothing Then
                        ' The comments column is added only when highlighting relies on the item,
                        ' permission and account lists, that is, when neither color dictionary is
                        ' given. BoolAddedCommentsColumn is local and set only on the call that
                        ' writes the header row, so only that call adds comment cells.
                        HTMLWriter.WriteLine("  <Th>Highlight Comments </Th>")
                        BoolAddedCommentsColumn = True
                    End If
                    HTMLWriter.WriteLine("    </Tr>")
                End If
                ' Copies the dictionary keys into lists so each row can loop over them. A key's
                ' color is then looked up in the dictionary by that key.
                If IsHighlightNeeded And Not IsNothing(ItemstoHighlightwithColor) Then
                    For Each Objtext In ItemstoHighlightwithColor.Keys
                        itemstoHighlightwithReadonlyAr.Add(Objtext)
                    Next
                End If
                If IsHighlightNeeded And Not IsNothing(ItemstoHighlightwithBackColor) Then
                    For Each Objtext In ItemstoHighlightwithBackColor.Keys
                        Colorbasedexisting.Add(Objtext)
                    Next
                End If

                'Write report data

                While dataReader.Read

                    ' DataAvailable is set as soon as the reader returns a row, so an empty reader
                    ' leaves the no-data message in place for EndReportProcessing.
                    If Not DataAvailable Then
                        DataAvailable = True
                    End If
                    HTMLWriter.WriteLine("    <Tr Class='Tr'>")

                    For Each Columnname1 In Headers
                        ' This first pass chooses one highlight for the whole row. The flags are
                        ' reset for each column, and the loop leaves at the first column that
                        ' matches. Afterwards they describe that column's match, or are all False
                        ' when no column matched.
                        ishighlight = False
                        isReadonlyHighlight = False
                        Highlighttextwithcolor = False
                        ' The red list-based highlight in the Else branch is tried only when no
                        ' foreground dictionary is given. With a dictionary, only its keys are
                        ' tested here, followed by the background keys.
                        If IsHighlightNeeded = True And Not IsNothing(ItemstoHighlightwithColor) Then
                            For Each Item In itemstoHighlightwithReadonlyAr

                                If IsListContaningValue(dataReader(Columnname1).ToString, Item, Columnname1, Columnkey, ismissingtoHighlight) Then
                                    isReadonlyHighlight = True
                                    ' Rows matching the Modified key cycle through colors using
                                    ' iCount, which lives for one call and counts only such rows.
                                    ' The first and second use the dictionary color, the third and
                                    ' fourth use black, then iCount returns to 0 and the pattern
                                    ' repeats from the fifth row.
                                    If [String].Equals("Modified", Item, StringComparison.InvariantCultureIgnoreCase) Then
                                        iCount = iCount + 1
                                        If iCount = 3 Then
                                            ForegroundColor = "Black"

                                        ElseIf iCount = 4 Then
                                            ForegroundColor = "Black"
                                            iCount = 0
                                        Else
                                            ForegroundColor = ItemstoHighlightwithColor(Item)
                                        End If
                                    Else
                                        ForegroundColor = ItemstoHighlightwithColor(Item)
                                    End If

                                    Exit For

                                End If
                            Next
                            If isReadonlyHighlight Then
                                Exit For
                            End If
                        Else
                            ' Or evaluates all three helpers for the column even after one returns
                            ' True. The flag variables passed as their last arguments are the ones
                            ' later handed to GetHighlightcomments.
                            If IsHighlightNeeded AndAlso (IsListContaningItem(dataReader(Columnname1).ToString, ItemstoHiglight, Columnname1, isItemToHighlight) Or IsListContaningPermissioons(dataReader(Columnname1).ToString, PermissionstoHighlight, Columnname1, isPermissionToHighlight) Or IsListContaningselectedAccounts(dataReader(Columnname1).ToString, AccounttoHighlight, Columnname1, isselectedaccountHighlight)) Then
                                ishighlight = True

                                Exit For
                            End If
                        End If

                        ' Background keys are checked for the same column once the foreground test
                        ' has not matched. The first matching key supplies the color and ends the
                        ' column scan.
                        If IsHighlightNeeded = True And Not IsNothing(ItemstoHighlightwithBackColor) Then
                            For Each Item In Colorbasedexisting

                                If IsValueContainingInListForBackColor(dataReader(Columnname1).ToString, Item, Columnname1, Columnkey, ismissingtoHighlight) Then
                                    BackReadonlyColor = ItemstoHighlightwithBackColor(Item)
                                    Highlighttextwithcolor = True
                                    Exit For

                                End If
                            Next
                            If Highlighttextwithcolor Then
                                Exit For
                            End If
                        End If
                    Next

                    For Each Columnname1 In Headers
                        If Headers.Count >= 1 Then
                            If IsDBNull(dataReader(Columnname1).ToString) = True Then
                                objVal.Append(Replace(Replace(Replace("", "<", "&lt;"), ">", "&gt;"), vbNewLine, "<Br/>"))
                                If objVal.ToString = "" Then
                                    objVal.Append("&nbsp;")
                                End If
                                HTMLWriter.WriteLine("     <Td >" & objVal.ToString & "</Td>")

                            Else

                                ' Same escaping and &nbsp; rule as the DataTable path. A database
                                ' null reads back as DBNull, whose ToString is empty, so it
                                ' becomes &nbsp;.
                                objVal.Append(Replace(Replace(Replace(dataReader(Columnname1).ToString, "<", "&lt;"), ">", "&gt;"), vbNewLine, "<Br/>"))

                                If objVal.ToString = "" Then
                                    objVal.Append("&nbsp;")
                                End If

                                ' Precedence for a highlighted row: red list match first, then the
                                ' dictionary foreground color, then the background color,
                                ' otherwise a plain cell. The same choice applies to every cell of
                                ' the row.
                                If ishighlight Then
                                    HTMLWriter.WriteLine("     <Td> <font color=red>" & objVal.ToString & "</font></Td>")

                                ElseIf isReadonlyHighlight Then
                                    HTMLWriter.WriteLine("     <Td> <font color=" & ForegroundColor & ">" & objVal.ToString & "</font></Td>")
                                ElseIf Highlighttextwithcolor Then
                                    HTMLWriter.WriteLine("     <Td style=background-color:" & BackReadonlyColor & ">" & objVal.ToString & "</Td>")

                                Else
                                    HTMLWriter.WriteLine("     <Td>" & objVal.ToString & "</Td>")
                                End If

                            End If

                        End If
                        objVal.Length = 0
                    Next
                    ' Keeps the comments column filled: a highlighted row gets the text from
                    ' GetHighlightcomments, and any other row gets an empty cell.
                    If BoolAddedCommentsColumn Then
                        If ishighlight Then
                            StrHighlightcomments = GetHighlightcomments(isItemToHighlight, isPermissionToHighlight, isselectedaccountHighlight)
                            ' When GetHighlightcomments returns Nothing or an empty string, no
                            ' cell is written, so that row has one cell fewer than the header row.
                            If Not String.IsNullOrEmpty(StrHighlightcomments) Then
                                HTMLWriter.WriteLine("     <Td> <font color=red>" & (StrHighlightcomments.ToString) & "</font></Td>")
                            End If

                        Else
                            HTMLWriter.WriteLine("     <Td> </Td>")
                        End If
                    End If
                    HTMLWriter.WriteLine("    </Tr>")
                    iCounter = iCounter + 1

                    ' Same cap as the other Append methods. Exit While leaves the reader
                    ' positioned after the last written row; this method does not close the
                    ' reader, so the caller must.
                    If IsEval Then
                        EvalCounter = EvalCounter + 1
                        If EvalCounter >= EVAL_RECORD_COUNT Then
                            EvalLimiter = True
                            Exit While
                        End If
                    Else
                        If LicenseType = "NFR License" Or LicenseType = "Consulting License" Then
                            If EVAL_RECORD_COUNT <> -1 Then
                                EvalCounter = EvalCounter + 1
                                If EvalCounter >= EVAL_RECORD_COUNT Then
                                    EvalLimiter = True
                                    Exit While
                                End If
                            End If
                        End If
                    End If
                    objVal.Length = 0
                End While
            End With
            HTMLWriter.Flush()
            HTMLWriter.Close()
        Catch
            WriteToLog(Err.Number, Err.Description, mModuleName, "AppendDataReaderforSql")
            If HTMLWriter IsNot Nothing Then HTMLWriter.Close()
        End Try


    End Sub

#End Region

#Region "Compare AD Objects -Datareader for MDB"

    ''' <summary>
    ''' Same output and highlighting as AppendDatareaderforSQL, reading from an OleDb reader.
    ''' ForegroundBackColor and commentcolor play the roles that ForegroundColor and
    ''' Highlighttextwithcolor play there.
    ''' </summary>
    Sub AppendDatareaderforMDB(dataReader As System.Data.OleDb.OleDbDataReader, Headers As List(Of String), Optional IsHighlightNeeded As Boolean = False, Optional ItemstoHighlightwithColor As Dictionary(Of String, String) = Nothing, Optional Columnkey As String = "",
                               Optional ItemstoHiglight As List(Of String) = Nothing, Optional PermissionstoHighlight As List(Of String) = Nothing, Optional AccounttoHighlight As List(Of String) = Nothing,
                               Optional ItemstoHighlightwithBackColor As Dictionary(Of String, String) = Nothing)

        Dim BoolAddedCommentsColumn As Boolean
        Dim iCounter As Long
        Dim Columnname As String
        Dim objVal As New Text.StringBuilder
        Dim ishighlight As Boolean = False
        Dim ForegroundBackColor As String = "red"
        Dim StrHighlightcomments As String = Nothing
        Dim iCount As Integer = 0
        Dim isItemToHighlight As Boolean = False
        Dim isPermissionToHighlight As Boolean = False
        Dim isselectedaccountHighlight As Boolean = False
        Dim ismissingtoHighlight As Boolean = False
        Dim isReadonlyHighlight As Boolean = False
        Dim itemstoHighlightwithReadonlyAr As New List(Of String)
        Dim Colorbasedexisting As New List(Of String)
        Dim BackReadonlyColor As String = ""
        Dim commentcolor As Boolean = False
        Try


            HTMLWriter = New IO.StreamWriter(InputFileName, True, System.Text.Encoding.UTF8)
            With HTMLWriter
                'Writes Report headers
                If IsReportInitialized = False Then
                    IsReportInitialized = True

                    For Each Columnname In Headers

                        If Headers.Count >= 1 Then
                            HTMLWriter.WriteLine("     <Th>" + System.Net.WebUtility.HtmlEncode(Columnname) + "</Th>")
                        End If
                    Next
                    'Writes additional columns if needed to the header
                    If IsHighlightNeeded And ItemstoHighlightwithColor Is Nothing And ItemstoHighlightwithBackColor Is Nothing Then
                        ' As in the SQL version, the comments column appears only when neither
                        ' color dictionary is given, and only on the call that writes the header
                        ' row.
                        HTMLWriter.WriteLine("  <Th>Highlight Comments </Th>")
                        BoolAddedCommentsColumn = True
                    End If
                    HTMLWriter.WriteLine("    </Tr>")
                End If
                If IsHighlightNeeded And Not IsNothing(ItemstoHighlightwithColor) Then
                    For Each Objtext In ItemstoHighlightwithColor.Keys
                        itemstoHighlightwithReadonlyAr.Add(Objtext)
                    Next
                End If
                If IsHighlightNeeded And Not IsNothing(ItemstoHighlightwithBackColor) Then
                    For Each Objtext In ItemstoHighlightwithBackColor.Keys
                        Colorbasedexisting.Add(Objtext)
                    Next
                End If

                'Write report data

                While dataReader.Read

                    If Not DataAvailable Then
                        DataAvailable = True
                    End If
                    HTMLWriter.WriteLine("    <Tr Class='Tr'>")


                    ' The row-level highlight comes from the first matching column, exactly as in
                    ' AppendDatareaderforSQL.
                    For Each Columnname1 In Headers
                        ishighlight = False
                        isReadonlyHighlight = False
                        commentcolor = False
                        If IsHighlightNeeded = True And Not IsNothing(ItemstoHighlightwithColor) Then
                            For Each Item In itemstoHighlightwithReadonlyAr

                                If IsListContaningValue(dataReader(Columnname1).ToString, Item, Columnname1, Columnkey, ismissingtoHighlight) Then
                                    isReadonlyHighlight = True
                                    ' The Modified color cycle: iCount is local to this call, so
                                    ' the black pair falls on the third and fourth Modified rows
                                    ' counted from the start of each call.
                                    If [String].Equals("Modified", Item, StringComparison.InvariantCultureIgnoreCase) Then
                                        iCount = iCount + 1
                                        If iCount = 3 Then
                                            ForegroundBackColor = "Black"

                                        ElseIf iCount = 4 Then
                                            ForegroundBackColor = "Black"
                                            iCount = 0
                                        Else
                                            ForegroundBackColor = ItemstoHighlightwithColor(Item)
                                        End If
                                    Else
                                        ForegroundBackColor = ItemstoHighlightwithColor(Item)
                                    End If
                                    Exit For
                                End If
                            Next
                            If isReadonlyHighlight Then
                                Exit For
                            End If
                        Else
                            If IsHighlightNeeded AndAlso (IsListContaningItem(dataReader(Columnname1).ToString, ItemstoHiglight, Columnname1, isItemToHighlight) Or IsListContaningPermissioons(dataReader(Columnname1).ToString, PermissionstoHighlight, Columnname1, isPermissionToHighlight) Or IsListContaningselectedAccounts(dataReader(Columnname1).ToString, AccounttoHighlight, Columnname1, isselectedaccountHighlight)) Then
                                ishighlight = True

                                Exit For
                            End If
                        End If

                        If IsHighlightNeeded = True And Not IsNothing(ItemstoHighlightwithBackColor) Then
                            For Each Item In Colorbasedexisting

                                If IsValueContainingInListForBackColor(dataReader(Columnname1).ToString, Item, Columnname1, Columnkey, ismissingtoHighlight) Then
                                    BackReadonlyColor = ItemstoHighlightwithBackColor(Item)
                                    commentcolor = True
                                    Exit For
                                End If
                            Next
                            If commentcolor Then
                                Exit For
                            End If
                        End If
                    Next

                    For Each Columnname1 In Headers
                        If Headers.Count >= 1 Then
                            If IsDBNull(dataReader(Columnname1).ToString) = True Then
                                objVal.Append(Replace(Replace(Replace("", "<", "&lt;"), ">", "&gt;"), vbNewLine, "<Br/>"))
                                If objVal.ToString = "" Then
                                    objVal.Append("&nbsp;")
                                End If
                                HTMLWriter.WriteLine("     <Td >" & objVal.ToString & "</Td>")

                            Else

                                ' DBNull values print as empty text and become &nbsp;. The chosen
                                ' highlight then applies to every cell of the row.
                                objVal.Append(Replace(Replace(Replace(dataReader(Columnname1).ToString, "<", "&lt;"), ">", "&gt;"), vbNewLine, "<Br/>"))

                                If objVal.ToString = "" Then
                                    objVal.Append("&nbsp;")
                                End If

                                If ishighlight Then
                                    HTMLWriter.WriteLine("     <Td> <font color=red>" & objVal.ToString & "</font></Td>")

                                ElseIf isReadonlyHighlight Then
                                    HTMLWriter.WriteLine("     <Td> <font color=" & ForegroundBackColor & ">" & objVal.ToString & "</font></Td>")
                                ElseIf commentcolor Then
                                    HTMLWriter.WriteLine("     <Td style=background-color:" & BackReadonlyColor & ">" & objVal.ToString & "</Td>")

                                Else
                                    HTMLWriter.WriteLine("     <Td>" & objVal.ToString & "</Td>")
                                End If
                            End If

                        End If
                        objVal.Length = 0
                    Next
                    ' Comment cells follow the SQL version: highlighted rows get non-empty comment
                    ' text or no cell at all, and other rows get an empty cell.
                    If BoolAddedCommentsColumn Then
                        If ishighlight Then
                            StrHighlightcomments = GetHighlightcomments(isItemToHighlight, isPermissionToHighlight, isselectedaccountHighlight)
                            If Not String.IsNullOrEmpty(StrHighlightcomments) Then
                                HTMLWriter.WriteLine("     <Td> <font color=red>" & (StrHighlightcomments.ToString) & "</font></Td>")

                            End If

                        Else
                            HTMLWriter.WriteLine("     <Td> </Td>")
                        End If
                    End If
                    HTMLWriter.WriteLine("    </Tr>")

                    iCounter = iCounter + 1

                    ' Capped like the other reader method. The reader is left open at the row
                    ' after the last one written.
                    If IsEval Then
                        EvalCounter = EvalCounter + 1
                        If EvalCounter >= EVAL_RECORD_COUNT Then
                            EvalLimiter = True
                            Exit While
                        End If
                    Else
                        If LicenseType = "NFR License" Or LicenseType = "Consulting License" Then
                            If EVAL_RECORD_COUNT <> -1 Then
                                EvalCounter = EvalCounter + 1
                                If EvalCounter >= EVAL_RECORD_COUNT Then
                                    EvalLimiter = True
                                    Exit While
                                End If
                            End If
                        End If
                    End If
                    objVal.Length = 0
                End While
            End With
            HTMLWriter.Flush()
            HTMLWriter.Close()
        Catch
            WriteToLog(Err.Number, Err.Description, mModuleName, "AppendDataReaderforMDB")
            If HTMLWriter IsNot Nothing Then HTMLWriter.Close()
        End Try


    End Sub

#End Region


#Region "Compare AD Objects - Datareader for SQL"
    ''' <summary>
    ''' Writes an ACL comparison from a SQL reader. Only headers before columnName are shown.
    ''' columnName names a Yes/No column that is not displayed; its value drives black separator
    ''' rows and is passed to IsListContaningValueForBackColor when choosing the row background. The
    ''' reader must also contain a Folder Path column, read after every row, and every name in
    ''' Headers.
    ''' </summary>
    Sub AppendDatareaderforCompareACLUsingSQL(dataReader As System.Data.SqlClient.SqlDataReader, Headers As List(Of String), Optional IsHighlightNeeded As Boolean = False, Optional ItemstoHighlightwithColor As Dictionary(Of String, String) = Nothing, Optional Columnkey As String = "",
                               Optional ItemstoHiglight As List(Of String) = Nothing, Optional PermissionstoHighlight As List(Of String) = Nothing, Optional AccounttoHighlight As List(Of String) = Nothing, Optional IsCompareACLs As Boolean = False, Optional ItemstoHighlightwithBackColor As Dictionary(Of String, String) = Nothing, Optional columnName As String = "")


        Dim BoolAddedCommentsColumn As Boolean
        Dim iCounter As Long
        Dim HeaderName As String
        Dim objVal As New Text.StringBuilder
        Dim ishighlight As Boolean = False
        Dim ForeColor As String = ""
        Dim isItemToHighlight As Boolean = False
        Dim isPermissionToHighlight As Boolean = False
        Dim isselectedaccountHighlight As Boolean = False
        Dim GreenColor As Boolean = False
        Dim ExistingColor As Boolean = False
        Dim usercolor As Boolean = False
        Dim backcolor1 As String = ""
        Dim accessfolder As String = ""
        Dim acceptedValue As String = "No"
        Dim itemstoHighlightwithReadonlyAr As New List(Of String)
        Dim Colorbasedexisting As New List(Of String)

        Try


            HTMLWriter = New IO.StreamWriter(InputFileName, True)
            With HTMLWriter
                'Writes Report headers
                If IsReportInitialized = False Then
                    IsReportInitialized = True

                    For Each HeaderName In Headers

                        If Headers.Count >= 1 Then
                            ' The header row stops at columnName, so that name and every later one
                            ' in Headers are left out. With the default empty columnName, every
                            ' non-empty header is shown.
                            If String.Equals(HeaderName, columnName, StringComparison.InvariantCultureIgnoreCase) Then
                                Exit For
                            End If
                            HTMLWriter.WriteLine("     <Th>" + System.Net.WebUtility.HtmlEncode(HeaderName) + "</Th>")
                        End If
                    Next

                    'Writes additional columns if needed to the header
                    If IsHighlightNeeded And ItemstoHighlightwithColor Is Nothing Then
                        HTMLWriter.WriteLine("  <Th>Highlight Comments </Th>")
                        BoolAddedCommentsColumn = True
                    End If
                    HTMLWriter.WriteLine("    </Tr>")
                End If
                If IsHighlightNeeded And Not IsNothing(ItemstoHighlightwithColor) Then
                    For Each Objtext In ItemstoHighlightwithColor.Keys
                        itemstoHighlightwithReadonlyAr.Add(Objtext)
                    Next
                End If
                If IsHighlightNeeded And Not IsNothing(ItemstoHighlightwithBackColor) Then
                    For Each Objtext In ItemstoHighlightwithBackColor.Keys
                        Colorbasedexisting.Add(Objtext)
                    Next
                End If

                'Write report data

                While dataReader.Read

                    If Not DataAvailable Then
                        DataAvailable = True
                    End If

                    ' A black separator row is written each time the columnName value equals
                    ' acceptedValue, and acceptedValue then flips between No and Yes, marking each
                    ' switch of that value. Example: values No, No, Yes, Yes, No give separators
                    ' before rows 1, 3 and 5. A first row of Yes gets none until the first No. The
                    ' comparison is case-sensitive.
                    For Each RowColumn In Headers
                        If String.Equals(RowColumn, columnName, StringComparison.InvariantCultureIgnoreCase) Then
                            If String.Equals(dataReader(RowColumn).ToString, acceptedValue) Then
                                .WriteLine("    <Tr Class='Tr'>")
                                For Each BlankColumn In Headers
                                    If String.Equals(BlankColumn, columnName, StringComparison.InvariantCultureIgnoreCase) Then
                                        Exit For
                                    End If
                                    ' The separator has one black cell per displayed column and
                                    ' stops at columnName, like the header row.
                                    .WriteLine("     <Td Style=background-color:Black> </Td>")
                                Next
                                .WriteLine("    </Tr>")
                                If acceptedValue = "No" Then
                                    acceptedValue = "Yes"
                                ElseIf acceptedValue = "Yes" Then
                                    acceptedValue = "No"
                                End If
                            End If
                        End If
                    Next

                    .WriteLine("    <Tr Class='Tr'>")
                    ' usercolor is reset for each row. It records that a Folder Path or
                    ' Sub-Folders cell in this row was blanked.
                    usercolor = False

                    ' Chooses backcolor1 from the background keys. Only keys named Yes or No, in
                    ' any case, change it, and the last match over all columns wins. With no
                    ' match, the previous row's color stays; before the first match it is an empty
                    ' string.
                    For Each Columnname1 In Headers
                        If IsHighlightNeeded = True And Not IsNothing(ItemstoHighlightwithBackColor) Then
                            For Each Item In Colorbasedexisting

                                If IsListContaningValueForBackColor(dataReader(Columnname1).ToString, Item, Columnname1, columnName, ExistingColor) Then
                                    If String.Equals("Yes", Item, StringComparison.InvariantCultureIgnoreCase) Then
                                        backcolor1 = ItemstoHighlightwithBackColor(Item)
                                    ElseIf String.Equals("No", Item, StringComparison.InvariantCultureIgnoreCase) Then
                                        backcolor1 = ItemstoHighlightwithBackColor(Item)
                                    End If
                                End If
                            Next
                        End If
                    Next

                    ' Row-level foreground decision as in AppendDatareaderforSQL, but without the
                    ' Modified color cycle: every matching key uses its own dictionary color.
                    For Each Columnname1 In Headers
                        ishighlight = False
                        GreenColor = False

                        If IsHighlightNeeded = True And Not IsNothing(ItemstoHighlightwithColor) Then
                            For Each Item In itemstoHighlightwithReadonlyAr

                                If IsListContaningValue(dataReader(Columnname1).ToString, Item, Columnname1, Columnkey, ExistingColor) Then

                                    GreenColor = True
                                    If [String].Equals("Modified", Item, StringComparison.InvariantCultureIgnoreCase) Then
                                        ForeColor = ItemstoHighlightwithColor(Item)
                                    Else
                                        ForeColor = ItemstoHighlightwithColor(Item)
                                    End If

                                    Exit For
                                End If

                            Next
                            If GreenColor Then
                                Exit For
                            End If
                        Else
                            If IsHighlightNeeded AndAlso (IsListContaningItem(dataReader(Columnname1).ToString, ItemstoHiglight, Columnname1, isItemToHighlight) Or IsListContaningPermissioons(dataReader(Columnname1).ToString, PermissionstoHighlight, Columnname1, isPermissionToHighlight) Or IsListContaningselectedAccounts(dataReader(Columnname1).ToString, AccounttoHighlight, Columnname1, isselectedaccountHighlight)) Then
                                ishighlight = True

                                Exit For
                            End If


                        End If
                    Next

                    ' Data cells stop at columnName, matching the header row, so the Yes/No column
                    ' and anything after it never appear.
                    For Each Columnname1 In Headers
                        If String.Equals(Columnname1, columnName, StringComparison.InvariantCultureIgnoreCase) Then
                            Exit For
                        End If
                        If Headers.Count >= 1 Then
                            If IsDBNull(dataReader(Columnname1).ToString) = True Then
                                objVal.Append(Replace(Replace(Replace("", "<", "&lt;"), ">", "&gt;"), vbNewLine, "<Br/>"))
                                If objVal.ToString = "" Then
                                    objVal.Append("&nbsp;")
                                End If
                                .WriteLine("     <Td >" & objVal.ToString & "</Td>")

                            Else

                                objVal.Append(Replace(Replace(Replace(dataReader(Columnname1).ToString, "<", "&lt;"), ">", "&gt;"), vbNewLine, "<Br/>"))

                                If objVal.ToString = "" Then
                                    objVal.Append("&nbsp;")
                                End If

                                ' The red list highlight wins. Otherwise every cell, highlighted
                                ' or not, carries the backcolor1 background chosen above.
                                If ishighlight Then
                                    .WriteLine("     <Td> <font color=red>" & objVal.ToString & "</font></Td>")

                                ElseIf GreenColor Then
                                    ' Repeated folder paths are blanked. accessfolder holds the
                                    ' previous row's Folder Path, and when this cell's text equals
                                    ' it (ignoring case) an empty cell is written and usercolor is
                                    ' set. Later Folder Path or Sub-Folders cells in the row are
                                    ' then blank too. Example: two consecutive rows with the same
                                    ' Folder Path X show X only on the first.
                                    If (String.Equals("Folder Path", Columnname1, StringComparison.InvariantCultureIgnoreCase) Or String.Equals("Sub-Folders", Columnname1, StringComparison.InvariantCultureIgnoreCase)) Then

                                        If [String].Equals(accessfolder, objVal.ToString, StringComparison.InvariantCultureIgnoreCase) Then
                                            .WriteLine("     <Td style=background-color:" & backcolor1 & "> </font></Td>")
                                            usercolor = True

                                        ElseIf usercolor = True Then
                                            .WriteLine("     <Td style=background-color:" & backcolor1 & "> </font></Td>")
                                        Else
                                            .WriteLine("     <Td style=background-color:" & backcolor1 & ">" & objVal.ToString & "</font></Td>")

                                        End If

                                    Else
                                        ' Non-folder cells of a foreground-highlighted row combine
                                        ' the background with the dictionary's foreground color.
                                        .WriteLine("     <Td style=background-color:" & backcolor1 & "> <font color=" & ForeColor & ">" & objVal.ToString & "</font></Td>")
                                    End If


                                Else
                                    If (String.Equals("Folder Path", Columnname1, StringComparison.InvariantCultureIgnoreCase) Or String.Equals("Sub-Folders", Columnname1, StringComparison.InvariantCultureIgnoreCase)) Then
                                        If [String].Equals(accessfolder, objVal.ToString, StringComparison.InvariantCultureIgnoreCase) Then
                                            .WriteLine("     <Td style=background-color:" & backcolor1 & "> </Td>")
                                            usercolor = True
                                        ElseIf usercolor = True Then
                                            .WriteLine("     <Td style=background-color:" & backcolor1 & "> </Td>")
                                        Else
                                            .WriteLine("     <Td style=background-color:" & backcolor1 & ">" & objVal.ToString & "</Td>")
                                        End If

                                    Else
                                        .WriteLine("     <Td style=background-color:" & backcolor1 & ">" & objVal.ToString & "</Td>")
                                    End If
                                End If
                            End If
                        End If
                        objVal.Length = 0
                    Next

                    ' GetHighlightcomments is written without an emptiness check, so a highlighted
                    ' row always gets its comment cell here.
                    If BoolAddedCommentsColumn Then
                        If ishighlight Then
                            .WriteLine("     <Td> <font color=red>" & GetHighlightcomments(isItemToHighlight, isPermissionToHighlight, isselectedaccountHighlight) & "</font></Td>")
                        Else
                            .WriteLine("     <Td> </Td>")
                        End If
                    End If
                    .WriteLine("    </Tr>")
                    iCounter = iCounter + 1
                    ' Capped like the other reader methods. An Exit While skips the accessfolder
                    ' update below, which does not matter because no row follows.
                    If IsEval Then
                        EvalCounter = EvalCounter + 1

                        If EvalCounter >= EVAL_RECORD_COUNT Then
                            EvalLimiter = True
                            Exit While
                        End If
                    Else
                        If LicenseType = "NFR License" Or LicenseType = "Consulting License" Then
                            If EVAL_RECORD_COUNT <> -1 Then
                                EvalCounter = EvalCounter + 1

                                If EvalCounter >= EVAL_RECORD_COUNT Then
                                    EvalLimiter = True
                                    Exit While

                                End If
                            End If
                        End If
                    End If
                    objVal.Length = 0
                    ' Remembered after the row is written so the next row can blank a repeated
                    ' path. This read needs a Folder Path column in the reader even when that name
                    ' is not in Headers.
                    accessfolder = dataReader("Folder Path").ToString
                End While

            End With
            HTMLWriter.Flush()
            HTMLWriter.Close()
        Catch
            WriteToLog(Err.Number, Err.Description, mModuleName, "AppendDataReaderComparisonforSQL")
            If HTMLWriter IsNot Nothing Then HTMLWriter.Close()
        End Try


    End Sub

#End Region

#Region "Compare AD Objects -Datareader for MDB"

    ''' <summary>
    ''' Same behavior as AppendDatareaderforCompareACLUsingSQL for an OleDb reader. ColumnName plays
    ''' the role that columnName plays there.
    ''' </summary>
    Sub AppendDatareaderforCompareACLUsingMDB(dataReader As System.Data.OleDb.OleDbDataReader, Headers As List(Of String), Optional IsHighlightNeeded As Boolean = False, Optional ItemstoHighlightwithColor As Dictionary(Of String, String) = Nothing, Optional Columnkey As String = "",
                               Optional ItemstoHiglight As List(Of String) = Nothing, Optional PermissionstoHighlight As List(Of String) = Nothing, Optional AccounttoHighlight As List(Of String) = Nothing, Optional IsCompareACLs As Boolean = False, Optional ItemstoHighlightwithBackColor As Dictionary(Of String, String) = Nothing, Optional ColumnName As String = "")

        Dim BoolAddedCommentsColumn As Boolean
        Dim iCounter As Long
        Dim HeaderName As String
        Dim objVal As New Text.StringBuilder
        Dim ishighlight As Boolean = False
        Dim ForeColor As String = ""
        Dim isItemToHighlight As Boolean = False
        Dim isPermissionToHighlight As Boolean = False
        Dim isselectedaccountHighlight As Boolean = False
        Dim GreenColor As Boolean = False
        Dim ExistingColor As Boolean = False
        Dim usercolor As Boolean = False
        Dim backColor1 As String = ""
        Dim accessfolder As String = ""
        Dim acceptedValue As String = "No"
        Dim itemstoHighlightwithReadonlyAr As New List(Of String)
        Dim Colorbasedexisting As New List(Of String)

        Try


            HTMLWriter = New IO.StreamWriter(InputFileName, True)
            With HTMLWriter
                'Writes Report headers
                If IsReportInitialized = False Then
                    IsReportInitialized = True

                    For Each HeaderName In Headers

                        If Headers.Count >= 1 Then
                            ' The header stops at ColumnName, so it and all later names are
                            ' hidden, as in the SQL version.
                            If String.Equals(HeaderName, ColumnName, StringComparison.InvariantCultureIgnoreCase) Then
                                Exit For
                            End If
                            HTMLWriter.WriteLine("     <Th>" + System.Net.WebUtility.HtmlEncode(HeaderName) + "</Th>")
                        End If
                    Next

                    'Writes additional columns if needed to the header
                    If IsHighlightNeeded And ItemstoHighlightwithColor Is Nothing Then
                        HTMLWriter.WriteLine("  <Th>Highlight Comments </Th>")
                        BoolAddedCommentsColumn = True
                    End If
                    HTMLWriter.WriteLine("    </Tr>")
                End If
                If IsHighlightNeeded And Not IsNothing(ItemstoHighlightwithColor) Then
                    For Each Objtext In ItemstoHighlightwithColor.Keys
                        itemstoHighlightwithReadonlyAr.Add(Objtext)
                    Next
                End If
                If IsHighlightNeeded And Not IsNothing(ItemstoHighlightwithBackColor) Then
                    For Each Objtext In ItemstoHighlightwithBackColor.Keys
                        Colorbasedexisting.Add(Objtext)
                    Next
                End If

                'Write report data

                While dataReader.Read

                    If Not DataAvailable Then
                        DataAvailable = True
                    End If

                    ' Separator rows mark each switch of the ColumnName value between No and Yes,
                    ' starting with the first No, compared case-sensitively.
                    For Each RowColumn In Headers
                        If String.Equals(RowColumn, ColumnName, StringComparison.InvariantCultureIgnoreCase) Then
                            If String.Equals(dataReader(RowColumn).ToString, acceptedValue) Then
                                .WriteLine("    <Tr Class='Tr'>")
                                For Each BlankColumn In Headers
                                    If String.Equals(BlankColumn, ColumnName, StringComparison.InvariantCultureIgnoreCase) Then
                                        Exit For
                                    End If
                                    .WriteLine("     <Td Style=background-color:Black> </Td>")
                                Next
                                .WriteLine("    </Tr>")
                                If acceptedValue = "No" Then
                                    acceptedValue = "Yes"
                                ElseIf acceptedValue = "Yes" Then
                                    acceptedValue = "No"
                                End If
                            End If
                        End If
                    Next

                    .WriteLine("    <Tr Class='Tr'>")
                    usercolor = False

                    ' backColor1 is taken from the last Yes or No background key that matches, and
                    ' it carries over from the previous row when none matches.
                    For Each Columnname1 In Headers
                        If IsHighlightNeeded = True And Not IsNothing(ItemstoHighlightwithBackColor) Then
                            For Each Item In Colorbasedexisting

                                If IsListContaningValueForBackColor(dataReader(Columnname1).ToString, Item, Columnname1, ColumnName, ExistingColor) Then
                                    If String.Equals("Yes", Item, StringComparison.InvariantCultureIgnoreCase) Then
                                        backColor1 = ItemstoHighlightwithBackColor(Item)
                                    ElseIf String.Equals("No", Item, StringComparison.InvariantCultureIgnoreCase) Then
                                        backColor1 = ItemstoHighlightwithBackColor(Item)
                                    End If
                                End If
                            Next
                        End If
                    Next

                    ' The foreground highlight is decided by the first matching column, and each
                    ' key uses its own dictionary color.
                    For Each Columnname1 In Headers
                        ishighlight = False
                        GreenColor = False

                        If IsHighlightNeeded = True And Not IsNothing(ItemstoHighlightwithColor) Then
                            For Each Item In itemstoHighlightwithReadonlyAr

                                If IsListContaningValue(dataReader(Columnname1).ToString, Item, Columnname1, Columnkey, ExistingColor) Then

                                    GreenColor = True
                                    If [String].Equals("Modified", Item, StringComparison.InvariantCultureIgnoreCase) Then
                                        ForeColor = ItemstoHighlightwithColor(Item)
                                    Else
                                        ForeColor = ItemstoHighlightwithColor(Item)
                                    End If

                                    Exit For
                                End If

                            Next
                            If GreenColor Then
                                Exit For
                            End If
                        Else
                            If IsHighlightNeeded AndAlso (IsListContaningItem(dataReader(Columnname1).ToString, ItemstoHiglight, Columnname1, isItemToHighlight) Or IsListContaningPermissioons(dataReader(Columnname1).ToString, PermissionstoHighlight, Columnname1, isPermissionToHighlight) Or IsListContaningselectedAccounts(dataReader(Columnname1).ToString, AccounttoHighlight, Columnname1, isselectedaccountHighlight)) Then
                                ishighlight = True

                                Exit For
                            End If


                        End If
                    Next

                    ' Data cells stop at ColumnName, so the hidden Yes/No column and any later
                    ' columns are not written.
                    For Each Columnname1 In Headers
                        If String.Equals(Columnname1, ColumnName, StringComparison.InvariantCultureIgnoreCase) Then
                            Exit For
                        End If
                        If Headers.Count >= 1 Then
                            If IsDBNull(dataReader(Columnname1).ToString) = True Then
                                objVal.Append(Replace(Replace(Replace("", "<", "&lt;"), ">", "&gt;"), vbNewLine, "<Br/>"))
                                If objVal.ToString = "" Then
                                    objVal.Append("&nbsp;")
                                End If
                                .WriteLine("     <Td >" & objVal.ToString & "</Td>")

                            Else

                                objVal.Append(Replace(Replace(Replace(dataReader(Columnname1).ToString, "<", "&lt;"), ">", "&gt;"), vbNewLine, "<Br/>"))

                                If objVal.ToString = "" Then
                                    objVal.Append("&nbsp;")
                                End If

                                If ishighlight Then
                                    .WriteLine("     <Td> <font color=red>" & objVal.ToString & "</font></Td>")

                                ElseIf GreenColor Then
                                    ' Folder Path and Sub-Folders cells repeating the previous
                                    ' row's path are written empty, and usercolor keeps the rest
                                    ' of the row's folder cells empty too.
                                    If (String.Equals("Folder Path", Columnname1, StringComparison.InvariantCultureIgnoreCase) Or String.Equals("Sub-Folders", Columnname1, StringComparison.InvariantCultureIgnoreCase)) Then

                                        If [String].Equals(accessfolder, objVal.ToString, StringComparison.InvariantCultureIgnoreCase) Then
                                            .WriteLine("     <Td style=background-color:" & backColor1 & "> </font></Td>")
                                            usercolor = True

                                        ElseIf usercolor = True Then
                                            .WriteLine("     <Td style=background-color:" & backColor1 & ">  </font></Td>")
                                        Else
                                            .WriteLine("     <Td style=background-color:" & backColor1 & ">" & objVal.ToString & "</font></Td>")

                                        End If

                                    Else
                                        .WriteLine("     <Td style=background-color:" & backColor1 & "> <font color=" & ForeColor & ">" & objVal.ToString & "</font></Td>")
                                    End If


                                Else
                                    If (String.Equals("Folder Path", Columnname1, StringComparison.InvariantCultureIgnoreCase) Or String.Equals("Sub-Folders", Columnname1, StringComparison.InvariantCultureIgnoreCase)) Then
                                        If [String].Equals(accessfolder, objVal.ToString, StringComparison.InvariantCultureIgnoreCase) Then
                                            .WriteLine("     <Td style=background-color:" & backColor1 & "> </Td>")
                                            usercolor = True
                                        ElseIf usercolor = True Then
                                            .WriteLine("     <Td style=background-color:" & backColor1 & "> </Td>")
                                        Else
                                            .WriteLine("     <Td style=background-color:" & backColor1 & ">" & objVal.ToString & "</Td>")
                                        End If

                                    Else
                                        .WriteLine("     <Td style=background-color:" & backColor1 & ">" & objVal.ToString & "</Td>")
                                    End If
                                End If
                            End If
                        End If
                        objVal.Length = 0
                    Next

                    ' A highlighted row always gets a comment cell here, and other rows get an
                    ' empty one.
                    If BoolAddedCommentsColumn Then
                        If ishighlight Then
                            .WriteLine("     <Td> <font color=red>" & GetHighlightcomments(isItemToHighlight, isPermissionToHighlight, isselectedaccountHighlight) & "</font></Td>")
                        Else
                            .WriteLine("     <Td> </Td>")
                        End If
                    End If
                    .WriteLine("    </Tr>")
                    iCounter = iCounter + 1
                    ' The row is written before it is counted, so the row that reaches
                    ' EVAL_RECORD_COUNT is included before Exit While.
                    If IsEval Then
                        EvalCounter = EvalCounter + 1

                        If EvalCounter >= EVAL_RECORD_COUNT Then
                            EvalLimiter = True
                            Exit While
                        End If
                    Else
                        If LicenseType = "NFR License" Or LicenseType = "Consulting License" Then
                            If EVAL_RECORD_COUNT <> -1 Then
                                EvalCounter = EvalCounter + 1

                                If EvalCounter >= EVAL_RECORD_COUNT Then
                                    EvalLimiter = True
                                    Exit While

                                End If
                            End If
                        End If
                    End If
                    objVal.Length = 0
                    ' Stores this row's Folder Path for the repeat check on the next row; the
                    ' reader must expose a column with that exact name.
                    accessfolder = dataReader("Folder Path").ToString
                End While

            End With
            HTMLWriter.Flush()
            HTMLWriter.Close()
        Catch
            WriteToLog(Err.Number, Err.Description, mModuleName, "AppendDataReaderComparisonforMDB")
            If HTMLWriter IsNot Nothing Then HTMLWriter.Close()
        End Try


    End Sub

#End Region
End Class
