' Shared helpers for the report services: a tab-separated error log, wrappers that open and close
' late-bound ADO connections and recordsets, and string tests that decide whether a report cell is
' highlighted. Option Strict Off is what lets the ADO objects be held as Object and their members
' be called late-bound. The data-access helpers return False, or log and carry on, when something
' fails, and they write through WriteToLog, which needs ErrLogFilePath set first.
' OpenDBConnectionEx reads the module-level server, credential and CurrentAuthMode properties, so
' those must be assigned before it runs. Each highlight test returns its result and also copies it
' into its ByRef highlightitem argument.
Option Strict Off

Public Module mGlob

    Public Const ERRLOG_PREFIX_NAME As String = "Pelvera.ReportServices - "
    Public Const PRE_EXCEL_2007 As String = "Pre-Excel 2007"
    Public Const POST_EXCEL_2007 As String = "Excel 2007 and above"

    ''' <summary>
    ''' Object name written into log entries by the helpers that do not declare their own local cn;
    ''' OpenConnection, CloseDBConnectionEx and CloseRecordsetEx shadow it with a constant of the
    ''' same name.
    ''' </summary>
    Private cn As String = ERRLOG_PREFIX_NAME & "mGlob"

    Public Property EVAL_RECORD_COUNT As Long

    ''' <summary>
    ''' Read by WriteToLog on every call; while it is unset, logging fails quietly and returns
    ''' False.
    ''' </summary>
    Public Property ErrLogFilePath As String
    Public Property Productname As String
    Public Property ProductShortName As String
    Public Property productVersion As String
    Public Property ReportFormat As String
    ''' <summary>
    ''' The four strSQL properties feed OpenDBConnectionEx; a Nothing value becomes an empty string
    ''' in the connection string rather than raising an error.
    ''' </summary>
    Public Property strSQLDBname As String
    Public Property strSQLServerName As String
    Public Property strSQLServerUserPassword As String
    Public Property strSQLServerUserName As String


    ''' <summary>
    ''' The values in these three enums match ADO's own constants, so they can be assigned straight
    ''' to the late-bound recordset's properties and Open arguments.
    ''' </summary>
    Public Enum CursorLocationEnum

        adUseServer = 2
        adUseClient = 3


    End Enum


    Public Enum CursorTypeEnum

        adOpenForwardOnly = 0
        adOpenKeyset = 1
        adOpenDynamic = 2
        adOpenStatic = 3

    End Enum

    Public Enum LockTypeEnum

        adLockReadOnly = 1
        adLockPessimistic = 2
        adLockOptimistic = 3
        adLockBatchOptimistic = 4

    End Enum


    ''' <summary>
    ''' Appends one tab-separated line per call and returns True only once the line is written; any
    ''' exception, such as a missing path, yields False and is swallowed, so callers cannot tell a
    ''' logging failure from success without checking the result.
    ''' </summary>
    Public Function WriteToLog(ByVal errorNumber As String, ByVal errorMessage As String, _
            ByVal objectName As String, ByVal functionName As String) As Boolean

        Try
            WriteToLog = False

            ' ErrLogFilePath names the log file, or the folder that holds it (002 passes its
            ' ErrorLog folder). When it is unset or cannot be written, False is returned.
            Dim LogFile As String = ErrLogFilePath
            If IO.Directory.Exists(LogFile) Then LogFile = IO.Path.Combine(LogFile, "Pelvera.ReportServices.log")
            Using SW As IO.StreamWriter = IO.File.AppendText(LogFile)
                ' LSet pads or truncates to a fixed width so the columns line up: the 19-character
                ' timestamp becomes 20 characters, and a 45-character object name is cut to its
                ' first 40.
                SW.Write(LSet(Format(Now, "MM/dd/yyyy HH:mm:ss"), 20) & vbTab)
                SW.Write(LSet(objectName, 40) & vbTab)
                SW.Write(LSet(functionName, 40) & vbTab)
                SW.WriteLine(errorNumber & vbTab & errorMessage)
                SW.Close()
                WriteToLog = True
            End Using

        Catch ex As Exception
            WriteToLog = False
        End Try


    End Function

    ''' <summary>
    ''' Opens strQuery as a keyset, optimistic-lock recordset on objCnSrc. Location is applied only
    ''' when a new recordset is created here; a recordset passed in keeps whatever cursor location
    ''' it already has.
    ''' </summary>
    Public Function OpenRecordsetEx_WithLocation(ByRef objCnSrc As Object, _
                ByRef objRsSrc As Object, ByVal strQuery As String, _
                ByVal Location As CursorLocationEnum) As Boolean
        OpenRecordsetEx_WithLocation = False
        Try
            If objRsSrc Is Nothing Then
                objRsSrc = CreateObject("ADODB.Recordset")
                objRsSrc.CursorLocation = Location
            End If

            ' State 1 is ADO's open state; an open recordset has to be closed before it can be
            ' opened again with a new query.
            If objRsSrc.state = 1 Then
                objRsSrc.Close()
            End If

            Err.Clear()
            'Use a keyset recordset to avoid bookmark problems.

            objRsSrc.open(strQuery, objCnSrc, CursorTypeEnum.adOpenKeyset, _
                LockTypeEnum.adLockOptimistic)

            OpenRecordsetEx_WithLocation = True

        Catch ex As Exception
            WriteToLog(Err.Number, Err.Description, cn, "OpenRecordsetEx_WithLocation")
            OpenRecordsetEx_WithLocation = False
        End Try

    End Function


    ''' <summary>
    ''' Closes an open connection and releases the caller's reference; a Nothing argument is a
    ''' no-op.
    ''' </summary>
    Sub CloseConnection(ByRef objConnection As Object)

        On Error GoTo ERRHAND

        If objConnection Is Nothing Then Exit Sub

        If objConnection.State = 1 Then
            objConnection.Close()
        End If

        objConnection = Nothing
        Exit Sub

ERRHAND:
        WriteToLog(Err.Number, Err.Description, cn, "CloseConnection")
        ' Resume Next continues with the statement after the one that failed, so a failed Close is
        ' logged and the reference is still cleared.
        Resume Next
    End Sub
    ''' <summary>
    ''' Closes a recordset with one retry path, and releases the caller's reference unless
    ''' blnSetNothing is False, which lets the caller reuse the same object later.
    ''' </summary>
    Sub CloseRecordset(ByRef objRecordset As Object, Optional ByRef blnSetNothing As Boolean = True)

        On Error GoTo ERRHAND

        If objRecordset Is Nothing Then Exit Sub

        If objRecordset.State = 1 Then
            ' If the first Close fails, for example because of an edit still pending, the error is
            ' logged, the edit is cancelled and Close is tried once more, this time under the
            ' outer handler.
            On Error Resume Next
            objRecordset.Close()
            If Err.Number Then
                WriteToLog(Err.Number, Err.Description, cn, "CloseRecordset")
                On Error GoTo ERRHAND
                objRecordset.CancelUpdate()
                objRecordset.Close()
            End If
            On Error GoTo ERRHAND
        End If

        If blnSetNothing Then objRecordset = Nothing

        Exit Sub

ERRHAND:
        WriteToLog(Err.Number, Err.Description, cn, "CloseRecordset")
        Resume Next

    End Sub
    ''' <summary>
    ''' Applies the cursor and lock settings before opening, because ADO accepts them only on a
    ''' closed recordset; an already open recordset passed in makes the first assignment fail, so
    ''' the result is False and the error is logged.
    ''' </summary>
    Function OpenRecordSet(ByRef objRecordset As Object, ByVal strQuery As String, _
                            ByVal objConnection As Object, _
                            Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenDynamic, _
                             Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockPessimistic, _
                             Optional ByVal CurorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer) As Boolean
        On Error GoTo ERRHAND

        ' The result starts as True and is turned to False only by the error handler, so reaching
        ' Exit Function means the open worked.
        OpenRecordSet = True

        If objRecordset Is Nothing Then objRecordset = CreateObject("adodb.recordset")
        With objRecordset
            .LockType = LockType
            .CursorType = CursorType
            .CursorLocation = CurorLocation
            .ActiveConnection = objConnection
            .Open(strQuery)
        End With


        Exit Function
