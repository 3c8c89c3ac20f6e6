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
            List<string> list = new List<string>();
            List<string> list2 = new List<string>();
            for (int i = 0; i <= (gridColumnMapping.Rows.Count - 1); i++)
            {
                try
                {
                    DataGridViewComboBoxCell value = gridColumnMapping.Rows[i].Cells[0] as DataGridViewComboBoxCell;
                    DataGridViewComboBoxCell cell2 = gridColumnMapping.Rows[i].Cells[1] as DataGridViewComboBoxCell;
                    if ((cell2.Value != null) && (value.Value != null))
                    {
                        if (cell2.Value.ToString() != string.Empty)
                        {
                            list.Add(cell2.Value.ToString());
                        }
                        if (value.Value.ToString() != string.Empty)
                        {
                            list2.Add(value.Value.ToString());
                        }
                    }
                }
                catch (Exception ex)
                {
                    PassportHelper.GetInstance().WriteToLog("MappingColumns", "Tab7_ColumnMappings", ex.Message + " i=" + i);
                }
            }
            if ((list.Count == 0) && (list2.Count == 0))
            {
                s = "Select at least one column for mapping";
            }
            if (list.Count != list2.Count)
            {
                s = "Specified mappings not valid";
            }
            if (list.Distinct<string>().Count<string>() != list.Count<string>())
            {
                s = "Specified mappings contains duplicate values";
            }
            if (list2.Distinct<string>().Count<string>() != list2.Count<string>())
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
                    using (OracleConnection connection2 = new OracleConnection(connString))
                    using (OracleCommand command2 = new OracleCommand(selectStatement, connection2))
                    using (OracleDataAdapter adapter2 = new OracleDataAdapter(command2))
                    {
                        connection2.Open();
                        adapter2.Fill(dt);
                        connection2.Close();
                        adapter2.Dispose();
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
                    using (OdbcConnection connection3 = new OdbcConnection(connString))
                    using (OdbcCommand command3 = new OdbcCommand(selectStatement, connection3))
                    using (OdbcDataAdapter adapter3 = new OdbcDataAdapter(command3))
                    {
                        connection3.Open();
                        adapter3.Fill(dt);
                        connection3.Close();
                        adapter3.Dispose();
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
                    OracleCommand command2 = new OracleCommand(selectStatement, this.ora);
                    this.ora.Open();
                    command2.CommandTimeout = 0;
                    this.dr2 = command2.ExecuteReader();
                }
                if (comboBoxDatabaseType.SelectedIndex == 4)
                {
                    connectionString = BuildConnectionString(comboBoxOdbcDriver.Text.Trim());
                    this.con = new OdbcConnection(connectionString);
                    OdbcCommand command3 = new OdbcCommand(selectStatement, this.con);
                    this.con.Open();
                    command3.CommandTimeout = 0;
                    this.dr3 = command3.ExecuteReader();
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
                    SecureString str2 = new SecureString();
                    string str3 = textBoxSitePassword.Text.Trim();
                    for (int i = 0; i < str3.Length; i++)
                    {
                        char ch = str3[i];
                        str2.AppendChar(ch);
                    }
                    _clientContext.Credentials = new SharePointOnlineCredentials(cmbSharePointUserName.Text.Trim(), str2);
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
                            string[] strArray3 = cmbSharePointUserName.Text.Trim().Split(new char[] { '\\' });
                            _clientContext.Credentials = new NetworkCredential(strArray3[1], textBoxSitePassword.Text.Trim(), strArray3[0]);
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
                        ProfileManager manager3 = new ProfileManager();
                        string[] strArray4 = manager3.GetProfiles();
                        if (!manager3.IsProfileExists(cmbSharePointUserName.Text.Trim()))
                        {
                            try
                            {
                                manager3.AddProfile(cmbSharePointUserName.Text.Trim(), textBoxSitePassword.Text.Trim());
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
                List list2 = null;
                list2 = lists.GetByTitle(comboBoxLibrary.Text.Trim());
                _clientContext.Load<List>(list2, new Expression<Func<List, object>>[0]);
                _clientContext.ExecuteQuery();
                DataGridViewComboBoxColumn column = new DataGridViewComboBoxColumn();
                DataGridViewComboBoxColumn column2 = new DataGridViewComboBoxColumn();
                DataGridViewCheckBoxColumn column3 = new DataGridViewCheckBoxColumn();
                column.HeaderText = "SharePoint Library Columns";
                column2.HeaderText = "Data Source Columns";
                column3.HeaderText = "Reference column";
                column.Name = "SPColumn";
                column2.Name = "DBColumn";
                List<string> list = new List<string>();
                List<string> list3 = new List<string>();
                _clientContext.Load<FieldCollection>(list2.Fields, new Expression<Func<FieldCollection, object>>[0]);
                _clientContext.ExecuteQuery();
                foreach (Microsoft.SharePoint.Client.Field field in list2.Fields)
                {
                    try
                    {
                        if (((!field.Hidden && (field.InternalName != "ID")) && (field.InternalName.ToLower() != "attachments")) && ((!field.ReadOnlyField && (field.TypeAsString != "BusinessData")) && (field.FieldTypeKind != FieldType.Computed) && (field.FieldTypeKind != FieldType.ModStat)))
                        {
                            list.Add(string.Format("{0} ({1})", field.Title, field.TypeAsString));
                            column.ValueMember = field.Title;
                        }
                    }
                    catch (Exception exception7)
                    {
                        PassportHelper.GetInstance().WriteToLog("SPFieldsAdd", "rdbExistingList_FieldsAdd", exception7.Message + " Field: " + field.Title);
                    }
                }
                if ((comboBoxDatabaseType.SelectedIndex == 2) || (comboBoxDatabaseType.SelectedIndex == 3))
                {
                    foreach (DataColumn column4 in dataTable.Columns)
                    {
                        try
                        {
                            list3.Add(string.Format("{0} ({1})", column4.ColumnName, column4.DataType.FullName));
                        }
                        catch (Exception exception8)
                        {
                            PassportHelper.GetInstance().WriteToLog("DbColumnsAdd", "DbColumnsAdd_drpDatabases!=4", exception8.Message + " Name: " + column4);
                        }
                    }
                }
                if (comboBoxDatabaseType.SelectedIndex == 0)
                {
                    for (int i = 0; i <= (this.dr1.FieldCount - 1); i++)
                    {
                        list3.Add(string.Format("{0} ({1})", this.dr1.GetName(i), this.dr1.GetDataTypeName(i)));
                    }
                }
                if (comboBoxDatabaseType.SelectedIndex == 1)
                {
                    for (int i = 0; i <= (this.dr2.FieldCount - 1); i++)
                    {
                        list3.Add(string.Format("{0} ({1})", this.dr2.GetName(i), this.dr2.GetDataTypeName(i)));
                    }
                }
                if (comboBoxDatabaseType.SelectedIndex == 4)
                {
                    for (int i = 0; i <= (this.dr3.FieldCount - 1); i++)
                    {
                        list3.Add(string.Format("{0} ({1})", this.dr3.GetName(i), this.dr3.GetDataTypeName(i)));
                    }
                }
                foreach (string str4 in list)
                {
                    column.Items.Add(str4);
                }
                foreach (string str5 in list3)
                {
                    string str6 = str5;
                    column2.Items.Add(str6);
                }
                column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                column2.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                column3.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                column.Width = 250;
                column2.Width = 250;
                column3.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                gridColumnMapping.Columns.Add(column);
                gridColumnMapping.Columns.Add(column2);
                gridColumnMapping.Columns.Add(column3);
                if (isEditMode)
                {
                    mappingDetails(treeSelectedNode);
                }
                DataGridViewTextBoxColumn column5 = new DataGridViewTextBoxColumn();
                DataGridViewComboBoxColumn column6 = new DataGridViewComboBoxColumn();
                DataGridViewComboBoxColumn column7 = new DataGridViewComboBoxColumn();
                column5.HeaderText = "SharePoint Library Columns";
                column6.HeaderText = "Field Type";
                column7.HeaderText = "Data Source Columns";
                column5.Name = "SPColumn";
                column6.Name = "SPColumnType";
                column7.Name = "DBColumn";
                List<string> list4 = new List<string>();
                List<string> list5 = new List<string>();
                string[] strArray5 = new string[] { "Single line of text", "Multiple line of text", "Number", "Date and Time", "Yes/No", "Person Or Group" };
                list5.AddRange(strArray5);
                if ((comboBoxDatabaseType.SelectedIndex == 2) || (comboBoxDatabaseType.SelectedIndex == 3))
                {
                    foreach (DataColumn column8 in dataTable.Columns)
                    {
                        try
                        {
                            list4.Add(string.Format("{0} ({1})", column8.ColumnName, column8.DataType.FullName));
                        }
                        catch (Exception exception9)
                        {
                            PassportHelper.GetInstance().WriteToLog("DbColumnsAdd", "DbColumnsAdd_drpDatabases!=4", exception9.Message + " Name: " + column8);
                        }
                    }
                }
                if (comboBoxDatabaseType.SelectedIndex == 0)
                {
                    for (int i = 0; i <= (this.dr1.FieldCount - 1); i++)
                    {
                        list4.Add(string.Format("{0} ({1})", this.dr1.GetName(i), this.dr1.GetDataTypeName(i)));
                    }
                }
                if (comboBoxDatabaseType.SelectedIndex == 1)
                {
                    for (int i = 0; i <= (this.dr2.FieldCount - 1); i++)
                    {
                        list4.Add(string.Format("{0} ({1})", this.dr2.GetName(i), this.dr2.GetDataTypeName(i)));
                    }
                }
                if (comboBoxDatabaseType.SelectedIndex == 4)
                {
                    for (int i = 0; i <= (this.dr3.FieldCount - 1); i++)
                    {
                        list4.Add(string.Format("{0} ({1})", this.dr3.GetName(i), this.dr3.GetDataTypeName(i)));
                    }
                }
                foreach (string str7 in list4)
                {
                    string str8 = str7;
                    try
                    {
                        column7.Items.Add(str8);
                    }
                    catch (Exception exception10)
                    {
                        PassportHelper.GetInstance().WriteToLog("NewList_DbColumns", "NewList_DbCOlumnsAdd", exception10.Message + " Column: " + str8);
                    }
                }
                foreach (string str9 in list5)
                {
                    try
                    {
                        column6.Items.Add(str9);
                    }
                    catch
                    {
                    }
                }
                gridMetadata.Columns.Add(column5);
                gridMetadata.Columns.Add(column6);
                gridMetadata.Columns.Add(column7);
                column5.Width = 250;
                column6.Width = 150;
                column7.Width = 250;
                column7.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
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
