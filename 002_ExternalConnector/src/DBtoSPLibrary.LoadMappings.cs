namespace ExternalConnector
{
    using Microsoft.SharePoint.Client;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Data.Odbc;
    using System.Data.OracleClient;
    using System.Data.SqlClient;
    using System.Linq;
    using System.Linq.Expressions;
    using System.Net;
    using System.Net.Security;
    using System.Security;
    using System.Windows.Forms;

    public partial class DBtoSPLibrary : System.Windows.Forms.Form
    {
        private string ValidateColumnMappings()
        {
            string s = string.Empty;
            List<string> sourceColumns = new List<string>();
            List<string> libraryColumns = new List<string>();
            for (int i = 0; i <= (gridColumnMapping.Rows.Count - 1); i++)
            {
                try
                {
                    DataGridViewComboBoxCell libraryCell = gridColumnMapping.Rows[i].Cells[0] as DataGridViewComboBoxCell;
                    DataGridViewComboBoxCell sourceCell = gridColumnMapping.Rows[i].Cells[1] as DataGridViewComboBoxCell;
                    if ((sourceCell.Value != null) && (libraryCell.Value != null))
                    {
                        if (sourceCell.Value.ToString() != string.Empty)
                        {
                            sourceColumns.Add(sourceCell.Value.ToString());
                        }
                        if (libraryCell.Value.ToString() != string.Empty)
                        {
                            libraryColumns.Add(libraryCell.Value.ToString());
                        }
                    }
                }
                catch (Exception ex)
                {
                    PassportHelper.GetInstance().WriteToLog("MappingColumns", "Tab7_ColumnMappings", ex.Message + " i=" + i);
                }
            }
            if ((sourceColumns.Count == 0) && (libraryColumns.Count == 0))
            {
                s = "Select at least one column for mapping";
            }
            if (sourceColumns.Count != libraryColumns.Count)
            {
                s = "Specified mappings not valid";
            }
            if (sourceColumns.Distinct<string>().Count<string>() != sourceColumns.Count<string>())
            {
                s = "Specified mappings contains duplicate values";
            }
            if (libraryColumns.Distinct<string>().Count<string>() != libraryColumns.Count<string>())
            {
                s = "Specified mappings contains duplicate values";
            }
            return s;
        }

        public DataTable PullData(string connString, string selectStatement, int sourceIndex)
        {
            DataTable dt = new DataTable();
            try
            {
                if (sourceIndex == 0)
                {
                    using (SqlConnection selectConnection = new SqlConnection(connString))
                    using (SqlCommand selectCommand = new SqlCommand(selectStatement, selectConnection))
                    using (SqlDataAdapter da = new SqlDataAdapter(selectCommand))
                    {
                        selectConnection.Open();
                        da.Fill(dt);
                        selectConnection.Close();
                        da.Dispose();
                    }
                }
                else if (sourceIndex == 1)
                {
                    using (OracleConnection oracleConnection = new OracleConnection(connString))
                    using (OracleCommand oracleCommand = new OracleCommand(selectStatement, oracleConnection))
                    using (OracleDataAdapter oracleAdapter = new OracleDataAdapter(oracleCommand))
                    {
                        oracleConnection.Open();
                        oracleAdapter.Fill(dt);
                        oracleConnection.Close();
                        oracleAdapter.Dispose();
                    }
                }
                else if (sourceIndex == 2)
                {
                    CsvToTable table = new CsvToTable();
                    dt = table.csvImport(connString);
                }
                else if (sourceIndex == 3)
                {
                    XlsxToTable table2 = new XlsxToTable();
                    dt = table2.xlsUpdate(connString);
                }
                else if (sourceIndex == 4)
                {
                    using (OdbcConnection odbcConnection = new OdbcConnection(connString))
                    using (OdbcCommand odbcCommand = new OdbcCommand(selectStatement, odbcConnection))
                    using (OdbcDataAdapter odbcAdapter = new OdbcDataAdapter(odbcCommand))
                    {
                        odbcConnection.Open();
                        odbcAdapter.Fill(dt);
                        odbcConnection.Close();
                        odbcAdapter.Dispose();
                    }
                }
            }
            catch (Exception ex)
            {
                PassportHelper.GetInstance().WriteToLog("PullData", "PullData()", ex.Message);
            }
            return dt;
        }

        private void LoadTaskSettings()
        {
            try
            {
                if (isEditMode)
                {
                    textBoxTaskName.Text = treeSelectedNode;
                    textBoxTaskName.Enabled = false;
                }
                else
                {
                    textBoxTaskName.Text = "";
                }
                if (comboBoxAuthentication.SelectedIndex == 0)
                {
                    textBoxSummarySiteUser.Text = cmbSharePointUserName.Text.Trim();
                }
                if (comboBoxAuthentication.SelectedIndex == 1)
                {
                    textBoxSummarySiteUser.Text = cmbSharePointUserName.Text.Trim();
                }
                if (comboBoxAuthentication.SelectedIndex == 2)
                {
                    textBoxSummarySiteUser.Text = cmbSharePointUserName.Text.Trim();
                }
                if (comboBoxAuthentication.SelectedIndex == 3)
                {
                    textBoxSummarySiteUser.Text = "Use Federated Authentication";
                }
                if (radioButtonWindowsAuthentication.Checked)
                {
                    textBoxSummarySourceUser.Text = cmbSharePointUserName.Text.Trim();
                }
                if (radioButtonSqlAuthentication.Checked)
                {
                    textBoxSummarySourceUser.Text = cmbDatabaseUserName.Text.Trim();
                }
            }
            catch (Exception exception)
            {
                PassportHelper.GetInstance().WriteToLog("FldValidation", "LoadTaskSettings()", exception.Message);
            }
        }

        public void loadMappings()
        {
            Loading loading = new Loading();
            ClientContext _clientContext = null;
            try
            {
                chkMapSameNameColumns.Checked = false;
                gridColumnMapping.Columns.Clear();
                gridMetadata.Columns.Clear();
                string connectionString = string.Empty;
                string selectStatement = string.Empty;
                if (comboBoxDatabaseType.SelectedIndex <= 1)
                {
                    try
                    {
                        if (radioButtonWindowsAuthentication.Checked)
                        {
                            connectionString = string.Format("Data Source={0}; Initial Catalog={1}; Integrated Security=True;", comboBoxServer.Text, comboBoxDatabase.Text.Trim());
                            if (comboBoxDatabaseType.SelectedIndex == 1)
                            {
                                connectionString = string.Format("Data Source={0}; Integrated Security=yes;", comboBoxServer.Text);
                            }
                        }
                        else if (radioButtonSqlAuthentication.Checked)
                        {
                            SqlConnectionStringBuilder sqlBuilder = new SqlConnectionStringBuilder();
                            sqlBuilder.DataSource = comboBoxServer.Text.Trim();
                            sqlBuilder.InitialCatalog = comboBoxDatabase.Text.Trim();
                            sqlBuilder.UserID = cmbDatabaseUserName.Text;
                            sqlBuilder.Password = textBoxSourcePassword.Text;
                            connectionString = sqlBuilder.ConnectionString;
                            if (comboBoxDatabaseType.SelectedIndex == 1)
                            {
                                OracleConnectionStringBuilder orclBuilder = new OracleConnectionStringBuilder();
                                orclBuilder.DataSource = comboBoxServer.Text.Trim();
                                orclBuilder.UserID = cmbDatabaseUserName.Text;
                                orclBuilder.Password = textBoxSourcePassword.Text;
                                connectionString = orclBuilder.ConnectionString;
                            }
                            ProfileManager manager = new ProfileManager();
                            string[] profiles = manager.GetProfiles();
                            if (!manager.IsProfileExists(cmbDatabaseUserName.Text.Trim()))
                            {
                                try
                                {
                                    manager.AddProfile(cmbDatabaseUserName.Text.Trim(), textBoxSourcePassword.Text.Trim());
                                }
                                catch (Exception exception)
                                {
                                    PassportHelper.GetInstance().WriteToLog("LoadMappings", "LoadMappings_AddProfile", exception.Message + " User: " + cmbDatabaseUserName.Text);
                                }
                            }
                        }
                        if (radioButtonManualQuery.Checked)
                        {
                            selectStatement = textBoxQuery.Text.Trim();
                        }
                        else
                        {
                            selectStatement = txtBuiltQuery.Text.Trim();
                        }
                    }
                    catch (Exception exception2)
                    {
                        PassportHelper.GetInstance().WriteToLog("LoadMappings", "LoadMappings_Index<=1", exception2.Message);
                    }
                }
                else if (comboBoxDatabaseType.SelectedIndex == 4)
                {
                    if (radioButtonManualQuery.Checked)
                    {
                        selectStatement = textBoxQuery.Text.Trim();
                    }
                    else
                    {
                        selectStatement = txtBuiltQuery.Text.Trim();
                    }
                    connectionString = BuildConnectionString(comboBoxOdbcDriver.Text);
                }
                DataTable dataTable = new DataTable();
                if ((comboBoxDatabaseType.SelectedIndex == 2) || (comboBoxDatabaseType.SelectedIndex == 3))
                {
                    connectionString = comboBoxServer.Text.Trim();
                    dataTable = PullData(connectionString, selectStatement, comboBoxDatabaseType.SelectedIndex);
                }
                if (comboBoxDatabaseType.SelectedIndex == 0)
                {
                    this.conn = new SqlConnection(connectionString);
                    SqlCommand command = new SqlCommand(selectStatement, this.conn);
                    this.conn.Open();
                    command.CommandTimeout = 0;
                    this.dr1 = command.ExecuteReader();
                }
                if (comboBoxDatabaseType.SelectedIndex == 1)
                {
                    this.ora = new OracleConnection(connectionString);
                    OracleCommand oracleCommand = new OracleCommand(selectStatement, this.ora);
                    this.ora.Open();
                    oracleCommand.CommandTimeout = 0;
                    this.dr2 = oracleCommand.ExecuteReader();
                }
                if (comboBoxDatabaseType.SelectedIndex == 4)
                {
                    connectionString = BuildConnectionString(comboBoxOdbcDriver.Text.Trim());
                    this.con = new OdbcConnection(connectionString);
                    OdbcCommand odbcCommand = new OdbcCommand(selectStatement, this.con);
                    this.con.Open();
                    odbcCommand.CommandTimeout = 0;
                    this.dr3 = odbcCommand.ExecuteReader();
                }
                _clientContext = new ClientContext(textBoxSiteUrl.Text);
                if (comboBoxAuthentication.SelectedIndex == 3)
                {
                    _clientContext.ExecutingWebRequest += delegate(object sender, WebRequestEventArgs e) {
                        e.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                        e.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                        foreach (Cookie cookie in coll)
                        {
                            e.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                        }
                    };
                }
                else if (comboBoxAuthentication.SelectedIndex == 2)
                {
                    SecureString securePassword = new SecureString();
                    string sitePassword = textBoxSitePassword.Text.Trim();
                    for (int i = 0; i < sitePassword.Length; i++)
                    {
                        char ch = sitePassword[i];
                        securePassword.AppendChar(ch);
                    }
                    _clientContext.Credentials = new SharePointOnlineCredentials(cmbSharePointUserName.Text.Trim(), securePassword);
                }
                else if (comboBoxAuthentication.SelectedIndex == 1)
                {
                    _clientContext.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                    _clientContext.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(cmbSharePointUserName.Text.Trim(), textBoxSitePassword.Text.Trim());
                }
                else if (comboBoxAuthentication.SelectedIndex == 0)
                {
                    if (textBoxSitePassword.Text == "StoredCredentials")
                    {
                        _clientContext.Credentials = CredentialCache.DefaultCredentials;
                    }
                    else
                    {
                        if (cmbSharePointUserName.Text.Trim().Contains(@"\"))
                        {
                            string[] userParts = cmbSharePointUserName.Text.Trim().Split(new char[] { '\\' });
                            _clientContext.Credentials = new NetworkCredential(userParts[1], textBoxSitePassword.Text.Trim(), userParts[0]);
                        }
                        else
                        {
                            _clientContext.Credentials = new NetworkCredential(cmbSharePointUserName.Text.Trim(), textBoxSitePassword.Text.Trim());
                        }
                        ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(this.OnRemoteCertificateValidationCallback);
                        try
                        {
                            _clientContext.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>((objsender, obje) => {
                                obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                            });
                        }
                        catch (Exception exception5)
                        {
                            PassportHelper.GetInstance().WriteToLog("DbToSPLibrary", "loadMappings()", exception5.Message);
                        }
                        ProfileManager siteProfileManager = new ProfileManager();
                        string[] siteProfiles = siteProfileManager.GetProfiles();
                        if (!siteProfileManager.IsProfileExists(cmbSharePointUserName.Text.Trim()))
                        {
                            try
                            {
                                siteProfileManager.AddProfile(cmbSharePointUserName.Text.Trim(), textBoxSitePassword.Text.Trim());
                            }
                            catch (Exception exception6)
                            {
                                PassportHelper.GetInstance().WriteToLog("LoadMappings", "LoadMappings_AddProfile", exception6.Message + " User: " + cmbSharePointUserName.Text);
                            }
                        }
                    }
                }
                ListCollection lists = _clientContext.Web.Lists;
                _clientContext.Load<ListCollection>(lists, new Expression<Func<ListCollection, object>>[0]);
                _clientContext.ExecuteQuery();
                List library = null;
                library = lists.GetByTitle(comboBoxLibrary.Text.Trim());
                _clientContext.Load<List>(library, new Expression<Func<List, object>>[0]);
                _clientContext.ExecuteQuery();
                DataGridViewComboBoxColumn columnLibrary = new DataGridViewComboBoxColumn();
                DataGridViewComboBoxColumn columnSource = new DataGridViewComboBoxColumn();
                DataGridViewCheckBoxColumn columnReference = new DataGridViewCheckBoxColumn();
                columnLibrary.HeaderText = "SharePoint Library Columns";
                columnSource.HeaderText = "Data Source Columns";
                columnReference.HeaderText = "Reference column";
                columnLibrary.Name = "SPColumn";
                columnSource.Name = "DBColumn";
                List<string> libraryColumns = new List<string>();
                List<string> sourceColumns = new List<string>();
                _clientContext.Load<FieldCollection>(library.Fields, new Expression<Func<FieldCollection, object>>[0]);
                _clientContext.ExecuteQuery();
                foreach (Microsoft.SharePoint.Client.Field field in library.Fields)
                {
                    try
                    {
                        if (((!field.Hidden && (field.InternalName != "ID")) && (field.InternalName.ToLower() != "attachments")) && ((!field.ReadOnlyField && (field.TypeAsString != "BusinessData")) && (field.FieldTypeKind != FieldType.Computed) && (field.FieldTypeKind != FieldType.ModStat)))
                        {
                            libraryColumns.Add(string.Format("{0} ({1})", field.Title, field.TypeAsString));
                            columnLibrary.ValueMember = field.Title;
                        }
                    }
                    catch (Exception exception7)
                    {
                        PassportHelper.GetInstance().WriteToLog("SPFieldsAdd", "rdbExistingList_FieldsAdd", exception7.Message + " Field: " + field.Title);
                    }
                }
                if ((comboBoxDatabaseType.SelectedIndex == 2) || (comboBoxDatabaseType.SelectedIndex == 3))
                {
                    foreach (DataColumn dataColumn in dataTable.Columns)
                    {
                        try
                        {
                            sourceColumns.Add(string.Format("{0} ({1})", dataColumn.ColumnName, dataColumn.DataType.FullName));
                        }
                        catch (Exception exception8)
                        {
                            PassportHelper.GetInstance().WriteToLog("DbColumnsAdd", "DbColumnsAdd_drpDatabases!=4", exception8.Message + " Name: " + dataColumn);
                        }
                    }
                }
                if (comboBoxDatabaseType.SelectedIndex == 0)
                {
                    for (int i = 0; i <= (this.dr1.FieldCount - 1); i++)
                    {
                        sourceColumns.Add(string.Format("{0} ({1})", this.dr1.GetName(i), this.dr1.GetDataTypeName(i)));
                    }
                }
                if (comboBoxDatabaseType.SelectedIndex == 1)
                {
                    for (int i = 0; i <= (this.dr2.FieldCount - 1); i++)
                    {
                        sourceColumns.Add(string.Format("{0} ({1})", this.dr2.GetName(i), this.dr2.GetDataTypeName(i)));
                    }
                }
                if (comboBoxDatabaseType.SelectedIndex == 4)
                {
                    for (int i = 0; i <= (this.dr3.FieldCount - 1); i++)
                    {
                        sourceColumns.Add(string.Format("{0} ({1})", this.dr3.GetName(i), this.dr3.GetDataTypeName(i)));
                    }
                }
                foreach (string libraryColumn in libraryColumns)
                {
                    columnLibrary.Items.Add(libraryColumn);
                }
                foreach (string sourceColumn in sourceColumns)
                {
                    columnSource.Items.Add(sourceColumn);
                }
                columnLibrary.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                columnSource.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                columnReference.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                columnLibrary.Width = 250;
                columnSource.Width = 250;
                columnReference.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                gridColumnMapping.Columns.Add(columnLibrary);
                gridColumnMapping.Columns.Add(columnSource);
                gridColumnMapping.Columns.Add(columnReference);
                if (isEditMode)
                {
                    mappingDetails(treeSelectedNode);
                }
                DataGridViewTextBoxColumn columnNewName = new DataGridViewTextBoxColumn();
                DataGridViewComboBoxColumn columnFieldType = new DataGridViewComboBoxColumn();
                DataGridViewComboBoxColumn columnNewSource = new DataGridViewComboBoxColumn();
                columnNewName.HeaderText = "SharePoint Library Columns";
                columnFieldType.HeaderText = "Field Type";
                columnNewSource.HeaderText = "Data Source Columns";
                columnNewName.Name = "SPColumn";
                columnFieldType.Name = "SPColumnType";
                columnNewSource.Name = "DBColumn";
                List<string> newColumnSources = new List<string>();
                List<string> fieldTypes = new List<string>();
                string[] fieldTypeNames = new string[] { "Single line of text", "Multiple line of text", "Number", "Date and Time", "Yes/No", "Person Or Group" };
                fieldTypes.AddRange(fieldTypeNames);
                if ((comboBoxDatabaseType.SelectedIndex == 2) || (comboBoxDatabaseType.SelectedIndex == 3))
                {
                    foreach (DataColumn dataColumn in dataTable.Columns)
                    {
                        try
                        {
                            newColumnSources.Add(string.Format("{0} ({1})", dataColumn.ColumnName, dataColumn.DataType.FullName));
                        }
                        catch (Exception exception9)
                        {
                            PassportHelper.GetInstance().WriteToLog("DbColumnsAdd", "DbColumnsAdd_drpDatabases!=4", exception9.Message + " Name: " + dataColumn);
                        }
                    }
                }
                if (comboBoxDatabaseType.SelectedIndex == 0)
                {
                    for (int i = 0; i <= (this.dr1.FieldCount - 1); i++)
                    {
                        newColumnSources.Add(string.Format("{0} ({1})", this.dr1.GetName(i), this.dr1.GetDataTypeName(i)));
                    }
                }
                if (comboBoxDatabaseType.SelectedIndex == 1)
                {
                    for (int i = 0; i <= (this.dr2.FieldCount - 1); i++)
                    {
                        newColumnSources.Add(string.Format("{0} ({1})", this.dr2.GetName(i), this.dr2.GetDataTypeName(i)));
                    }
                }
                if (comboBoxDatabaseType.SelectedIndex == 4)
                {
                    for (int i = 0; i <= (this.dr3.FieldCount - 1); i++)
                    {
                        newColumnSources.Add(string.Format("{0} ({1})", this.dr3.GetName(i), this.dr3.GetDataTypeName(i)));
                    }
                }
                foreach (string newSourceColumn in newColumnSources)
                {
                    string newSourceColumnName = newSourceColumn;
                    try
                    {
                        columnNewSource.Items.Add(newSourceColumnName);
                    }
                    catch (Exception exception10)
                    {
                        PassportHelper.GetInstance().WriteToLog("NewList_DbColumns", "NewList_DbCOlumnsAdd", exception10.Message + " Column: " + newSourceColumnName);
                    }
                }
                foreach (string fieldType in fieldTypes)
                {
                    try
                    {
                        columnFieldType.Items.Add(fieldType);
                    }
                    catch
                    {
                    }
                }
                gridMetadata.Columns.Add(columnNewName);
                gridMetadata.Columns.Add(columnFieldType);
                gridMetadata.Columns.Add(columnNewSource);
                columnNewName.Width = 250;
                columnFieldType.Width = 150;
                columnNewSource.Width = 250;
                columnNewSource.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            }
            catch (Exception exception11)
            {
                PassportHelper.GetInstance().WriteToLog("LoadMappings", "LoadColumnMappings", exception11.Message);
                MessageBox.Show(exception11.Message);
            }
            finally
            {
                if (_clientContext != null) _clientContext.Dispose();
            }
        }
    }
}