ERRHAND:

        OpenRecordSet = False
        WriteToLog(Err.Number, Err.Description, cn, "OpenRecordset")

    End Function

    ''' <summary>
    ''' Opens an ADO connection through the Jet OLE DB provider, creating the object first when the
    ''' caller passes Nothing; strDatabaseName is passed unchanged to Open.
    ''' </summary>
    Function OpenConnection(ByRef objConnection As Object, ByVal strDatabaseName As String) As Boolean

        Const cn As String = "GlobFn::OpenConnection"

        On Error GoTo ERRHAND

        OpenConnection = False

        If objConnection Is Nothing Then objConnection = CreateObject("adodb.connection")
        If Not objConnection Is Nothing Then
            With objConnection
                .Provider = "Microsoft.Jet.OLEDB.4.0"
                .Open(strDatabaseName)
            End With
            OpenConnection = True
        End If

        Exit Function

ERRHAND:

        OpenConnection = False
        WriteToLog(Err.Number, Err.Description, cn, "OpenConnection")

    End Function

    ''' <summary>
    ''' Always starts from a fresh ADO connection: objCnSrc is reset to Nothing and then recreated,
    ''' so any object the caller passed in is replaced by a new one.
    ''' </summary>
    Public Function OpenDBConnectionEx(ByRef objCnSrc As Object, ByVal strDestDBId As String) As Boolean

        Dim strConString, strFileName As String
        Dim tmpPath As String = String.Empty
        Dim fileName As String = String.Empty

        strConString = ""
        OpenDBConnectionEx = False
        objCnSrc = Nothing

        Try
            objCnSrc = CreateObject("ADODB.Connection")
            ' CurrentAuthMode defaults to WindowsAuthentication, because that enum member is 0, so
            ' SQL logins are used only after the property is set to SQLAuthentication.
            If CurrentAuthMode = AuthenticationMode.SQLAuthentication Then

                ' The connection string builder quotes values that contain separators such as
                ' semicolons, so a password with a semicolon stays a single value.
                Dim csb As New System.Data.OleDb.OleDbConnectionStringBuilder() With {.Provider = "sqloledb", .DataSource = If(strSQLServerName, String.Empty)}
                csb("Initial Catalog") = If(strDestDBId, String.Empty)
                csb("User ID") = If(strSQLServerUserName, String.Empty)
                csb("Password") = If(strSQLServerUserPassword, String.Empty)
                objCnSrc.ConnectionString = csb.ConnectionString

            Else
                If CurrentAuthMode = AuthenticationMode.WindowsAuthentication Then

                    Dim csb As New System.Data.OleDb.OleDbConnectionStringBuilder() With {.Provider = "sqloledb", .DataSource = If(strSQLServerName, String.Empty)}
                    csb("Initial Catalog") = If(strDestDBId, String.Empty)
                    ' SSPI makes the provider use the Windows account of the running process, so
                    ' no user name or password is added.
                    csb("Integrated Security") = "SSPI"
                    objCnSrc.ConnectionString = csb.ConnectionString
                End If
            End If
            objCnSrc.open()
            OpenDBConnectionEx = True
        Catch ex As Exception
            OpenDBConnectionEx = False
            WriteToLog(Err.Number, Err.Description, cn, "OpenDBConnectionEx")
        End Try

    End Function


    ''' <summary>
    ''' Same close-and-release pattern as CloseConnection, but logged under its own local name; the
    ''' Err.Clear calls drop any error left over from earlier code so it is not logged here.
    ''' </summary>
    Public Sub CloseDBConnectionEx(ByRef objCnSrc As Object)

        Const cn As String = "GlobFn::CloseDBConnectionEx"

        On Error GoTo ERRHAND

        Err.Clear()
        If Not objCnSrc Is Nothing Then
            Err.Clear()
            If (objCnSrc.state = 1) Then objCnSrc.Close()
            Err.Clear()
            objCnSrc = Nothing
        End If

        Exit Sub

