''' <summary>
''' A Windows Forms dialog that gathers the export folder, file name, format and layout, and writes
''' them into the ExportSettingsInfo object handed to its constructor. On load it fills the format
''' list and prefills the fields from those settings through LoadExportDetails, and changing the
''' format shows or hides the related inputs. The OK handler checks the path, the file name and, for
''' MDB, the table name in a fixed order, and can add a timestamped subfolder. It then writes the
''' choices back into the shared settings object and asks before replacing an existing file. For an
''' existing Access file it asks about the table instead, using TableExists and OverWriteTable,
''' which work through late-bound ADO and ADOX COM objects. The choices leave the form only through
''' that settings object and the form's DialogResult.
''' </summary>
Public Class ExportOptions

    ''' <summary>
    ''' Passed to WriteToLog as the source name, so every log entry from this form can be traced
    ''' back to it.
    ''' </summary>
    Dim ProductName As String = "Pelvera.ReportServices - frmExportOptions"
    Dim strNewTableName As String = ""
    Dim strTempTableName As String = ""
    ''' <summary>
    ''' Copied into txtTableName when the format switches to MDB; nothing in this class assigns it
    ''' beyond its empty start value.
    ''' </summary>
    Dim strOrgTableName As String = ""
    ''' <summary>
    ''' Set by LoadExportDetails from the saved report name and used to prefill the file name box.
    ''' </summary>
    Dim DefaultName As String = ""
    Dim DefaultPath As String = ""
    ''' <summary>
    ''' Holds the settings the form both reads and overwrites. Because properties are assigned on it
    ''' directly, it is a reference type, so the object the caller passed in is the one that
    ''' receives the changes.
    ''' </summary>
    Public Property _exporSettingsInfo As ExportSettingsInfo

    ''' <summary>
    ''' The settings are stored only after InitializeComponent. Load and LoadExportDetails read
    ''' them, so a Nothing argument makes setup fail inside their Try blocks.
    ''' </summary>
    Public Sub New(ByVal exportSettings As ExportSettingsInfo)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        '
        _exporSettingsInfo = exportSettings
    End Sub

    ''' <summary>
    ''' The format list must be filled before LoadExportDetails runs, because that method picks a
    ''' saved format from the list and falls back to Items(0).
    ''' </summary>
    Private Sub frmExportOptions_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            cmbFileType.Items.Clear()
            cmbFileType.Items.Add("HTML")
            cmbFileType.Items.Add("CSV")
            cmbFileType.Items.Add("XLSX")
            If _exporSettingsInfo.IncludeSQLFormat Then
                cmbFileType.Items.Add("SQL")
            End If
            LoadExportDetails("", "")
        Catch excep As Exception
            ' A failure is only logged, so the form still opens with whatever setup was completed
            ' before the error.
            WriteToLog(Err.Number.ToString(), excep.Message, ProductName, "Load")
        End Try
    End Sub

    ''' <summary>
    ''' Each check shows a warning, focuses the field at fault and exits, which leaves the dialog
    ''' open for the user to correct it. Later checks run only once earlier ones pass.
    ''' </summary>
    Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim i As Integer
        Dim strFileName As String = ""
        Dim strFileType As String = ""
        Dim strFilePath As String = ""
        Dim userTableName As String = ""
        Dim strInvalidChars As String = ""

        ' These are the characters Windows rejects in file names. The Access set blocks characters
        ' that are invalid in Jet table names, and the third set adds the semicolon.
        Const WIN_INVALID_CHARS As String = "/\|<>*?:" & """"
        Const ACC_INVALID_CHARS As String = "`![]'.""" 'Including the single-quote
        Const OTHER_INVALID_CHARS As String = "/\|<>*?:;" & """"
        Dim msg As String = ""
        Try
            strFileName = Trim(txtFileName.Text)
            strFileType = cmbFileType.Text
            strFilePath = Trim(txtPath.Text)
            userTableName = Trim(txtTableName.Text)

            ' Only one trailing backslash is removed, so joining with "\" later gives a single
            ' separator. For example, "C:\Out\" becomes "C:\Out".
            If strFilePath.EndsWith("\") Then
                strFilePath = Mid(strFilePath, 1, Len(strFilePath) - 1)
            End If

            If strFilePath = "" Then
                System.Windows.Forms.MessageBox.Show("Specify a valid export path.", mGlob.ProductShortName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtPath.Focus()
                Exit Sub
            End If

            ' The folder must already exist unless the timestamp option adds a subfolder, which is
            ' created further down.
            If Not System.IO.Directory.Exists(strFilePath) Then
                System.Windows.Forms.MessageBox.Show("The given export path does not exist. Select or enter a valid export path.", mGlob.ProductShortName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtPath.Focus()
                Exit Sub
            End If

            If strFileName = "" Then
                System.Windows.Forms.MessageBox.Show("Specify a valid file name.", mGlob.ProductShortName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtFileName.Focus()
                Exit Sub
            ElseIf (Len(strFileName)) > 100 Then
                System.Windows.Forms.MessageBox.Show("The file name you specified is invalid or too long.", mGlob.ProductShortName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtFileName.Focus()
                Exit Sub
            End If

            ' Mid is 1-based, so each pass tests one character of the set with InStr. A tab
            ' anywhere in the name is rejected on every pass.
            If strFileType <> "MDB" Then
                For i = 1 To Len(WIN_INVALID_CHARS)
                    If InStr(strFileName, Mid(WIN_INVALID_CHARS, i, 1)) <> 0 Or InStr(strFileName, vbTab) > 0 Then
                        System.Windows.Forms.MessageBox.Show("File Name cannot contain the following characters: " & vbNewLine & WIN_INVALID_CHARS, mGlob.ProductShortName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        txtFileName.Focus()
                        Exit Sub
                    End If
                Next i
            Else
                For i = 1 To Len(OTHER_INVALID_CHARS)
                    If InStr(strFileName, Mid(OTHER_INVALID_CHARS, i, 1)) <> 0 Or InStr(strFileName, vbTab) > 0 Then
                        System.Windows.Forms.MessageBox.Show("File Name cannot contain the following characters: " & vbNewLine & OTHER_INVALID_CHARS, mGlob.ProductShortName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        txtFileName.Focus()
                        Exit Sub
                    End If
                Next i
            End If

            ' Only an Access target needs a table name. It must be non-empty, free of the Access
            ' characters and at most 50 characters long.
            If strFileType = "MDB" Then
                If userTableName = "" Then
                    System.Windows.Forms.MessageBox.Show("Specify a valid table name.", mGlob.Productname, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtTableName.Focus()
                    Exit Sub
                End If
                Dim l As Integer
                Dim tablename As String
                tablename = userTableName
                '1. check for invalid characters for the table name.
                For l = 1 To Len(ACC_INVALID_CHARS)
                    If InStr(tablename, Mid(ACC_INVALID_CHARS, l, 1)) <> 0 Or InStr(tablename, vbTab) > 0 Then
                        System.Windows.Forms.MessageBox.Show("Table Name cannot contain the following characters: " & vbNewLine & ACC_INVALID_CHARS, mGlob.ProductShortName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        txtTableName.Focus()
                        Exit Sub
                    End If
                Next l
                If userTableName.Length > 50 Then
                    System.Windows.Forms.MessageBox.Show("Table name cannot exceed 50 characters. Specify a different name.", mGlob.ProductShortName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtTableName.Focus()
                    Exit Sub
                End If
            End If
            If chkExporttoTimeStampFolder.Checked Then
                ' Year.ToString("00") keeps all four digits, and the other parts are padded to
                ' two, giving a folder name shaped like "yyyy-MM-dd HH.mm.ss". Dots stand in
                ' for colons because Windows does not allow a colon in a folder name. Now is
                ' read once for all parts.
                Dim dtNow As System.DateTime = System.DateTime.Now
                strFilePath = strFilePath & "\" & dtNow.Year.ToString("00") & "-" & dtNow.Month.ToString("00") & "-" & dtNow.Day.ToString("00") & " " & dtNow.Hour.ToString("00") & "." & dtNow.Minute.ToString("00") & "." & dtNow.Second.ToString("00")
                ' For SQL the timestamp folder name is still added to the path, but the folder
                ' itself is not created. The comparison ignores case.
                If Not String.Equals(strFileType, "SQL", StringComparison.InvariantCultureIgnoreCase) Then
                    If Not System.IO.Directory.Exists(strFilePath) Then
                        System.IO.Directory.CreateDirectory(strFilePath)
                    End If
                End If
            End If
            Dim pathToFile As String
            pathToFile = ""

            ' The settings object is updated here, before the existence checks. If the user then
            ' declines to replace a file, the object already holds these values while the dialog
            ' stays open.
            _exporSettingsInfo.ApplicationDirectoryPath = strFilePath
            _exporSettingsInfo.ReportName = strFileName
            _exporSettingsInfo.XLSVersion = cmbExcelVersion.Text
            _exporSettingsInfo.ExportFormat = strFileType
            ' The format text becomes the extension as written. For example, path "C:\Out", name
            ' "Sales" and type "XLSX" give "C:\Out\Sales.XLSX".
            pathToFile = strFilePath & "\" & strFileName & "." & strFileType

            If System.IO.File.Exists(pathToFile) Then
                Select Case strFileType
                    ' For an existing Access file, only an existing table with the same name
                    ' triggers a prompt. A new table in an existing file goes ahead without
                    ' asking.
                    Case "MDB"
                        If TableExists(pathToFile, userTableName) Then
                            If System.Windows.Forms.MessageBox.Show("A table with the name " & Quotes(userTableName) & " already exists. Do you want to replace it?", mGlob.ProductShortName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
                                txtTableName.Focus()
                                Exit Sub
                            Else
                                ' If dropping the table fails, OverWriteTable has already shown
                                ' the error, so the dialog just stays open on the table name.
                                If Not OverWriteTable(pathToFile, userTableName) Then
                                    txtTableName.Focus()
                                    Exit Sub
                                End If
                            End If
                        End If
                    Case Else
                        ' Declining keeps the dialog open without moving focus, so the user can
                        ' change the name or folder.
                        If System.Windows.Forms.MessageBox.Show("A file with the name " & Quotes(strFileName & "." & strFileType) & " already exists in the given path. Would you like to replace it?", mGlob.ProductShortName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
                            Exit Sub
                        End If
                End Select
            End If

            Cursor = Cursors.WaitCursor

            ' Setting DialogResult on a modal form also marks it to close. Close is called
            ' explicitly after IsSingleRow is stored.
            DialogResult = DialogResult.OK

            Cursor = Cursors.Default

            ' IsSingleRow is true only when the row-data option is chosen. LoadExportDetails
            ' checks the section option by default.
            If rdoRowData.Checked Then
                _exporSettingsInfo.IsSingleRow = True
            Else
                _exporSettingsInfo.IsSingleRow = False
            End If

            Me.Close()
        Catch excep As Exception
            ' Any unexpected error is logged, and the form closes reporting Cancel rather than OK.
            WriteToLog(CStr(Err.Number), Err.Description, ProductName, "cmdOk_Click")
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Adds a rule to the folder's existing access list that grants the Everyone group (WorldSid)
    ''' full control. InheritOnly with container and object inheritance makes the rule apply to
    ''' subfolders and files under the folder, but not to the folder itself.
    ''' </summary>
    Sub AddDirectorySecurity(ByRef folderPath As String)
        ' Get a DirectoryInfo object.
        Dim dInfo As New System.IO.DirectoryInfo(folderPath)

        ' Get a DirectorySecurity object that represents the 
        ' current security settings.
        Dim dSecurity As System.Security.AccessControl.DirectorySecurity = dInfo.GetAccessControl()

        ' Add the FileSystemAccessRule to the security settings.
        Dim userAccessRule As New System.Security.AccessControl.FileSystemAccessRule(New System.Security.Principal.SecurityIdentifier(System.Security.Principal.WellKnownSidType.WorldSid, Nothing), System.Security.AccessControl.FileSystemRights.FullControl, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.InheritOnly, System.Security.AccessControl.AccessControlType.Allow)
        dSecurity.AddAccessRule(userAccessRule)
        ' Set the new access settings.
        dInfo.SetAccessControl(dSecurity)
    End Sub

    ''' <summary>
    ''' If the user cancels the folder picker, the typed path is left unchanged. Focus then moves to
    ''' the OK button either way.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
        FolderBrowserDialog1.Description = "Select the destination folder to export the data."
        If FolderBrowserDialog1.ShowDialog = DialogResult.OK Then
            txtPath.Text = FolderBrowserDialog1.SelectedPath
        End If
        cmdOk.Select()
    End Sub

    ''' <summary>
    ''' Closing a modal form this way reports DialogResult.Cancel, so none of the settings written
    ''' by the OK handler are changed.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Try
            Close()
        Catch excep As Exception
            WriteToLog(Err.Number.ToString(), excep.Message, ProductName, "CmdCancel_Click")
        End Try
    End Sub

    ''' <summary>
    ''' The table name box is hidden in every branch. The Excel version picker appears only when the
    ''' text is "XLS". SQL disables the path, browse and file name inputs, but their text is still
    ''' checked by the OK handler.
    ''' </summary>
    Private Sub cmbFileType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFileType.SelectedIndexChanged
        If cmbFileType.Text = "MDB" Then
            lblTableName.Visible = False
            txtTableName.Visible = False
            txtTableName.Text = strOrgTableName
        ElseIf cmbFileType.Text = "XLS" Then
            lblExcelVersion.Visible = True
            cmbExcelVersion.Visible = True
            ' Needs at least one item in cmbExcelVersion, otherwise Items(0) throws.
            cmbExcelVersion.Text = cmbExcelVersion.Items.Item(0).ToString()
        Else
            lblTableName.Visible = False
            txtTableName.Visible = False
            txtTableName.Text = ""
            lblExcelVersion.Visible = False
            cmbExcelVersion.Visible = False
        End If
        If cmbFileType.Text = "SQL" Then
            txtPath.Enabled = False
            cmdBrowse.Enabled = False
            txtFileName.Enabled = False
            chkExporttoTimeStampFolder.Visible = False
        Else
            txtPath.Enabled = True
            cmdBrowse.Enabled = True
            txtFileName.Enabled = True
            chkExporttoTimeStampFolder.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the file through a Jet 4.0 ADODB connection, attaches it to an ADOX catalog and scans
    ''' its tables. Only entries whose Type is "TABLE" are compared, which skips views and system
    ''' tables. It returns False for an empty path or any error, and errors are both shown and
    ''' logged.
    ''' </summary>
    Private Function TableExists(ByVal Path_To_File As String, ByVal TableName As String) As Boolean
        Dim flag As Boolean = False
        Dim objCat As Object = Nothing
        Dim objTable As Object = Nothing
        Dim conn As Object = Nothing

        Try
            objCat = CreateObject("ADOX.Catalog")
            objTable = CreateObject("ADOX.Table")
            conn = CreateObject("ADODB.Connection")

            TableExists = False
            ' The function value was already set to False, so this early exit returns False. The
            ' Finally block still runs.
            If Len(Path_To_File) = 0 Then Exit Function
            ' The connection string builder handles quoting of the file path, so paths with spaces
            ' or semicolons do not break the string.
            conn.Open(New System.Data.OleDb.OleDbConnectionStringBuilder() With {.Provider = "Microsoft.Jet.OLEDB.4.0", .DataSource = Path_To_File}.ConnectionString)

            If Not conn Is Nothing Then
                ' A state of 1 is ADO's open state. The catalog is queried only on a live
                ' connection.
                If conn.state = 1 Then
                    If Not (objCat Is Nothing) Then
                        objCat.ActiveConnection = conn
                    End If

                    If Not objTable Is Nothing Then
                        ' The loop variable reuses objTable, so the ADOX.Table created above is
                        ' replaced on the first pass.
                        For Each objTable In objCat.Tables
                            If objTable.Type = "TABLE" Then
                                If objTable.Name = TableName Then
                                    flag = True
                                End If
                            End If
                        Next
                    End If

                    conn.close()
                End If
            End If

        Catch Excep As Exception
            flag = False
            System.Windows.Forms.MessageBox.Show("The following error occurred while examining " & Quotes(Path_To_File) & ": " & vbNewLine & vbNewLine & Excep.Message, mGlob.Productname, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim anumber As Integer
            anumber = Err.Number
            WriteToLog(anumber.ToString, "The following error occurred while examining " & Quotes(Path_To_File) & ": " & vbNewLine & vbNewLine & Excep.Message, ProductName, "TableExists")
        Finally
            If Not objCat Is Nothing Then
                objCat = Nothing
            End If
            If Not conn Is Nothing Then
                conn = Nothing
            End If
            If Not objTable Is Nothing Then
                objTable = Nothing
            End If
        End Try

        ' The result is taken from flag after Finally, so both the normal path and the error path
        ' end here.
        TableExists = flag
    End Function

    ''' <summary>
    ''' Drops the named table so the export can recreate it. It returns True only when the DROP
    ''' statement ran without error, and it reports errors in a message box.
    ''' </summary>
    Private Function OverWriteTable(ByVal Path_To_File As String, ByVal TableName As String) As Boolean
        Dim objTable As Object = Nothing
        Dim conn As Object = Nothing
        Dim flag As Boolean = False

        Try
            objTable = CreateObject("ADOX.Table")
            conn = CreateObject("ADODB.Connection")

            flag = False

            If Len(Path_To_File) = 0 Then Exit Function
            conn.Open(New System.Data.OleDb.OleDbConnectionStringBuilder() With {.Provider = "Microsoft.Jet.OLEDB.4.0", .DataSource = Path_To_File}.ConnectionString)

            If Not conn Is Nothing Then
                If conn.state = 1 Then
                    ' Closing brackets in the name are doubled so the name stays inside one
                    ' bracketed identifier. For example, "Q1]x" becomes "[Q1]]x]".
                    conn.execute("Drop table [" & Replace(TableName, "]", "]]") & "]")
                    conn.close()
                    flag = True
                End If
            Else
                System.Windows.Forms.MessageBox.Show("Unable to open " & Quotes(Path_To_File), mGlob.Productname, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                flag = False
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("The following error occurred while overwriting " & Quotes(TableName) & ": " & vbNewLine & vbNewLine & ex.Message, mGlob.Productname, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            flag = False
        Finally
            If Not conn Is Nothing Then
                conn = Nothing
            End If
            If Not objTable Is Nothing Then
                objTable = Nothing
            End If
        End Try

        OverWriteTable = flag
    End Function

    ''' <summary>
    ''' Wraps the value in single quotes and doubles any quote inside it. For example, Bob's becomes
    ''' 'Bob''s'. It is used here to build user messages, and it needs a non-Nothing value.
    ''' </summary>
    Function Quotes(ByVal data As Object) As String
        Quotes = "'" + (data.ToString()).Replace("'", "''") + "'"
    End Function

    ''' <summary>
    ''' Both parameters are left unread. All defaults come from the settings object, and it must run
    ''' after the format list is filled.
    ''' </summary>
    Public Sub LoadExportDetails(ByVal FileName As String, ByVal ReportName As String)
        Try

            ' A Nothing ReportName throws here. The error is logged, and the rest of the setup
            ' below is skipped.
            If _exporSettingsInfo.ReportName.ToString() <> "" Then
                DefaultName = _exporSettingsInfo.ReportName.ToString()
            Else
                DefaultName = ""
            End If

            ' Makes sure the default path ends in an Export folder. For example, "C:\App" becomes
            ' "C:\App\Export", and "C:\App\Export" is kept as is. The check is case-sensitive, so
            ' "C:\App\export" becomes "C:\App\export\Export".
            If Not _exporSettingsInfo.ApplicationDirectoryPath.EndsWith("\Export") Then
                DefaultPath = System.IO.Path.Combine(_exporSettingsInfo.ApplicationDirectoryPath, "Export")
            Else
                DefaultPath = _exporSettingsInfo.ApplicationDirectoryPath
            End If
            txtPath.Text = DefaultPath
            If DefaultName <> "" Then
                txtFileName.Text = DefaultName
            End If
            ' A saved format is selected only if it is in the list. With no saved format, or one
            ' not in the list, the first item (HTML) is used. Changing the selection runs
            ' cmbFileType_SelectedIndexChanged, which sets which controls are shown.
            If Not String.IsNullOrEmpty(_exporSettingsInfo.ExportFormat) Then
                If cmbFileType.Items.Contains(_exporSettingsInfo.ExportFormat) Then
                    cmbFileType.Text = _exporSettingsInfo.ExportFormat
                Else
                    cmbFileType.Text = cmbFileType.Items(0).ToString
                End If
            Else
                cmbFileType.Text = cmbFileType.Items(0).ToString
            End If
            ' Creates the default folder here, so the OK handler's existence check passes when the
            ' user keeps the default path.
            If Not System.IO.Directory.Exists(txtPath.Text) Then
                System.IO.Directory.CreateDirectory(txtPath.Text)
            End If
            lblEvalInfo.Visible = False
            ' Evaluation builds always show the record limit. NFR and Consulting licences show it
            ' unless the count is -1. In every other case the note is hidden and the form shrinks
            ' by the note's height plus 5 pixels.
            If _exporSettingsInfo.IsEval Then
                txtEvalInfo.Text = "Note: This evaluation version exports only " & _exporSettingsInfo.MaxEvalRecordCount & " records."

            Else
                If _exporSettingsInfo.LicenseType = "NFR License" Or _exporSettingsInfo.LicenseType = "Consulting License" Then
                    If Not _exporSettingsInfo.MaxEvalRecordCount = -1 Then
                        txtEvalInfo.Text = "Note: This " + _exporSettingsInfo.LicenseType + " version exports only " & _exporSettingsInfo.MaxEvalRecordCount & " records."
                    Else
                        txtEvalInfo.Visible = False
                        Me.Height = Me.Height - txtEvalInfo.Height - 5

                    End If
                Else
                    txtEvalInfo.Visible = False
                    Me.Height = Me.Height - txtEvalInfo.Height - 5
                End If
            End If
            ' When the layout choice is hidden, the form shrinks by the group's height plus 5
            ' pixels, and the controls below it move up to fixed positions to close the gap.
            If _exporSettingsInfo.IncludeRecordFormat Then
                grpReportFormat.Visible = True
                rdoRowData.Visible = True
                rdoSection.Visible = True
                rdoSection.Checked = True
            Else
                grpReportFormat.Visible = False
                rdoRowData.Visible = False
                rdoSection.Visible = False
                Me.Height = Me.Height - grpReportFormat.Height - 5
                chkExporttoTimeStampFolder.Location = New Point(3, 138)
                grpSep1.Location = New Point(3, 154)
                lblEvalInfo.Location = New Point(8, 164)
            End If
        Catch ex As Exception
            Dim Number As Integer
            Number = Err.Number
            ' The method name comes from reflection, so the log entry names LoadExportDetails.
            WriteToLog(Number.ToString(), ex.Message, ProductName, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

End Class
