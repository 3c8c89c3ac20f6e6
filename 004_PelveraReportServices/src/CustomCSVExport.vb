Imports System.IO
Imports System.Text
Imports System.Windows.Forms

''' <summary>
''' One instance describes one output file: IsReportInitialized, DataAvailable and EvalLimiter are
''' set during a run and no member here clears them, so reusing an instance for a second file would
''' write no column header row and could skip rows.
''' </summary>
Public Class CustomCSVExport
    ''' <summary>
    ''' Source label handed to WriteToLog by every Catch in this class, together with the Err
    ''' number, the Err description and a method label.
    ''' </summary>
    Dim lsMessage As String = "Pelvera.ReportServices - CustomCSVExport"

    Public Property ReportName As String
    ''' <summary>
    ''' Productname and ProductVersion form the first line StartReportProcessing writes, as the
    ''' name, a space, the letter v and the version; for example Tool and 3.2 give Tool v3.2.
    ''' </summary>
    Public Property Productname As String
    Public Property ProductVersion As String
    ''' <summary>
    ''' Output path, not an input: StartReportProcessing opens it to overwrite and every other
    ''' writing method opens it to append.
    ''' </summary>
    Public Property InputFileName As String
    ''' <summary>
    ''' Filled through AddReportHeader, which stores both key and value already wrapped in double
    ''' quotes; StartReportProcessing writes each entry as one key,value line.
    ''' </summary>
    Public Property ReportHeaders As New Dictionary(Of String, String)
    ''' <summary>
    ''' Defaults to True, so unless the caller clears it every append counts written rows in
    ''' EvalCounter and stops once EVAL_RECORD_COUNT is reached.
    ''' </summary>
    Public Property IsEval As Boolean = True

    ''' <summary>
    ''' Set as soon as any append reaches a data row and never cleared; EndReportProcessing uses it
    ''' to decide whether to write the No data is available line.
    ''' </summary>
    Private Property DataAvailable As Boolean
    ''' <summary>
    ''' Latched by the first append call, which writes the column header row; later appends on the
    ''' same instance add rows only, whatever columns they carry.
    ''' </summary>
    Private Property IsReportInitialized As Boolean
    Private Property IsRecordSetAdded As Boolean
    ''' <summary>
    ''' Reassigned to a fresh writer by each writing method and closed before that method returns,
    ''' after a Flush on success and in the Catch on failure, so no stream is held open between
    ''' calls.
    ''' </summary>
    Private Property CSVWriter As StreamWriter
    ''' <summary>
    ''' Set once the evaluation row cap is hit. The DataTable, grid and user-report appends test it
    ''' before each row and skip every row while it is True, including rows passed in later calls on
    ''' this instance.
    ''' </summary>
    Private Property EvalLimiter As Boolean = False

    ''' <summary>
    ''' Stores HeaderName and HeaderValue each wrapped in double quotes, so Owner and Admins are
    ''' kept as "Owner" and "Admins" with the quote characters included. A repeated HeaderName makes
    ''' Dictionary.Add throw; the error is logged and the first value stays. A Nothing name or value
    ''' fails at ToString inside DblQuotes and is logged the same way. Only headers added before
    ''' StartReportProcessing runs reach the file.
    ''' </summary>
    Public Sub AddReportHeader(ByVal HeaderName As String, ByVal HeaderValue As String)

        Try

            ReportHeaders.Add(DblQuotes(HeaderName), DblQuotes(HeaderValue))

        Catch ex As Exception

            ' Nothing is rethrown, so the caller gets no signal that a header was rejected.
            Call WriteToLog(Err.Number, Err.Description, lsMessage, "AddReportHeader")

        End Try

    End Sub

    ''' <summary>
    ''' Wraps the text in single quotes after doubling every single quote inside it: it's becomes
    ''' 'it''s', and an empty value becomes ''. A Nothing argument throws at ToString.
    ''' </summary>
    Public Function Quotes(ByVal data As Object) As String
        Return "'" & Replace(data.ToString, "'", "''") & "'"
    End Function

    ''' <summary>
    ''' Adds an opening and a closing double quote and escapes nothing, so data cells have their
    ''' inner quotes doubled before this call: 5" is doubled to 5"" and then written as "5""", which
    ''' a CSV reader turns back into 5".
    ''' </summary>
    Public Function DblQuotes(ByVal data As Object) As String
        Return """" & data.ToString & """"
    End Function

    ''' <summary>
    ''' Concatenating empty strings on both sides leaves data.ToString unchanged, so
    ''' StartReportProcessing writes header text and the date exactly as ToString returns them; the
    ''' ReportHeaders entries still carry the double quotes AddReportHeader gave them.
    ''' </summary>
    Public Function HeaderQuotes(ByVal data As Object) As String
        Return "" & data.ToString & ""
    End Function

    ''' <summary>
    ''' Copies every remaining row of a SQL Server reader into the file, one CSV line per row,
    ''' taking only the columns named in Headers, in that order, and reading each by name. With
    ''' IsHighlightNeeded set, a row in which any column satisfies one of the three list helpers
    ''' gets a marker on its first cell and a trailing Highlight Comments field. The reader is
    ''' consumed to its end or to the evaluation cap and is not closed here.
    ''' </summary>
    Public Sub AppendDatareaderforSQL(ByVal dataReader As SqlClient.SqlDataReader, ByVal Headers As List(Of String), Optional ByVal IsHighlightNeeded As Boolean = False, Optional ByVal ItemstoHighlightwithColor As Dictionary(Of String, String) = Nothing, Optional ByVal Columnkey As String = "", Optional ByVal ItemstoHiglight As List(Of String) = Nothing, Optional ByVal PermissionstoHighlight As List(Of String) = Nothing, Optional ByVal AccounttoHighlight As List(Of String) = Nothing, Optional ByVal ItemstoHighlightwithBackColor As Dictionary(Of String, String) = Nothing)
        Dim lngCount As Long
        Dim sb As New StringBuilder
        Dim HighlightComments As String
        ' The three found flags are declared once per call and not reset between rows in this
        ' method; they go to the list helpers and to GetHighlightcomments, so whatever value they
        ' hold carries from one row to the next.
        Dim Iscolumnsfound As Boolean = False
        Dim IsPermissionsfound As Boolean = False
        Dim IsAccountfound As Boolean = False
        HighlightComments = String.Empty
        ' Set for the current row when any one of the three highlight helpers matches any column,
        ' not only the permissions helper.
        Dim IsRowHasPermissions As Boolean = False
        Dim IsUserHasPermissions As Boolean = False
        ' Acts as a once-per-row latch: it turns True as soon as the first cell of a matched row
        ' has received its marker, so every later cell of that row is written without one.
        Dim IsRowHasAccounts As Boolean = False
        Dim IsUserHasAccounts As Boolean = False

        Try

            ' create a stream for output file
            CSVWriter = New StreamWriter(InputFileName, True)
            ' The writer opens in append mode, so rows land after whatever StartReportProcessing
            ' and earlier appends wrote; with no existing file it is created and holds no report
            ' header block.
            With CSVWriter

                ' write column headers
                If IsReportInitialized = False Then

                    ' mark header as written on the report
                    IsReportInitialized = True

                    ' add the header values to CSV StringBuilder
                    Dim colBuffer As New StringBuilder

                    ' Column names are written only by the first append on this instance, in
                    ' Headers order and each quoted: Headers Name and Path give "Name","Path" once
                    ' the trailing comma is trimmed. With an empty Headers list and no highlight
                    ' column an empty line is written.
                    For Each contentVal As String In Headers
                        colBuffer.Append(DblQuotes(contentVal)).Append(",")
                    Next
                    ' The header gains a Highlight Comments column whenever ItemstoHiglight is
                    ' supplied, but the data field is appended only to rows that matched and got a
                    ' non-empty comment, so other rows carry one field fewer than the header.
                    If IsHighlightNeeded AndAlso ItemstoHiglight IsNot Nothing Then
                        colBuffer.Append(DblQuotes("Highlight Comments")).Append(",")
                    End If
                    ' trim the trailing comma
                    If colBuffer.ToString.EndsWith(",") Then colBuffer.Remove(colBuffer.Length - 1, 1)
                    .WriteLine(colBuffer.ToString)

                End If

                ' keep outputting until the report set is empty
                Do While dataReader.Read

                    ' mark data as available
                    If DataAvailable = False Then DataAvailable = True
                    ' Both flags are reset at the top of every column pass, so once the loop ends
                    ' IsRowHasPermissions is True only when it left through Exit For on a match;
                    ' if no column matched, the final reset leaves it False. The scan stops at the
                    ' first matching column.
                    For Each column As String In Headers
                        IsRowHasPermissions = False
                        IsRowHasAccounts = False
                        ' AndAlso skips all three helpers when IsHighlightNeeded is False, but the
                        ' VB Or operators do not short-circuit, so with highlighting on every
                        ' helper is called for each column scanned, even when an earlier one has
                        ' already returned True.
                        If IsHighlightNeeded AndAlso (IsListContaningItem(dataReader(column).ToString, ItemstoHiglight, column, Iscolumnsfound) Or IsListContaningPermissioons(dataReader(column).ToString, PermissionstoHighlight, column, IsPermissionsfound) Or IsListContaningselectedAccounts(dataReader(column).ToString, AccounttoHighlight, column, IsAccountfound)) Then
                            IsRowHasPermissions = True
                            Exit For
                        End If
                    Next

                    ' Cells are assembled in Headers order. A name the reader does not have makes
                    ' dataReader(Header) throw, which ends the method through the Catch with
                    ' earlier rows kept in the file; a DBNull cell turns into an empty string and
                    ' is written as an empty quoted field.
                    For Each Header As String In Headers
                        If Headers.Count >= 1 Then
                            Dim strBuffer As String = String.Empty

                            ' Only the two-character CRLF sequence becomes a space, so a cell
                            ' holding A, CRLF, B is written as "A B"; a lone LF or CR stays inside
                            ' the quoted field.
                            If dataReader(Header).ToString.Contains(vbCrLf) Then
                                '' handle newline characters in table's
                                strBuffer = dataReader(Header).ToString.Replace(vbCrLf, " ")
                                ' Splitting on the quote character and rejoining with a doubled
                                ' quote escapes each one: a"b"c splits into a, b and c and comes
                                ' back as a""b""c. A value ending in a quote yields an empty last
                                ' part, so that quote is doubled too.
                                If strBuffer.Contains("""") Then
                                    ' handle quote characters in report data
                                    Dim Splitarray() As String = strBuffer.Split(""""c)
                                    strBuffer = ""
                                    Dim IsFirstPart As Boolean = True
                                    For Each strValue As String In Splitarray
                                        ' The pair goes in front of every part except the first,
                                        ' so n quotes in the value produce exactly n pairs, with
                                        ' nothing added at either end.
                                        If Not IsFirstPart Then strBuffer = strBuffer & """"""
                                        strBuffer = strBuffer & strValue
                                        IsFirstPart = False
                                    Next

                                End If

                                ' handle single quotes inside a data cell
                                ' as CSV is discarding Start Single quote from cell
                                If IsRowHasPermissions Then
                                    ' The row marker lands only on the first cell written. In this
                                    ' CRLF branch a False Iscolumnsfound keeps the cell text after
                                    ' the ***Highlighted prefix, while a True one replaces the
                                    ' whole text with ***ERROR.
                                    If Not IsRowHasAccounts Then
                                        If Not Iscolumnsfound Then
                                            strBuffer = "***Highlighted " & strBuffer
                                        Else
                                            strBuffer = "***ERROR "
                                        End If

                                        IsRowHasAccounts = True
                                    End If
                                End If
                                ' Every field is quoted, so commas inside the value need no
                                ' further escaping.
                                sb.Append(DblQuotes(strBuffer)).Append(",")


                            Else
                                'handle multi lines in a same cell
                                strBuffer = dataReader(Header).ToString


                                ' Cells without CRLF get the same quote doubling; for instance 12"
                                ' pipe becomes 12"" pipe before DblQuotes adds the outer quotes.
                                If strBuffer.Contains("""") Then
                                    ' handle quote characters in report data
                                    Dim Splitarray() As String = strBuffer.Split(""""c)
                                    strBuffer = ""
                                    Dim IsFirstPart As Boolean = True
                                    For Each strValue As String In Splitarray
                                        If Not IsFirstPart Then strBuffer = strBuffer & """"""
                                        strBuffer = strBuffer & strValue
                                        IsFirstPart = False
                                    Next
                                End If
                                ' Here the marker is always ***SELECTED, whatever Iscolumnsfound
                                ' holds, so which marker a matched row shows depends on whether
                                ' its first cell contained a CRLF.
                                If IsRowHasPermissions Then
                                    If Not IsRowHasAccounts Then

                                        strBuffer = "***SELECTED " & strBuffer

                                        IsRowHasAccounts = True
                                    End If
                                End If
                                sb.Append(DblQuotes(strBuffer)).Append(",")



                            End If
                        End If
                    Next

                    ' The comment text comes from GetHighlightcomments, given the three found
                    ' flags; an empty or Nothing result adds no field to the row.
                    If IsRowHasPermissions Then
                        HighlightComments = GetHighlightcomments(Iscolumnsfound, IsPermissionsfound, IsAccountfound)
                        If Not String.IsNullOrEmpty(HighlightComments) Then
                            sb.Append(DblQuotes(HighlightComments)).Append(",")
                        End If
                    End If


                    ' trim trailing commas
                    If sb.ToString.EndsWith(",") Then sb.Remove(sb.Length - 1, 1)

                    ' write the row out to the CSV output file
                    .WriteLine(sb.ToString)


                    ' UPDATE THE EVAL TRACKER
                    If IsEval Then
                        ' EvalCounter and EVAL_RECORD_COUNT are not members of this class. The row
                        ' is counted after it has been written, so the row that reaches the cap is
                        ' still in the file: with a cap of 100 and EvalCounter at 98 on entry, two
                        ' rows are written before the loop exits.
                        EvalCounter += 1
                        If EvalCounter >= EVAL_RECORD_COUNT Then
                            ' The DataTable, grid and user-report appends test this flag before
                            ' each row; the reader-based appends do not.
                            EvalLimiter = True
                            ' Leaving the loop here skips the lngCount update and the sb reset;
                            ' the Flush and Close follow directly.
                            Exit Do
                        End If

                    ElseIf (LicenseType = "NFR License" Or LicenseType = "Consulting License") Then
                        ' With IsEval False only the two license strings compared above are
                        ' counted, and an EVAL_RECORD_COUNT of -1 turns even that off; any other
                        ' LicenseType writes every row.
                        If Not EVAL_RECORD_COUNT = -1 Then
                            EvalCounter += 1
                            If EvalCounter >= EVAL_RECORD_COUNT Then
                                EvalLimiter = True
                                Exit Do
                            End If

                        End If


                    End If
                    lngCount += 1

                    ' Setting Length to 0 empties the builder so the next row starts clean while
                    ' its buffer is reused.
                    sb.Length = 0

                Loop

                ' close the output file
                .Flush()
                ' Close also releases the file, so the next method that opens InputFileName is not
                ' blocked by this writer.
                .Close()

            End With
        Catch ex As Exception

            ' Errors are logged and swallowed; rows written before the failure stay in the file,
            ' and IsReportInitialized and DataAvailable keep whatever values they reached.
            Call WriteToLog(Err.Number, Err.Description, lsMessage, "AppendDataReaderforSQL")
            ' Releases the file after a failure partway through; a StreamWriter that is already
            ' closed ignores a second Close.
            If CSVWriter IsNot Nothing Then CSVWriter.Close()

        End Try

    End Sub


    ''' <summary>
    ''' Same procedure as AppendDatareaderforSQL, fed by an OleDbDataReader: header row on the first
    ''' append only, highlight marker on the first cell of matched rows, quote doubling, CRLF
    ''' replacement and the evaluation cap all behave identically.
    ''' </summary>
    Public Sub AppendDatareaderforMDB(ByVal dataReader As OleDb.OleDbDataReader, ByVal Headers As List(Of String), Optional ByVal IsHighlightNeeded As Boolean = False, Optional ByVal ItemstoHighlightwithColor As Dictionary(Of String, String) = Nothing, Optional ByVal Columnkey As String = "", Optional ByVal ItemstoHiglight As List(Of String) = Nothing, Optional ByVal PermissionstoHighlight As List(Of String) = Nothing, Optional ByVal AccounttoHighlight As List(Of String) = Nothing, Optional ByVal ItemstoHighlightWithBackColor As Dictionary(Of String, String) = Nothing)
        Dim lngCount As Long
        Dim sb As New StringBuilder
        Dim HighlightComments As String
        Dim Iscolumnsfound As Boolean = False
        Dim IsPermissionsfound As Boolean = False
        Dim IsAccountfound As Boolean = False
        HighlightComments = String.Empty
        Dim IsRowHasPermissions As Boolean = False
        Dim IsUserHasPermissions As Boolean = False
        Dim IsRowHasAccounts As Boolean = False
        Dim IsUserHasAccounts As Boolean = False

        Try

            ' create a stream for output file
            CSVWriter = New StreamWriter(InputFileName, True)
            ' Opened for appending like the other writers, after any earlier call has closed the
            ' file.
            With CSVWriter

                ' write column headers
                If IsReportInitialized = False Then

                    ' mark header as written on the report
                    IsReportInitialized = True

                    ' add the header values to CSV StringBuilder
                    Dim colBuffer As New StringBuilder

                    ' Same header rule as the SQL variant; a Headers list passed to a later call
                    ' is used only to pick data columns, never written as names.
                    For Each contentVal As String In Headers
                        colBuffer.Append(DblQuotes(contentVal)).Append(",")
                    Next
                    If IsHighlightNeeded AndAlso ItemstoHiglight IsNot Nothing Then
                        colBuffer.Append(DblQuotes("Highlight Comments")).Append(",")
                    End If
                    ' trim the trailing comma
                    If colBuffer.ToString.EndsWith(",") Then colBuffer.Remove(colBuffer.Length - 1, 1)
                    .WriteLine(colBuffer.ToString)

                End If

                ' keep outputting until the report set is empty
                Do While dataReader.Read

                    ' mark data as available
                    If DataAvailable = False Then DataAvailable = True
                    ' Scanning stops at the first column that matches, and the per-column reset
                    ' means a row with no match ends with IsRowHasPermissions False.
                    For Each column As String In Headers
                        IsRowHasPermissions = False
                        IsRowHasAccounts = False
                        If IsHighlightNeeded AndAlso (IsListContaningItem(dataReader(column).ToString, ItemstoHiglight, column, Iscolumnsfound) Or IsListContaningPermissioons(dataReader(column).ToString, PermissionstoHighlight, column, IsPermissionsfound) Or IsListContaningselectedAccounts(dataReader(column).ToString, AccounttoHighlight, column, IsAccountfound)) Then
                            IsRowHasPermissions = True
                            Exit For
                        End If
                    Next

                    For Each Header As String In Headers
                        If Headers.Count >= 1 Then
                            Dim strBuffer As String = String.Empty

                            ' OleDb values go through ToString as well, so a DBNull cell is
                            ' already an empty string by this CRLF test.
                            If dataReader(Header).ToString.Contains(vbCrLf) Then
                                '' handle newline characters in table's
                                strBuffer = dataReader(Header).ToString.Replace(vbCrLf, " ")
                                If strBuffer.Contains("""") Then
                                    ' handle quote characters in report data
                                    Dim Splitarray() As String = strBuffer.Split(""""c)
                                    strBuffer = ""
                                    Dim IsFirstPart As Boolean = True
                                    For Each strValue As String In Splitarray
                                        If Not IsFirstPart Then strBuffer = strBuffer & """"""
                                        strBuffer = strBuffer & strValue
                                        IsFirstPart = False
                                    Next

                                End If

                                ' handle single quotes inside a data cell
                                ' as CSV is discarding Start Single quote from cell
                                If IsRowHasPermissions Then
                                    ' First cell of a matched row only; ***ERROR replaces the cell
                                    ' text when Iscolumnsfound is True, otherwise ***Highlighted
                                    ' is put in front of it.
                                    If Not IsRowHasAccounts Then
                                        If Not Iscolumnsfound Then
                                            strBuffer = "***Highlighted " & strBuffer
                                        Else
                                            strBuffer = "***ERROR "
                                        End If

                                        IsRowHasAccounts = True
                                    End If
                                End If
                                sb.Append(DblQuotes(strBuffer)).Append(",")


                            Else
                                'handle multi lines in a same cell
                                strBuffer = dataReader(Header).ToString


                                If strBuffer.Contains("""") Then
                                    ' handle quote characters in report data
                                    Dim Splitarray() As String = strBuffer.Split(""""c)
                                    strBuffer = ""
                                    Dim IsFirstPart As Boolean = True
                                    For Each strValue As String In Splitarray
                                        If Not IsFirstPart Then strBuffer = strBuffer & """"""
                                        strBuffer = strBuffer & strValue
                                        IsFirstPart = False
                                    Next
                                End If
                                If IsRowHasPermissions Then
                                    ' Non-CRLF cells always take the ***SELECTED prefix on a
                                    ' matched row.
                                    If Not IsRowHasAccounts Then

                                        strBuffer = "***SELECTED " & strBuffer

                                        IsRowHasAccounts = True
                                    End If
                                End If
                                sb.Append(DblQuotes(strBuffer)).Append(",")

                            End If
                        End If
                    Next

                    ' No field is added for an unmatched row, so such rows end at the last Headers
                    ' column.
                    If IsRowHasPermissions Then
                        HighlightComments = GetHighlightcomments(Iscolumnsfound, IsPermissionsfound, IsAccountfound)
                        If Not String.IsNullOrEmpty(HighlightComments) Then
                            sb.Append(DblQuotes(HighlightComments)).Append(",")
                        End If
                    End If


                    ' trim trailing commas
                    If sb.ToString.EndsWith(",") Then sb.Remove(sb.Length - 1, 1)

                    ' write the row out to the CSV output file
                    .WriteLine(sb.ToString)


                    ' UPDATE THE EVAL TRACKER
                    If IsEval Then
                        ' Counting and capping match the SQL variant; rows left in the reader
                        ' after the cap stay unread, as the method does not drain it.
                        EvalCounter += 1
                        If EvalCounter >= EVAL_RECORD_COUNT Then
                            EvalLimiter = True
                            Exit Do
                        End If

                    ElseIf (LicenseType = "NFR License" Or LicenseType = "Consulting License") Then
                        If Not EVAL_RECORD_COUNT = -1 Then
                            EvalCounter += 1
                            If EvalCounter >= EVAL_RECORD_COUNT Then
                                EvalLimiter = True
                                Exit Do
                            End If

                        End If


                    End If
                    lngCount += 1

                    ' Cleared so the next row starts from an empty buffer.
                    sb.Length = 0
                Loop

                ' close the output file
                .Flush()
                .Close()

            End With
        Catch ex As Exception

            Call WriteToLog(Err.Number, Err.Description, lsMessage, "AppendDataReaderforMDB")
            If CSVWriter IsNot Nothing Then CSVWriter.Close()

        End Try

    End Sub
    ''' <summary>
    ''' Variant of AppendDatareaderforSQL for comparing access lists. Output stops before the column
    ''' named ColumnName, an empty line is written between runs of rows grouped by that column's Yes
    ''' or No value, repeated folder paths are blanked, and rows in which any cell matches a key of
    ''' ItemstoHighlightwithColor get a *** prefix on their first cell. The reader must expose a
    ''' Folder Path column, read after every written row.
    ''' </summary>
    Public Sub AppendDatareaderforCompareACLUsingSQL(ByVal dataReader As SqlClient.SqlDataReader, ByVal Headers As List(Of String), Optional ByVal IsHighlightNeeded As Boolean = False, Optional ByVal ItemstoHighlightwithColor As Dictionary(Of String, String) = Nothing, Optional ByVal Columnkey As String = "", Optional ByVal ItemstoHiglight As List(Of String) = Nothing, Optional ByVal PermissionstoHighlight As List(Of String) = Nothing, Optional ByVal AccounttoHighlight As List(Of String) = Nothing, Optional ByVal IsCompareACLs As Boolean = False, Optional ByVal ItemstoHighlightwithBackColor As Dictionary(Of String, String) = Nothing, Optional ByVal ColumnName As String = "")
        Dim lngCount As Long
        Dim sb As New StringBuilder
        ' Holds the previous row's Folder Path; it starts empty, so on the first row only an empty
        ' path is blanked.
        Dim PrevFolderPath As String = ""
        Dim HighlightComments As String
        Dim Iscolumnsfound As Boolean = False
        Dim IsPermissionsfound As Boolean = False
        Dim IsAccountfound As Boolean = False
        Dim IsRowHasPermissions As Boolean = False
        Dim IsRowHasAccounts As Boolean = False
        HighlightComments = String.Empty

        ' bln1 records that the current row matched a compare key; bln latches once the *** prefix
        ' has been added, keeping that prefix to one cell per row.
        Dim bln As Boolean = False
        Dim bln1 As Boolean = False

        ' Filled once, before the first row, with the keys of ItemstoHighlightwithColor; the
        ' compare pass tests every cell against every key in it.
        Dim permissionList As List(Of String) = New List(Of String)
        Dim IsPermissionsremoved As Boolean = False
        ' Holds No or Yes, the ColumnName value that next triggers an empty separator line; it
        ' alternates each time a separator is written.
        Dim PrevFoldername As String = "No"
        ' Marks that this row's Folder Path matched the previous row, so a later Sub-Folders cell
        ' in the same row is blanked as well.
        Dim IsSubfolder As Boolean = False
        Try

            ' create a stream for output file
            CSVWriter = New StreamWriter(InputFileName, True)
            With CSVWriter

                ' write column headers
                If IsReportInitialized = False Then

                    ' mark header as written on the report
                    IsReportInitialized = True

                    ' add the header values to CSV StringBuilder
                    Dim colBuffer As New StringBuilder
                    For Each contentVal As String In Headers
                        ' Header names are written up to, but not including, the one equal to
                        ' ColumnName ignoring case: with Headers Folder Path, Account, Rights,
                        ' Changed and ColumnName Changed, only the first three appear. An empty
                        ' ColumnName matches only a header that is itself empty, so normally every
                        ' column is written.
                        If String.Equals(contentVal, ColumnName, StringComparison.InvariantCultureIgnoreCase) Then
                            Exit For
                        End If
                        colBuffer.Append(DblQuotes(contentVal)).Append(",")
                    Next
                    If IsHighlightNeeded AndAlso ItemstoHiglight IsNot Nothing Then
                        colBuffer.Append(DblQuotes("Highlight Comments")).Append(",")
                    End If
                    ' trim the trailing comma
                    If colBuffer.ToString.EndsWith(",") Then colBuffer.Remove(colBuffer.Length - 1, 1)
                    .WriteLine(colBuffer.ToString)

                End If

                ' Only the dictionary keys are kept; without IsCompareACLs, IsHighlightNeeded and
                ' a dictionary the list stays empty and the compare pass below can never mark a
                ' row.
                If IsCompareACLs AndAlso IsHighlightNeeded AndAlso Not IsNothing(ItemstoHighlightwithColor) Then
                    For Each submissionitem As String In ItemstoHighlightwithColor.Keys
                        permissionList.Add(submissionitem)
                    Next

                End If
                ' keep outputting until the report set is empty
                Do While dataReader.Read

                    ' mark data as available
                    If DataAvailable = False Then DataAvailable = True
                    ' Reset for each row, so a blanked path in one row never blanks Sub-Folders in
                    ' the next.
                    IsSubfolder = False
                    For Each contentVal As String In Headers
                        If String.Equals(contentVal, ColumnName, StringComparison.InvariantCultureIgnoreCase) Then
                            ' An empty line precedes a row whose ColumnName value equals
                            ' PrevFoldername, ignoring case, and the expected value then flips
                            ' between No and Yes. For values No, No, Yes, Yes, No the empty line
                            ' comes before rows 1, 3 and 5, setting each run apart. A ColumnName
                            ' absent from Headers, or values other than Yes and No, give no empty
                            ' lines.
                            Dim Append As Boolean = String.Equals(dataReader(contentVal).ToString, PrevFoldername, StringComparison.InvariantCultureIgnoreCase)
                            If Append Then
                                ' WriteLine with no argument writes only the line terminator,
                                ' giving an empty CSV line between groups.
                                .WriteLine()


                                If PrevFoldername = "No" Then
                                    PrevFoldername = "Yes"


                                ElseIf PrevFoldername = "Yes" Then
                                    PrevFoldername = "No"
                                End If
                            End If
                        End If
                    Next


                    ' bln1 and bln are reset only inside this block, so with IsCompareACLs False
                    ' they keep their initial False. The pass covers every Headers column,
                    ' including those after ColumnName that are not written, against every key in
                    ' permissionList.
                    If IsCompareACLs Then
                        bln1 = False
                        bln = False
                        For Each column As String In Headers
                            For Each itemforHighlighting As String In permissionList
                                ' One match anywhere in the row is enough to set bln1; further
                                ' matches change nothing.
                                If IsListContaningValue(dataReader(column).ToString, itemforHighlighting, column, Columnkey, IsPermissionsremoved) Then
                                    bln1 = True
                                End If
                            Next
                        Next

                    End If
                    For Each column As String In Headers
                        IsRowHasPermissions = False
                        IsRowHasAccounts = False
                        If IsHighlightNeeded AndAlso (IsListContaningItem(dataReader(column).ToString, ItemstoHiglight, column, Iscolumnsfound) Or IsListContaningPermissioons(dataReader(column).ToString, PermissionstoHighlight, column, IsPermissionsfound) Or IsListContaningselectedAccounts(dataReader(column).ToString, AccounttoHighlight, column, IsAccountfound)) Then
                            IsRowHasPermissions = True
                            Exit For
                        End If
                    Next

                    For Each Header As String In Headers
                        ' Data cells stop at ColumnName just as the header row did, so each line
                        ' keeps the header's column count before any Highlight Comments field.
                        If String.Equals(Header, ColumnName, StringComparison.InvariantCultureIgnoreCase) Then
                            Exit For
                        End If
                        If Headers.Count >= 1 Then
                            Dim strBuffer As String = String.Empty

                            If dataReader(Header).ToString.Contains(vbCrLf) Then
                                '' handle newline characters in table's
                                strBuffer = dataReader(Header).ToString.Replace(vbCrLf, " ")
                                If strBuffer.Contains("""") Then
                                    ' handle quote characters in report data
                                    Dim Splitarray() As String = strBuffer.Split(""""c)
                                    strBuffer = ""
                                    Dim IsFirstPart As Boolean = True
                                    For Each strValue As String In Splitarray
                                        If Not IsFirstPart Then strBuffer = strBuffer & """"""
                                        strBuffer = strBuffer & strValue
                                        IsFirstPart = False
                                    Next

                                End If

                                ' handle single quotes inside a data cell
                                ' as CSV is discarding Start Single quote from cell
                                If IsRowHasPermissions Then
                                    If Not IsRowHasAccounts Then
                                        ' Cells containing CRLF never take part in the folder-path
                                        ' blanking below; only the marker prefixes apply to them.
                                        If Not Iscolumnsfound Then
                                            strBuffer = "***Highlighted " & strBuffer
                                        Else
                                            strBuffer = "***ERROR "
                                        End If

                                        IsRowHasAccounts = True
                                    End If
                                End If
                                ' The compare prefix is added after any highlight marker, so a row
                                ' matching both starts with *** ***Highlighted, or *** ***SELECTED
                                ' in the non-CRLF branch; bln keeps it to one cell per row.
                                If bln1 Then
                                    If Not bln Then
                                        strBuffer = "*** " & strBuffer
                                        bln = True
                                    End If
                                End If
                                sb.Append(DblQuotes(strBuffer)).Append(",")


                            Else
                                'handle multi lines in a same cell
                                strBuffer = dataReader(Header).ToString


                                If strBuffer.Contains("""") Then
                                    ' handle quote characters in report data
                                    Dim Splitarray() As String = strBuffer.Split(""""c)
                                    strBuffer = ""
                                    Dim IsFirstPart As Boolean = True
                                    For Each strValue As String In Splitarray
                                        If Not IsFirstPart Then strBuffer = strBuffer & """"""
                                        strBuffer = strBuffer & strValue
                                        IsFirstPart = False
                                    Next
                                End If
                                ' A Folder Path or Sub-Folders cell equal to the previous row's
                                ' Folder Path is written empty, so repeated paths show once: rows
                                ' X, X, Y print X, an empty cell, then Y. Once a row's Folder Path
                                ' is blanked, IsSubfolder also blanks its Sub-Folders cell if that
                                ' column comes later in Headers.
                                If String.Equals(Header, "Folder Path", StringComparison.InvariantCultureIgnoreCase) Or String.Equals(Header, "Sub-Folders", StringComparison.InvariantCultureIgnoreCase) Then
                                    ' The comparison is ordinal and case-sensitive, and it sees
                                    ' the text after quote doubling, while PrevFolderPath holds
                                    ' the raw reader value.
                                    If String.Equals(PrevFolderPath, strBuffer) Then
                                        strBuffer = ""
                                        IsSubfolder = True
                                    ElseIf IsSubfolder Then
                                        strBuffer = ""
                                    End If
                                End If
                                If IsRowHasPermissions Then
                                    If Not IsRowHasAccounts Then

                                        strBuffer = "***SELECTED " & strBuffer

                                        IsRowHasAccounts = True
                                    End If
                                End If
                                ' Same once-per-row compare prefix as in the CRLF branch; it can
                                ' land on a cell that the folder blanking just emptied, leaving
                                ' only the prefix.
                                If bln1 Then
                                    If Not bln Then
                                        strBuffer = "*** " & strBuffer
                                        bln = True
                                    End If
                                End If
                                sb.Append(DblQuotes(strBuffer)).Append(",")



                            End If
                        End If
                    Next
                    ' Only the highlight result adds a comment field; a compare match alone adds
                    ' none.
                    If IsRowHasPermissions Then
                        HighlightComments = GetHighlightcomments(Iscolumnsfound, IsPermissionsfound, IsAccountfound)
                        If Not String.IsNullOrEmpty(HighlightComments) Then
                            sb.Append(DblQuotes(HighlightComments)).Append(",")
                        End If
                    End If


                    ' trim trailing commas
                    If sb.ToString.EndsWith(",") Then sb.Remove(sb.Length - 1, 1)

                    ' write the row out to the CSV output file
                    .WriteLine(sb.ToString)


                    ' UPDATE THE EVAL TRACKER
                    If IsEval Then
                        EvalCounter += 1
                        If EvalCounter >= EVAL_RECORD_COUNT Then
                            EvalLimiter = True
                            Exit Do
                        End If

                    ElseIf (LicenseType = "NFR License" Or LicenseType = "Consulting License") Then
                        If Not EVAL_RECORD_COUNT = -1 Then
                            EvalCounter += 1
                            If EvalCounter >= EVAL_RECORD_COUNT Then
                                EvalLimiter = True
                                Exit Do
                            End If

                        End If


                    End If
                    lngCount += 1

                    sb.Length = 0

                    ' Read after the row is written; a reader lacking a Folder Path column throws
                    ' here on the first row, so the file gets one data row and the Catch logs the
                    ' error. A cap hit exits before this line, and no further row follows.
                    PrevFolderPath = dataReader("Folder Path").ToString
                Loop

                ' close the output file
                .Flush()
                .Close()

            End With
        Catch ex As Exception

            Call WriteToLog(Err.Number, Err.Description, lsMessage, "AppendDataReaderforSQL")
            If CSVWriter IsNot Nothing Then CSVWriter.Close()

        End Try

    End Sub


    ''' <summary>
    ''' Same as AppendDatareaderforCompareACLUsingSQL but over an OleDbDataReader; the ColumnName
    ''' cut-off, the Yes/No run separators, the folder-path blanking and both prefixes follow the
    ''' same rules.
    ''' </summary>
    Public Sub AppendDatareaderforCompareACLUsingMDB(ByVal dataReader As OleDb.OleDbDataReader, ByVal Headers As List(Of String), Optional ByVal IsHighlightNeeded As Boolean = False, Optional ByVal ItemstoHighlightwithColor As Dictionary(Of String, String) = Nothing, Optional ByVal Columnkey As String = "", Optional ByVal ItemstoHiglight As List(Of String) = Nothing, Optional ByVal PermissionstoHighlight As List(Of String) = Nothing, Optional ByVal AccounttoHighlight As List(Of String) = Nothing, Optional ByVal IsCompareACLs As Boolean = False, Optional ByVal ItemstoHighlightwithBackColor As Dictionary(Of String, String) = Nothing, Optional ByVal ColumnName As String = "")
        Dim lngCount As Long
        Dim sb As New StringBuilder
        Dim PrevFolderPath As String = ""
        Dim HighlightComments As String
        Dim Iscolumnsfound As Boolean = False
        Dim IsPermissionsfound As Boolean = False
        Dim IsAccountfound As Boolean = False
        Dim IsRowHasPermissions As Boolean = False
        Dim IsRowHasAccounts As Boolean = False
        HighlightComments = String.Empty

        Dim bln As Boolean = False
        Dim bln1 As Boolean = False

        Dim permissionList As List(Of String) = New List(Of String)
        Dim IsPermissionsremoved As Boolean = False
        Dim PrevFoldername As String = "No"
        Dim IsSubfolder As Boolean = False
        Try

            ' create a stream for output file
            CSVWriter = New StreamWriter(InputFileName, True)
            ' Opened for appending; the header row below follows the same ColumnName cut-off as
            ' the SQL compare method.
            With CSVWriter

                ' write column headers
                If IsReportInitialized = False Then

                    ' mark header as written on the report
                    IsReportInitialized = True

                    ' add the header values to CSV StringBuilder
                    Dim colBuffer As New StringBuilder
                    For Each contentVal As String In Headers
                        If String.Equals(contentVal, ColumnName, StringComparison.InvariantCultureIgnoreCase) Then
                            Exit For
                        End If
                        colBuffer.Append(DblQuotes(contentVal)).Append(",")
                    Next
                    If IsHighlightNeeded AndAlso ItemstoHiglight IsNot Nothing Then
                        colBuffer.Append(DblQuotes("Highlight Comments")).Append(",")
                    End If
                    ' trim the trailing comma
                    If colBuffer.ToString.EndsWith(",") Then colBuffer.Remove(colBuffer.Length - 1, 1)
                    .WriteLine(colBuffer.ToString)

                End If

                ' Keys only, as in the SQL compare method; the compare pass stays inert when this
                ' list is empty.
                If IsCompareACLs AndAlso IsHighlightNeeded AndAlso Not IsNothing(ItemstoHighlightwithColor) Then
                    For Each submissionitem As String In ItemstoHighlightwithColor.Keys
                        permissionList.Add(submissionitem)
                    Next

                End If
                ' keep outputting until the report set is empty
                Do While dataReader.Read

                    ' mark data as available
                    If DataAvailable = False Then DataAvailable = True
                    IsSubfolder = False
                    ' Groups rows with empty lines by the ColumnName value, alternating the
                    ' expected value between No and Yes exactly as in the SQL compare method.
                    For Each contentVal As String In Headers
                        If String.Equals(contentVal, ColumnName, StringComparison.InvariantCultureIgnoreCase) Then
                            Dim Append As Boolean = String.Equals(dataReader(contentVal).ToString, PrevFoldername, StringComparison.InvariantCultureIgnoreCase)
                            If Append Then
                                .WriteLine()


                                If PrevFoldername = "No" Then
                                    PrevFoldername = "Yes"


                                ElseIf PrevFoldername = "Yes" Then
                                    PrevFoldername = "No"
                                End If
                            End If
                        End If
                    Next


                    If IsCompareACLs Then
                        bln1 = False
                        bln = False
                        For Each column As String In Headers
                            For Each itemforHighlighting As String In permissionList
                                ' Any match between a cell and a compare key flags the whole row
                                ' for the *** prefix.
                                If IsListContaningValue(dataReader(column).ToString, itemforHighlighting, column, Columnkey, IsPermissionsremoved) Then
                                    bln1 = True
                                End If
                            Next
                        Next

                    End If
                    For Each column As String In Headers
                        IsRowHasPermissions = False
                        IsRowHasAccounts = False
                        If IsHighlightNeeded AndAlso (IsListContaningItem(dataReader(column).ToString, ItemstoHiglight, column, Iscolumnsfound) Or IsListContaningPermissioons(dataReader(column).ToString, PermissionstoHighlight, column, IsPermissionsfound) Or IsListContaningselectedAccounts(dataReader(column).ToString, AccounttoHighlight, column, IsAccountfound)) Then
                            IsRowHasPermissions = True
                            Exit For
                        End If
                    Next

                    For Each Header As String In Headers
                        ' Stops at ColumnName, so data cells line up with the shortened header
                        ' row.
                        If String.Equals(Header, ColumnName, StringComparison.InvariantCultureIgnoreCase) Then
                            Exit For
                        End If
                        If Headers.Count >= 1 Then
                            Dim strBuffer As String = String.Empty

                            If dataReader(Header).ToString.Contains(vbCrLf) Then
                                '' handle newline characters in table's
                                strBuffer = dataReader(Header).ToString.Replace(vbCrLf, " ")
                                If strBuffer.Contains("""") Then
                                    ' handle quote characters in report data
                                    Dim Splitarray() As String = strBuffer.Split(""""c)
                                    strBuffer = ""
                                    Dim IsFirstPart As Boolean = True
                                    For Each strValue As String In Splitarray
                                        If Not IsFirstPart Then strBuffer = strBuffer & """"""
                                        strBuffer = strBuffer & strValue
                                        IsFirstPart = False
                                    Next

                                End If

                                ' handle single quotes inside a data cell
                                ' as CSV is discarding Start Single quote from cell
                                If IsRowHasPermissions Then
                                    If Not IsRowHasAccounts Then
                                        If Not Iscolumnsfound Then
                                            strBuffer = "***Highlighted " & strBuffer
                                        Else
                                            strBuffer = "***ERROR "
                                        End If

                                        IsRowHasAccounts = True
                                    End If
                                End If
                                If bln1 Then
                                    If Not bln Then
                                        strBuffer = "*** " & strBuffer
                                        bln = True
                                    End If
                                End If
                                sb.Append(DblQuotes(strBuffer)).Append(",")


                            Else
                                'handle multi lines in a same cell
                                strBuffer = dataReader(Header).ToString


                                If strBuffer.Contains("""") Then
                                    ' handle quote characters in report data
                                    Dim Splitarray() As String = strBuffer.Split(""""c)
                                    strBuffer = ""
                                    Dim IsFirstPart As Boolean = True
                                    For Each strValue As String In Splitarray
                                        If Not IsFirstPart Then strBuffer = strBuffer & """"""
                                        strBuffer = strBuffer & strValue
                                        IsFirstPart = False
                                    Next
                                End If
                                ' Repeated folder paths are blanked here too; only cells without
                                ' CRLF are compared with PrevFolderPath.
                                If String.Equals(Header, "Folder Path", StringComparison.InvariantCultureIgnoreCase) Or String.Equals(Header, "Sub-Folders", StringComparison.InvariantCultureIgnoreCase) Then
                                    If String.Equals(PrevFolderPath, strBuffer) Then
                                        strBuffer = ""
                                        IsSubfolder = True
                                    ElseIf IsSubfolder Then
                                        strBuffer = ""
                                    End If
                                End If
                                If IsRowHasPermissions Then
                                    If Not IsRowHasAccounts Then

                                        strBuffer = "***SELECTED " & strBuffer

                                        IsRowHasAccounts = True
                                    End If
                                End If
                                If bln1 Then
                                    If Not bln Then
                                        strBuffer = "*** " & strBuffer
                                        bln = True
                                    End If
                                End If
                                sb.Append(DblQuotes(strBuffer)).Append(",")

                            End If
                        End If
                    Next
                    If IsRowHasPermissions Then
                        HighlightComments = GetHighlightcomments(Iscolumnsfound, IsPermissionsfound, IsAccountfound)
                        If Not String.IsNullOrEmpty(HighlightComments) Then
                            sb.Append(DblQuotes(HighlightComments)).Append(",")
                        End If
                    End If


                    ' trim trailing commas
                    If sb.ToString.EndsWith(",") Then sb.Remove(sb.Length - 1, 1)

                    ' write the row out to the CSV output file
                    .WriteLine(sb.ToString)


                    ' UPDATE THE EVAL TRACKER
                    If IsEval Then
                        EvalCounter += 1
                        If EvalCounter >= EVAL_RECORD_COUNT Then
                            EvalLimiter = True
                            Exit Do
                        End If

                    ElseIf (LicenseType = "NFR License" Or LicenseType = "Consulting License") Then
                        If Not EVAL_RECORD_COUNT = -1 Then
                            EvalCounter += 1
                            If EvalCounter >= EVAL_RECORD_COUNT Then
                                EvalLimiter = True
                                Exit Do
                            End If

                        End If


                    End If
                    lngCount += 1

                    sb.Length = 0

                    ' The OleDb reader must also expose a Folder Path column; without it the first
                    ' row is written and then this lookup throws into the Catch.
                    PrevFolderPath = dataReader("Folder Path").ToString
                Loop

                ' close the output file
                .Flush()
                .Close()

            End With
        Catch ex As Exception

            Call WriteToLog(Err.Number, Err.Description, lsMessage, "AppendDataReaderforMDB")
            If CSVWriter IsNot Nothing Then CSVWriter.Close()

        End Try

    End Sub
    ''' <summary>
    ''' Appends the closing lines of the report: the No data is available notice when no append on
    ''' this instance reached a data row, then, if legends is not empty, an empty line and the
    ''' legend text. It opens the file in append mode like the appends, so it runs after them.
    ''' </summary>
    Public Sub EndReportProcessing(Optional legends As String = "")
        Dim strContent As String = ""

        Try

            ' create a stream for output file
            CSVWriter = New StreamWriter(InputFileName, True)
            With CSVWriter
                If Not DataAvailable Then .WriteLine("No data is available")
                ' Passing Nothing is not equal to String.Empty here, so it writes an empty line
                ' followed by a second empty line from WriteLine(Nothing).
                If Not String.Equals(String.Empty, legends, StringComparison.InvariantCultureIgnoreCase) Then
                    .WriteLine("")
                    strContent = legends
                    .WriteLine(strContent)
                End If
                .Flush()
                .Close()
            End With

        Catch ex As Exception
            Call WriteToLog(Err.Number, Err.Description, lsMessage, "EndReportProcessing")
            If CSVWriter IsNot Nothing Then CSVWriter.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Creates or truncates InputFileName and writes the report preamble: a
    ''' product/version,timestamp line, an empty line, one key,value line per ReportHeaders entry
    ''' and another empty line. As the only method that opens the file without append, it wipes any
    ''' earlier output. It does not touch IsReportInitialized, so calling it again after an append
    ''' leaves the next append without a column header row.
    ''' </summary>
    Public Sub StartReportProcessing()

        Dim HeaderKey As String

        Try

            ' create a stream for output file
            CSVWriter = New StreamWriter(InputFileName, False)
            ' write report headers
            With CSVWriter
                ' Example first line: Tool v3.2 followed by a comma and Date.Now formatted by the
                ' current culture; neither value is quoted.
                .WriteLine(HeaderQuotes(Productname & " v" & ProductVersion) & "," & HeaderQuotes(Date.Now))
                .WriteLine()
                ' Keys are written in the dictionary's enumeration order; both key and value
                ' already include the quote characters added by AddReportHeader, giving lines such
                ' as "Owner","Admins".
                For Each HeaderKey In ReportHeaders.Keys
                    Dim strValue As String = String.Empty
                    ' TryGetValue always finds the key here, since it comes from the same
                    ' dictionary being enumerated.
                    ReportHeaders.TryGetValue(HeaderKey, strValue)
                    .WriteLine(HeaderQuotes(HeaderKey) & "," & HeaderQuotes(strValue))
                Next
                .WriteLine()
            End With

            ' close the output file      
            CSVWriter.Close()
        Catch ex As Exception
            ' Logged and swallowed; the file may be left truncated with only part of the preamble.
            Call WriteToLog(Err.Number, Err.Description, lsMessage, "StartReportProcessing")
            If CSVWriter IsNot Nothing Then CSVWriter.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the grid's column header texts on the first append, then one line per row with each
    ''' cell's Value converted by ToString, in column index order. Rows are skipped once EvalLimiter
    ''' is set, and the evaluation cap applies as in the reader methods.
    ''' </summary>
    Public Sub AppendDataFromGridView(ByRef grd As DataGridView)
        Dim lngCount As Long
        Dim sb As StringBuilder
        Dim strbuild1 As New StringBuilder

        Try

            ' create a stream for output file
            CSVWriter = New StreamWriter(InputFileName, True)
            With CSVWriter

                ' write column headers
                If IsReportInitialized = False Then

                    ' mark header as written on the report
                    IsReportInitialized = True

                    ' add the header values to CSV StringBuilder
                    sb = New StringBuilder
                    Dim col As DataGridViewColumn
                    ' Every column is included, hidden ones too, since no Visible test is made.
                    For Each col In grd.Columns
                        sb.Append(DblQuotes(col.HeaderText)).Append(",")
                    Next

                    ' trim the trailing comma
                    If sb.ToString.EndsWith(",") Then sb.Remove(sb.Length - 1, 1)
                    .WriteLine(sb.ToString)

                End If

                ' Every row in the Rows collection is visited. A cell whose Value is Nothing makes
                ' Value.ToString throw; the error is logged, the writer closed, and rows already
                ' written remain.
                For Each row As DataGridViewRow In grd.Rows

                    ' do we already have enough data for an evaluation version
                    If EvalLimiter = True Then Continue For

                    ' mark data as available
                    If Not DataAvailable Then DataAvailable = True

                    ' run through the rows adding values to the StringBuilder
                    For icol = 0 To grd.Columns.Count - 1
                        If grd.Columns.Count >= 1 Then
                            ' A CRLF becomes a space; embedded double quotes are doubled.
                            If row.Cells(icol).Value.ToString.Contains(vbCrLf) Then
                                'remove new line
                                Dim strYear As String = String.Empty
                                ' Replace does the same job as the split-and-join in the reader
                                ' methods: a value of 3" on one line and x on the next is written
                                ' as "3"" x".
                                strYear = row.Cells(icol).Value.ToString.Replace(vbCrLf, " ").Replace("""", """""")
                                strbuild1.Append(DblQuotes(strYear)).Append(",")
                            Else

                                ' Cells without CRLF only get quote doubling; a lone LF stays
                                ' inside the quoted field.
                                strbuild1.Append(DblQuotes(row.Cells(icol).Value.ToString.Replace("""", """"""))).Append(",")
                            End If
                        End If
                    Next

                    If strbuild1.ToString.EndsWith(",") Then strbuild1.Remove(strbuild1.Length - 1, 1)

                    ' write the row out to the CSV output file
                    .WriteLine(strbuild1.ToString)

                    ' UPDATE THE EVAL TRACKER
                    If IsEval Then
                        ' Counting works as in the reader methods, but here the cap also sets
                        ' EvalLimiter for the skip test at the top of the loop, so all rows of
                        ' later calls on this instance are skipped.
                        EvalCounter += 1
                        If EvalCounter >= EVAL_RECORD_COUNT Then
                            EvalLimiter = True
                            ' Exit For leaves the row loop, since the column loop has already
                            ' finished by this point.
                            Exit For
                        End If

                    ElseIf (LicenseType = "NFR License" Or LicenseType = "Consulting License") Then
                        If Not EVAL_RECORD_COUNT = -1 Then
                            EvalCounter += 1
                            If EvalCounter >= EVAL_RECORD_COUNT Then
                                EvalLimiter = True
                                Exit For
                            End If

                        End If


                    End If
                    lngCount += 1
                    ' Cleared for the next row; a row hitting the cap leaves the loop before this
                    ' and the builder is not used again.
                    strbuild1.Length = 0


                Next

                ' close the output file
                .Flush()
                .Close()

            End With
        Catch ex As Exception
            Call WriteToLog(Err.Number, Err.Description, lsMessage, "AppendDataFromGridView")
            If CSVWriter IsNot Nothing Then CSVWriter.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Same as AppendDataFromGridView with a DataTable as source: column names come from ColumnName
    ''' and each cell is read by index, so a DBNull cell is written as an empty quoted field instead
    ''' of throwing.
    ''' </summary>
    Public Sub AppendDataFromDatatable(ByRef grd As DataTable)

        Dim lngCount As Long
        Dim sb As StringBuilder
        Dim strbuild1 As New StringBuilder

        Try

            ' create a stream for output file
            CSVWriter = New StreamWriter(InputFileName, True)
            With CSVWriter

                ' write column headers
                If IsReportInitialized = False Then

                    ' mark header as written on the report
                    IsReportInitialized = True

                    ' add the header values to CSV StringBuilder
                    sb = New StringBuilder
                    Dim col As DataColumn
                    ' Every column of the table is written, in column index order.
                    For Each col In grd.Columns
                        sb.Append(DblQuotes(col.ColumnName)).Append(",")
                    Next

                    ' trim the trailing comma
                    If sb.ToString.EndsWith(",") Then sb.Remove(sb.Length - 1, 1)
                    .WriteLine(sb.ToString)

                End If
                ' keep outputting until the report set is empty
                For Each row As DataRow In grd.Rows

                    ' do we already have enough data for an evaluation version
                    If EvalLimiter = True Then Continue For

                    ' mark data as available
                    If Not DataAvailable Then DataAvailable = True

                    ' run through the rows adding values to the StringBuilder
                    For icol = 0 To grd.Columns.Count - 1
                        If grd.Columns.Count >= 1 Then
                            ' row(icol) returns DBNull.Value for an empty cell, whose ToString is
                            ' empty, so such a cell passes the CRLF test and the doubling
                            ' unchanged and becomes an empty quoted field.
                            If row(icol).ToString.Contains(vbCrLf) Then
                                'remove new line
                                Dim strYear As String = String.Empty
                                ' For a cell holding say "hi", CRLF, ok the result is say ""hi""
                                ' ok, which DblQuotes then wraps in outer quotes.
                                strYear = row(icol).ToString.Replace(vbCrLf, " ").Replace("""", """""")
                                strbuild1.Append(DblQuotes(strYear)).Append(",")
                            Else

                                strbuild1.Append(DblQuotes(row(icol).ToString.Replace("""", """"""))).Append(",")
                            End If


                        End If
                    Next

                    If strbuild1.ToString.EndsWith(",") Then strbuild1.Remove(strbuild1.Length - 1, 1)

                    ' write the row out to the CSV output file
                    .WriteLine(strbuild1.ToString)

                    ' UPDATE THE EVAL TRACKER
                    If IsEval Then
                        ' Same cap rule: the row reaching EVAL_RECORD_COUNT is written, then the
                        ' loop ends and EvalLimiter stays set for later appends.
                        EvalCounter += 1
                        If EvalCounter >= EVAL_RECORD_COUNT Then
                            EvalLimiter = True
                            Exit For
                        End If

                    ElseIf (LicenseType = "NFR License" Or LicenseType = "Consulting License") Then
                        If Not EVAL_RECORD_COUNT = -1 Then
                            EvalCounter += 1
                            If EvalCounter >= EVAL_RECORD_COUNT Then
                                EvalLimiter = True
                                Exit For
                            End If

                        End If


                    End If
                    lngCount += 1
                    strbuild1.Length = 0


                Next

                ' close the output file
                .Flush()
                .Close()

            End With
        Catch ex As Exception
            Call WriteToLog(Err.Number, Err.Description, lsMessage, "AppendDataFromGridView")
            If CSVWriter IsNot Nothing Then CSVWriter.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Writes a DataTable as grouped blocks: before a data row it can emit expander lines holding a
    ''' parent and, optionally, a child value in the first field followed by empty fields, and each
    ''' data row then gets the columns from ParentColumnIndex onward. ParentColumnName and
    ''' ChildColumnName are compared with cell values at fixed positions, while the two expander
    ''' names are looked up as column names. UserReport equal to TRUE in any case suppresses child
    ''' expander lines.
    ''' </summary>
    Public Sub AppendUserReportDataFromDatatable(ByRef grd As DataTable, ByRef UserReport As String, Optional ByVal ParentExpanderName As String = Nothing, Optional ByVal ChildExpanderName As String = Nothing, Optional ByVal ParentColumnName As String = Nothing, Optional ByVal ChildColumnName As String = Nothing)
        Dim lngCount As Long
        Dim sb As New StringBuilder
        ' ParentIterator counts the rows processed in this call; ChildIterator serves as the
        ' column index for the child value match, not as a counter.
        Dim ParentIterator, ChildIterator As Integer
        Dim IsChildLevelHas, IsParentLevelHas, IsKeepAdhoc, Isdatatablecolumn As Boolean
        IsKeepAdhoc = False
        IsParentLevelHas = False
        Isdatatablecolumn = False
        IsChildLevelHas = False
        ' ParentColumnIndex is both the first column copied into data rows and the column whose
        ' value is compared with ParentColumnName; it stays 0 when no ParentColumnName is given.
        Dim ParentColumnIndex As Integer
        Dim ParentExpanderIndex As Integer = 0
        Dim ChildExpanderIndex As Integer = 0
        ChildIterator = 0
        ParentColumnIndex = 0
        Try

            ' create a stream for output file
            CSVWriter = New StreamWriter(InputFileName, True)
            With CSVWriter

                ' write column headers

                If IsReportInitialized = False Then

                    ' mark header as written on the report
                    IsReportInitialized = True

                    ' add the header values to CSV StringBuilder
                    Dim sb1 As New StringBuilder
                    Dim col As DataColumn
                    ' The header row holds one empty quoted field per column, for example "","",""
                    ' for three columns, instead of column names.
                    For Each col In grd.Columns
                        sb1.Append(DblQuotes("")).Append(",")
                    Next

                    ' trim the trailing comma
                    If sb1.ToString.EndsWith(",") Then sb1.Remove(sb1.Length - 1, 1)
                    .WriteLine(sb1.ToString)

                End If
                ParentIterator = 0
                ' Because Or does not short-circuit and any non-Nothing string passes the first
                ' test, this is True for every value except Nothing, including an empty string.
                If ParentExpanderName IsNot Nothing Or Not String.IsNullOrEmpty(ParentExpanderName) Then
                    IsKeepAdhoc = True
                    ' DataColumnCollection.IndexOf returns -1 for a name the table does not have;
                    ' reading row(-1) later then throws and the method ends through the Catch.
                    ParentExpanderIndex = grd.Columns.IndexOf(ParentExpanderName)


                End If

                ' Same test for the child expander; its column index is read only when child
                ' expander lines are written.
                If ChildExpanderName IsNot Nothing Or Not String.IsNullOrEmpty(ChildExpanderName) Then
                    IsChildLevelHas = True
                    ChildExpanderIndex = grd.Columns.IndexOf(ChildExpanderName)
                End If

                If ParentColumnName IsNot Nothing Or Not String.IsNullOrEmpty(ParentColumnName) Then
                    IsParentLevelHas = True
                    ' Positions are fixed, not looked up: with a ChildColumnName the parent value
                    ' is expected in column 2 and the child value in column 1, otherwise the
                    ' parent value is in column 1 and ChildIterator stays 0.
                    If ChildColumnName IsNot Nothing Or Not String.IsNullOrEmpty(ChildColumnName) Then
                        Isdatatablecolumn = True
                        ParentColumnIndex = 2
                        ChildIterator = 1
                    Else
                        ParentColumnIndex = 1
                        ChildIterator = 0
                    End If

                End If
                Dim iColExtra As Integer = 0

                ' iColExtra sizes the expander lines to match the data rows. With 6 columns and no
                ' child expander, ParentColumnIndex is 1, data rows carry columns 1 to 5 (5
                ' fields) and an expander line loops icol 0 to 4 (5 fields). With a child expander
                ' and ChildColumnName, ParentColumnIndex is 2, data rows carry 4 fields and the
                ' loop runs 0 to 3, also 4.
                If ChildExpanderName Is Nothing Or String.IsNullOrEmpty(ChildExpanderName) Then
                    iColExtra = 2
                Else
                    iColExtra = 3
                End If
                ' keep outputting until the report set is empty
                For Each row As DataRow In grd.Rows

                    ' do we already have enough data for an evaluation version
                    If EvalLimiter = True Then Continue For

                    ' mark data as available
                    If Not DataAvailable Then DataAvailable = True

                    ' Counts rows that got past the EvalLimiter check; the value 1 marks the first
                    ' processed row for the parent-line rule below.
                    ParentIterator = ParentIterator + 1

                    ' run through the rows adding values to the StringBuilder
                    If String.IsNullOrEmpty(ParentExpanderName) Then
                        ' With no parent expander name this logs once per row and still writes the
                        ' data row below, without any expander line.
                        WriteToLog(Err.Number, "The parent Expander Name is Empty", lsMessage, "AppendUserReportDataFromDatatable")
                    Else

                        If ChildExpanderName Is Nothing Or String.IsNullOrEmpty(ChildExpanderName) Then
                            ' Parent value match, ignoring case: a row whose column
                            ' ParentColumnIndex holds the ParentColumnName text gets a parent
                            ' expander line first. A Nothing ParentColumnName makes ToLower throw,
                            ' which ends the method through the Catch.
                            If row(ParentColumnIndex).ToString.ToLower = ParentColumnName.ToLower Then
                                ' The first field carries the parent expander cell as ToString
                                ' returns it, without quote doubling or CRLF replacement; the rest
                                ' are empty quoted fields.
                                For icol = 0 To grd.Columns.Count - iColExtra
                                    If icol = 0 Then
                                        sb.Append(DblQuotes(row(ParentExpanderIndex).ToString)).Append(",")
                                    Else
                                        sb.Append(DblQuotes("")).Append(",")
                                    End If
                                Next
                                ' trim trailing commas
                                If sb.ToString.EndsWith(",") Then sb.Remove(sb.Length - 1, 1)

                                ' write the row out to the CSV output file
                                .WriteLine(sb.ToString)
                                sb.Length = 0
                            End If
                        Else
                            If row(ParentColumnIndex).ToString.ToLower = ParentColumnName.ToLower Then

                                ' And binds tighter than Or, so the parent line is written when
                                ' the child value matches ChildColumnName, or when this is the
                                ' first processed row, the parent part being already known to
                                ' match here. Both Or operands are evaluated, so a Nothing
                                ' ChildColumnName throws even on the first row.
                                If (row(ChildIterator).ToString.ToLower = ChildColumnName.ToLower Or row(ParentColumnIndex).ToString.ToLower = ParentColumnName.ToLower And ParentIterator = 1) Then
                                    For icol = 0 To grd.Columns.Count - iColExtra
                                        If icol = 0 Then
                                            sb.Append(DblQuotes(row(ParentExpanderIndex).ToString)).Append(",")
                                        Else
                                            sb.Append(DblQuotes("")).Append(",")
                                        End If
                                    Next
                                    ' trim trailing commas
                                    If sb.ToString.EndsWith(",") Then sb.Remove(sb.Length - 1, 1)

                                    ' write the row out to the CSV output file
                                    .WriteLine(sb.ToString)
                                    sb.Length = 0
                                End If
                                ' Unless UserReport is TRUE in any letter case, every
                                ' parent-matching row also gets a child expander line built from
                                ' the ChildExpanderIndex column, after the optional parent line. A
                                ' Nothing UserReport makes ToUpper throw.
                                If Not UserReport.ToUpper = "TRUE" Then
                                    For icol = 0 To grd.Columns.Count - iColExtra
                                        If icol = 0 Then
                                            sb.Append(DblQuotes(row(ChildExpanderIndex).ToString)).Append(",")
                                        Else
                                            sb.Append(DblQuotes("")).Append(",")
                                        End If
                                    Next
                                    ' trim trailing commas
                                    If sb.ToString.EndsWith(",") Then sb.Remove(sb.Length - 1, 1)

                                    ' write the row out to the CSV output file
                                    .WriteLine(sb.ToString)
                                    sb.Length = 0
                                End If

                            End If
                        End If
                    End If

                    ' Data row: columns before ParentColumnIndex are left out and the parent value
                    ' column itself is written, so with ParentColumnIndex 2 columns 0 and 1 are
                    ' dropped.
                    For icol = 0 To grd.Columns.Count - 1
                        If grd.Columns.Count >= 1 Then
                            If icol >= ParentColumnIndex Then

                                If row(icol).ToString.Contains(vbCrLf) Then
                                    'remove new line
                                    Dim strYear As String = String.Empty
                                    ' Same CRLF-to-space and quote doubling as
                                    ' AppendDataFromDatatable.
                                    strYear = row(icol).ToString.Replace(vbCrLf, " ").Replace("""", """""")
                                    sb.Append(DblQuotes(strYear)).Append(",")
                                Else

                                    sb.Append(DblQuotes(row(icol).ToString.Replace("""", """"""))).Append(",")
                                End If
                            End If
                        End If

                    Next

                    If sb.ToString.EndsWith(",") Then sb.Remove(sb.Length - 1, 1)

                    ' write the row out to the CSV output file
                    .WriteLine(sb.ToString)

                    ' UPDATE THE EVAL TRACKER
                    If IsEval Then
                        ' Cap handling as in the other DataTable method; expander lines do not
                        ' count toward the cap, only data rows do.
                        EvalCounter += 1
                        If EvalCounter >= EVAL_RECORD_COUNT Then
                            EvalLimiter = True
                            Exit For
                        End If

                    ElseIf (LicenseType = "NFR License" Or LicenseType = "Consulting License") Then
                        If Not EVAL_RECORD_COUNT = -1 Then
                            EvalCounter += 1
                            If EvalCounter >= EVAL_RECORD_COUNT Then
                                EvalLimiter = True
                                Exit For
                            End If

                        End If


                    End If
                    lngCount += 1
                    ' Clears the builder; the expander branches clear it themselves after each
                    ' line, so it is empty when the next data row starts.
                    sb.Length = 0


                Next

                ' close the output file
                .Flush()
                .Close()

            End With
        Catch ex As Exception
            ' Logged and swallowed like the other appends; any expander or data lines already
            ' written remain in the file.
            Call WriteToLog(Err.Number, Err.Description, lsMessage, "AppendUserReportDataFromGridView")
            If CSVWriter IsNot Nothing Then CSVWriter.Close()
        End Try

    End Sub

End Class