ERRHAND:
        WriteToLog(Err.Number, Err.Description, cn, "CloseDBConnectionEx")
        Resume Next

    End Sub

    ''' <summary>
    ''' Recordset counterpart of CloseDBConnectionEx; on an error, Resume Next still reaches the
    ''' line that sets the reference to Nothing.
    ''' </summary>
    Public Sub CloseRecordsetEx(ByRef objRsSrc As Object)

        Const cn As String = "GlobFn::CloseRecordsetEx"

        On Error GoTo ERRHAND

        Err.Clear()
        If Not objRsSrc Is Nothing Then
            Err.Clear()
            If objRsSrc.state = 1 Then objRsSrc.Close()
            Err.Clear()
            objRsSrc = Nothing
        End If

        Exit Sub

ERRHAND:
        WriteToLog(Err.Number, Err.Description, cn, "CloseRecordsetEx")
        Resume Next
    End Sub

    ''' <summary>
    ''' Only cells of the Folder Path column are tested, with the column name compared
    ''' case-insensitively; any other column gives False. The return type is undeclared, so under
    ''' Option Strict Off the Boolean comes back as Object.
    ''' </summary>
    Public Function IsListContaningItem(ByVal Input As String, ByVal ItemsList As List(Of String), ByVal columnname As String, ByRef highlightitem As Boolean)
        Dim Item As String
        Dim Isitemcontrained As Boolean = False
        Try
            If String.Equals(columnname, "Folder Path", StringComparison.InvariantCultureIgnoreCase) Then
                If Not IsNothing(ItemsList) Then
                    For Each Item In ItemsList
                        ' The Access is denied entry is matched loosely: an Input such as "Access
                        ' to the path is denied" contains "is denied" and so gives True. Every
                        ' other entry is an ordinal, case-sensitive substring test.
                        If Item = "Access is denied" Then
                            If Input.Contains("is denied") Then
                                Isitemcontrained = True
                                Exit For
                            End If
                        ElseIf Input.Contains(Item) Then
                            Isitemcontrained = True
                            Exit For
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            WriteToLog(Err.Number, Err.Description, "CustomHtml export", "IsListContaningItem")
        End Try
        ' A Nothing Input makes Contains throw; the exception is logged and the result stays
        ' False.
        highlightitem = Isitemcontrained
        Return Isitemcontrained
    End Function

    ''' <summary>
    ''' Tests the Inherited and Security columns with one rule and the Effective Permissions column
    ''' with a slightly wider one; any other column gives False.
    ''' </summary>
    Public Function IsListContaningPermissioons(ByVal Input As String, ByVal ItemsList As List(Of String), ByVal Columnname As String, ByRef highlightitem As Boolean)
        Dim Item As String
        Dim SubItem As String
        Dim Isitemcontrained As Boolean = False
        Try
            If String.Equals(Columnname, "Inherited", StringComparison.InvariantCultureIgnoreCase) Or _
                String.Equals(Columnname, "Security", StringComparison.InvariantCultureIgnoreCase) Then
                If Not IsNothing(ItemsList) Then
                    For Each Item In ItemsList
                        ' For Blocked Inheritance, an Input containing "No" matches. When it does
                        ' not, the loop still runs the plain substring test below for the same
                        ' entry.
                        If Item = "Blocked Inheritance" Then
                            If Input.Contains("No") Then
                                Isitemcontrained = True
                                Exit For
                            End If
                        End If
                        If Input.Contains(Item) Then
                            Isitemcontrained = True
                            Exit For
                        End If
                    Next
                End If
            ElseIf String.Equals(Columnname, "Effective Permissions", StringComparison.InvariantCultureIgnoreCase) Then
                If Not IsNothing(ItemsList) Then
                    For Each SubItem In ItemsList
                        If SubItem = "Blocked Inheritance" Then
                            If Input.Contains("No") Then
                                Isitemcontrained = True
                                Exit For
                            End If
                        End If
                        If Input.Contains(SubItem) Then
                            Isitemcontrained = True
                            Exit For
                        ElseIf String.Equals(Input, SubItem, StringComparison.InvariantCultureIgnoreCase) Then
                            Isitemcontrained = True
                            Exit For
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            WriteToLog(Err.Number, Err.Description, "CustomHtml export", "IsListContaningItem")
        End Try
        highlightitem = Isitemcontrained
        Return Isitemcontrained
    End Function

    ''' <summary>
    ''' Select Case True takes the first case that holds, so errors outrank everything else: flags
    ''' (True, True, True) give the error note. The five cases cover every combination of the three
    ''' flags, so a string is always returned.
    ''' </summary>
    Public Function GetHighlightcomments(ByVal IsErrorhighlighted As Boolean, ByVal IsPermissionsHighlighted As Boolean, _
                                         ByVal IsAccountHighlighted As Boolean) As String
        Dim Highlightcmnts As String = Nothing
        Try
            Select Case True
                Case IsErrorhighlighted = True
                    Highlightcmnts = "Highlighted because of Errors"

                Case IsPermissionsHighlighted = True And IsAccountHighlighted = True
                    Highlightcmnts = "Highlighted because of Permissions or Account status"

                Case IsPermissionsHighlighted = True And IsAccountHighlighted = False
                    Highlightcmnts = "Highlighted because of Permissions"

                Case IsPermissionsHighlighted = False And IsAccountHighlighted = True
                    Highlightcmnts = "Highlighted because of Accounts"

                Case IsErrorhighlighted = False And IsPermissionsHighlighted = False And IsAccountHighlighted = False
                    Highlightcmnts = ""
            End Select

        Catch ex As Exception
            WriteToLog(Err.Number, Err.Description, "CustomHtml export", "GetHighlightcomments")
        End Try

        Return Highlightcmnts
    End Function

    ''' <summary>
    ''' Applies only to the Account Type column. Each of four known entry names, compared
    ''' case-insensitively, stands for a keyword that Input must contain case-sensitively; entries
    ''' with other names never match.
    ''' </summary>
    Public Function IsListContaningselectedAccounts(ByVal Input As String, ByVal ItemsList As List(Of String), ByVal Columnname As String, ByRef highlightitem As Boolean)
        Dim Item As String
        Dim Isitemcontrained As Boolean = False
        Try
            If String.Equals(Columnname, "Account Type", StringComparison.InvariantCultureIgnoreCase) Then
                If Not IsNothing(ItemsList) Then
                    For Each Item In ItemsList
                        If String.Equals(Item, "Unknown Accounts", StringComparison.InvariantCultureIgnoreCase) Then
                            ' Example: entry "expired accounts" with Input "Account Expired"
                            ' matches, but Input "account expired" does not, because Contains is
                            ' case-sensitive.
                            If Input.Contains("Unknown") Then
                                Isitemcontrained = True
                                Exit For
                            End If
                        ElseIf String.Equals(Item, "Expired Accounts", StringComparison.InvariantCultureIgnoreCase) Then
                            If Input.Contains("Expired") Then
                                Isitemcontrained = True
                                Exit For
                            End If
                        ElseIf String.Equals(Item, "Disabled Accounts", StringComparison.InvariantCultureIgnoreCase) Then
                            If Input.Contains("Disabled") Then
                                Isitemcontrained = True
                                Exit For
                            End If
                        ElseIf String.Equals(Item, "Well Known Sid", StringComparison.InvariantCultureIgnoreCase) Then
                            If Input.Contains("Well") Then
                                Isitemcontrained = True
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            WriteToLog(Err.Number, Err.Description, "CustomHtml export", "IsListContaningItem")
        End Try
        highlightitem = Isitemcontrained
        Return Isitemcontrained
    End Function

    ''' <summary>
    ''' Compares a single Item rather than a list, and only when columnname equals ColumnKey,
    ''' ignoring case. A Nothing Item gives False.
    ''' </summary>
    Public Function IsListContaningValueForBackColor(ByVal Input As String, ByVal Item As String, ByVal columnname As String, _
                                                     ByVal ColumnKey As String, _
                                                   ByRef highlightitem As Boolean)
        Dim IsListContaningValue As Boolean = False
        Try
            If String.Equals(columnname, ColumnKey, StringComparison.InvariantCultureIgnoreCase) Then
                If Not IsNothing(Item) Then
                    ' Under Color Type, Yes is matched as a prefix, so an Input such as "Yes
                    ' (inherited)" counts; every other pairing needs the whole value to be equal,
                    ' ignoring case.
                    If (String.Equals(Item, "Yes", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                            String.Equals(ColumnKey, "Color Type", StringComparison.InvariantCultureIgnoreCase)) Then
                        If Input.StartsWith(Item, StringComparison.InvariantCultureIgnoreCase) Then
                            IsListContaningValue = True
                        End If
                    Else
                        If String.Equals(Input, Item, StringComparison.InvariantCultureIgnoreCase) Then
                            IsListContaningValue = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            WriteToLog(Err.Number, ex.Message, "CustomHtml export", "IsListContaningValueForBackColor")
        End Try

        highlightitem = IsListContaningValue
        Return IsListContaningValue
    End Function

    ''' <summary>
    ''' Same shape as IsListContaningValueForBackColor, but the prefix rule applies to Modified
    ''' under Change Type: "Modified - Owner" matches, while "Added" needs an exact case-insensitive
    ''' match.
    ''' </summary>
    Public Function IsListContaningValue(ByVal Input As String, ByVal Item As String, ByVal columnname As String, ByVal Columnkey As String, _
                                         ByRef highlightitem As Boolean)
        Dim blnContainsValue As Boolean = False
        Try
            If String.Equals(columnname, Columnkey, StringComparison.InvariantCultureIgnoreCase) Then
                If Not IsNothing(Item) Then
                    If (String.Equals(Item, "Modified", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                            (String.Equals(Columnkey, "Change Type", StringComparison.InvariantCultureIgnoreCase))) Then
                        If Input.StartsWith(Item, StringComparison.InvariantCultureIgnoreCase) Then
                            blnContainsValue = True
                        End If
                    Else
                        If String.Equals(Input, Item, StringComparison.InvariantCultureIgnoreCase) Then
                            blnContainsValue = True
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            WriteToLog(Err.Number, Err.Description, "CustomHtml export", "IsListContaningValue")
        End Try
        highlightitem = blnContainsValue
        Return blnContainsValue
    End Function

    ''' <summary>
    ''' Prefix test for any column, ignoring case. An empty Item matches every non-Nothing Input,
    ''' because every string starts with the empty string.
    ''' </summary>
    Public Function IsListItemStartsWithValue(ByVal Input As String, ByVal Item As String, ByVal columnname As String, ByVal Columnkey As String, _
                                         ByRef highlightitem As Boolean)
        Dim blnStartsWithValue As Boolean = False
        Try
            If String.Equals(columnname, Columnkey, StringComparison.InvariantCultureIgnoreCase) Then
                If Not IsNothing(Item) Then
                    If Input.StartsWith(Item, StringComparison.InvariantCultureIgnoreCase) Then
                        blnStartsWithValue = True
                    End If
                End If
            End If

        Catch ex As Exception
            WriteToLog(Err.Number, Err.Description, "CustomHtml export", "IsListItemStartsWithValue")
        End Try
        highlightitem = blnStartsWithValue
        Return blnStartsWithValue
    End Function
    ''' <summary>
    ''' Whole-value equality ignoring case, gated on the column matching Columnkey; unlike the two
    ''' value tests above, it has no prefix case.
    ''' </summary>
    Public Function IsValueContainingInListForBackColor(ByVal Input As String, ByVal Item As String, ByVal columnName As String, _
                                                        ByVal Columnkey As String, _
                                                        ByRef highlightitem As Boolean)
        Dim IsValueContalningInList As Boolean = False
        Try
            If String.Equals(columnName, Columnkey, StringComparison.InvariantCultureIgnoreCase) Then
                If Not IsNothing(Item) Then
                    If String.Equals(Item, Input, StringComparison.InvariantCultureIgnoreCase) Then
                        IsValueContalningInList = True
                    End If
                End If
            End If
        Catch ex As Exception
            WriteToLog(Err.Number, Err.Description, "MGlob export", "IsValueContaininginListForBackColor")
        End Try
        highlightitem = IsValueContalningInList
        Return IsValueContalningInList
    End Function


    ''' <summary>
    ''' The numeric values are what CurrentAuthMode holds, and 0 being Windows sets its default.
    ''' </summary>
    Public Enum AuthenticationMode
        WindowsAuthentication = 0
        SQLAuthentication = 1
    End Enum

    Public Property CurrentAuthMode As AuthenticationMode
    Public Property EvalCounter As Long
    Public Property strSqlQuery As String


    Public Property ExcelColumnCount As Integer

    Public Property LicenseType As String

    ''' <summary>
    ''' Export format identifiers compared as plain strings; HTML, CSV, XLS, XLSX and SQL each keep
    ''' a separate constant.
    ''' </summary>
    Public Const HTML_EXPORT As String = "HTML"

    Public Const CSV_EXPORT As String = "CSV"
    Public Const XLS_EXPORTX As String = "XLSX"
    Public Const XLS_EXPORT As String = "XLS"
    Public Const SQL_EXPORT As String = "SQL"

    'Begin WCC 934 for the names PRE & POS
    Public Const PRE_EXCEL As String = "PRE"
    Public Const POS_EXCEL As String = "POS"
    'End WCC 934

End Module
