using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Data.OleDb;
using System.Data.Odbc;
using System.Data.SqlClient;
using System.Data;
using System.Data.OracleClient;
using System.Net;
using Microsoft.SharePoint.Client;
using System.Linq.Expressions;
using System.Security;
using Microsoft.VisualBasic;
using System.Xml.Linq;
using System.Net.Security;

namespace ExternalConnector
{
    public partial class SPToDataSource : Form
    {
  
        public void loadMappings()
        {
            try
            {
                chkAutoSrcMappings.Checked = false;
                this.dgvDataMappings.Columns.Clear();              
                string connString = string.Empty;                                                    
                string selectStatement = string.Empty;
                if (drpdbConnector.SelectedIndex == 0)
                {
                    try
                    {
                        if (rdbWindowsAuth.Checked)
                        {
                            connString = string.Format("Data Source={0}; Initial Catalog={1}; Integrated Security=True;", txtDataSource.Text, drpDatabases.SelectedItem);
                        }
                        else if (rdbSqlAuth.Checked)
                        {
                            connString = new SqlConnectionStringBuilder { DataSource = txtDataSource.Text.Trim(), InitialCatalog = Convert.ToString(drpDatabases.SelectedItem), UserID = txtUsername.Text, Password = txtPassword.Text }.ConnectionString;
                            // Load Username and Password from Custom Credentials Managment file.
                            ProfileManager pm = new ProfileManager();
                            string[] keys = pm.GetProfiles();
                            if (!pm.IsProfileExists(txtUsername.Text.Trim()))
                            {
                                try
                                {
                                    pm.AddProfile(txtUsername.Text.Trim(), txtPassword.Text.Trim());
                                }
                                catch (Exception Exa) { Logger.WriteToLog("LoadMappings", "LoadMappings_AddProfile", Exa.Message + " User: " + txtUsername.Text); }
                            }
                        }
                        selectStatement = string.Format("select * from [{0}]", drpTables.Text.Trim());
                    }
                    catch (Exception Exa) { Logger.WriteToLog("LoadMappings", "LoadMappings_Index<=1", Exa.Message); }
                }
                else if (drpdbConnector.SelectedIndex == 1)
                {
                    try
                    {
                        if (rdbWindowsAuth.Checked)
                        {
                            OracleConnectionStringBuilder oraBuilder = new OracleConnectionStringBuilder();
                            oraBuilder.DataSource = txtDataSource.Text.Trim();
                            oraBuilder.IntegratedSecurity = true;
                            connString = oraBuilder.ConnectionString;
                        }
                        else if (rdbSqlAuth.Checked)
                        {
                            OracleConnectionStringBuilder oraBuilder = new OracleConnectionStringBuilder();
                            oraBuilder.DataSource = txtDataSource.Text.Trim();
                            oraBuilder.IntegratedSecurity = false;
                            oraBuilder.UserID = txtUsername.Text.Trim();
                            oraBuilder.Password = txtPassword.Text.Trim();
                            connString = oraBuilder.ConnectionString;
                            // Load Username and Password from Custom Credentials Managment file.
                            ProfileManager pm = new ProfileManager();
                            string[] keys = pm.GetProfiles();
                            if (!pm.IsProfileExists(txtUsername.Text.Trim()))
                            {
                                try
                                {
                                    pm.AddProfile(txtUsername.Text.Trim(), txtPassword.Text.Trim());
                                }
                                catch (Exception Exa) { Logger.WriteToLog("LoadMappings", "LoadMappings_AddProfile", Exa.Message + " User: " + txtUsername.Text); }
                            }
                        }
                        selectStatement = string.Format("select * from \"{0}\"", drpTables.Text.Trim());
                    }
                    catch (Exception Exa) { Logger.WriteToLog("LoadMappings", "LoadMappings_Index<=1", Exa.Message); }
                }
                // ODBC
                else if (drpdbConnector.SelectedIndex == 4)
                {
                    connString = GetODBCConnStr(drpODBCConnections.Text);
                    if (connString.ToLower().Contains("mysql odbc"))
                    {
                        selectStatement = string.Format("select * from {0}.{1}", drpDatabases.Text.Trim(), drpTables.Text.Trim());
                    }
                    else
                    {
                        selectStatement = string.Format("select * from [{0}]", drpTables.Text.Trim());
                    }
                }

                DataTable table = new DataTable();
                if (drpdbConnector.SelectedIndex == 2 || drpdbConnector.SelectedIndex == 3)
                {
                    connString = txtDataSource.Text.Trim();                    
                    
                }              
                QueryStatement = selectStatement;
                ConnectionString = connString;
                table = PullData(connString, selectStatement, drpdbConnector.SelectedIndex);
                using (ClientContext clientContext = new ClientContext(txtSiteCollection.Text))
                {
                if (drpAuthentication.SelectedIndex == 3)
                {
                    clientContext.ExecutingWebRequest += (object sender, WebRequestEventArgs e) =>
                    {
                        e.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                        e.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                        foreach (Cookie cookie in coll)
                        {
                            e.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                        }
                    };
                }
                else if (drpAuthentication.SelectedIndex == 2)
                {
                    SecureString passWord = new SecureString();
                    string initPassword = txtPass.Text.Trim();
                    foreach (char c in initPassword.ToCharArray()) passWord.AppendChar(c);
                    clientContext.Credentials = new SharePointOnlineCredentials(drpLoginName.Text.Trim(), passWord);
                }
                else if (drpAuthentication.SelectedIndex == 1)
                {
                    clientContext.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                    clientContext.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(drpLoginName.Text.Trim(), txtPass.Text.Trim());
                }
                else if (drpAuthentication.SelectedIndex == 0)
                {
                    if (txtPass.Text == "StoredCredentials")
                    {
                        clientContext.Credentials = CredentialCache.DefaultCredentials;
                    }
                    else
                    {
                        if (drpLoginName.Text.Trim().Contains("\\"))
                        {
                            string[] spUser;
                            spUser = drpLoginName.Text.Trim().Split('\\');
                            clientContext.Credentials = new NetworkCredential(spUser[1], txtPass.Text.Trim(), spUser[0]);                                                        																		   
                        }
                        else
                        {
                            clientContext.Credentials = new NetworkCredential(drpLoginName.Text.Trim(), txtPass.Text.Trim());
                        }
                        ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(ValidateServerCertificate);
                        try
                        {
                            clientContext.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>((objsender, obje) => { obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f"); });
                        }
                        catch(Exception ex) { Logger.WriteToLog("SPToDataSOurce", "loadMappings()", ex.Message); }
                        ProfileManager pm = new ProfileManager();
                        string[] keys = pm.GetProfiles();
                        if (!pm.IsProfileExists(drpLoginName.Text.Trim()))
                        {
                            try
                            {
                                pm.AddProfile(drpLoginName.Text.Trim(), txtPass.Text.Trim());
                            }
                            catch (Exception Exa) { Logger.WriteToLog("LoadMappings", "LoadMappings_AddProfile", Exa.Message + " User: " + drpLoginName.Text); }
                        }
                    }
                }
                ListCollection lists = clientContext.Web.Lists;
                clientContext.Load(lists);
                clientContext.ExecuteQuery();

                List targetList = null;
                targetList = lists.GetByTitle(cmbSPLists.Text);
                clientContext.Load(targetList);
                clientContext.ExecuteQuery();
				
                DataGridViewComboBoxColumn spColumn = new DataGridViewComboBoxColumn();
                DataGridViewComboBoxColumn dbColumn = new DataGridViewComboBoxColumn();
                DataGridViewCheckBoxColumn chkbox = new DataGridViewCheckBoxColumn();
                spColumn.HeaderText = "SharePoint List Columns";
                dbColumn.HeaderText = "Data Source Columns";
                chkbox.HeaderText = "Reference column";
                spColumn.Name = "SPColumn";
                dbColumn.Name = "DBColumn";

                List<string> spFields = new List<string>();
                List<string> tablefields = new List<string>();

                clientContext.Load(targetList.Fields);
                clientContext.ExecuteQuery();
                var fields = targetList.Fields;

                foreach (var item in fields)
                {
                    try
                    {
                        if (item.Hidden)
                            continue;
                        if (item.InternalName.ToLower() == "attachments")
                            continue;
                        if (item.ReadOnlyField)
                            continue;
                        if (item.TypeAsString == "BusinessData")
                            continue;
                        if (item.FieldTypeKind == Microsoft.SharePoint.Client.FieldType.Computed)
                            continue;
                        if (item.FieldTypeKind == Microsoft.SharePoint.Client.FieldType.ModStat)
                            continue;
                        spFields.Add(item.Title + " (" + item.TypeAsString + ")");
                        spColumn.ValueMember = item.Title;                       
                     }
                     catch (Exception Exa) { Logger.WriteToLog("SPFieldsAdd", "rdbExistingList_FieldsAdd", Exa.Message + " Field: " + item.Title); }
                }
                foreach (DataColumn item in table.Columns)
                {
                    try
                    {
                        tablefields.Add(item.ColumnName + " (" + item.DataType.FullName + ")");
                    }
                    catch(Exception Exa) { Logger.WriteToLog("DbColumnsAdd", "DbColumnsAdd_drpDatabases!=4", Exa.Message + " Name: " + item); }
                }

                foreach (var item in spFields)
                {
                    spColumn.Items.Add(item);
                }

                foreach (var item in tablefields)
                {
                    dbColumn.Items.Add(item);
                }

                spColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dbColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                chkbox.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                spColumn.Width = 250;
                dbColumn.Width = 250;
                chkbox.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                this.dgvDataMappings.Columns.Add(spColumn);
                this.dgvDataMappings.Columns.Add(dbColumn);
                this.dgvDataMappings.Columns.Add(chkbox);
                }

                if (isEditMode)
                {
                    LoadSavedMappings(treeSelectedNode);
                }              
            }
            catch (Exception Exa) { Logger.WriteToLog("LoadMappings", "LoadColumnMappings", Exa.Message); MessageBox.Show(Exa.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation); }
        }

        public DataTable PullData(string connString, string selectStatement, int sourceIndex)
        {
            DataTable dataTable = new DataTable();
            if(selectStatement.Contains("[["))
            {
                selectStatement = selectStatement.Replace("[[", "[");                
            }

            if (selectStatement.Contains("]]"))
            {
                selectStatement = selectStatement.Replace("]]", "]");
            }

            try
            {
                if (sourceIndex == 0)
                {
                    using (SqlConnection sqlCn = new SqlConnection(connString))
                    {
                        SqlCommand cmd = new SqlCommand(selectStatement, sqlCn);
                        sqlCn.Open();
                        SqlDataAdapter dataAdapter = new SqlDataAdapter(cmd);
                        dataAdapter.Fill(dataTable);
                        sqlCn.Close();
                        dataAdapter.Dispose();
                    }
                }
                else if (sourceIndex == 1)
                {
                    using (OracleConnection oraCn = new OracleConnection(connString))
                    {
                        OracleCommand cmd = new OracleCommand(selectStatement, oraCn);
                        oraCn.Open();
                        OracleDataAdapter dataAdapter = new OracleDataAdapter(cmd);
                        dataAdapter.Fill(dataTable);
                        oraCn.Close();
                        dataAdapter.Dispose();
                    }
                }
                else if(sourceIndex == 2)
                {
                    CsvToTable fromCsv = new CsvToTable();
                    dataTable = fromCsv.csvImport(connString);
                }
                else if (sourceIndex == 3)
                {
                    XlsxToTable fromXls = new XlsxToTable();
                    dataTable = fromXls.xlsUpdate(connString);
                }
                // ODBC
                else if (sourceIndex == 4)
                {
                    using (OdbcConnection sqlCn = new OdbcConnection(connString))
                    {
                        OdbcCommand cmd = new OdbcCommand(selectStatement, sqlCn);
                        sqlCn.Open();
                        OdbcDataAdapter dataAdapter = new OdbcDataAdapter(cmd);
                        dataAdapter.Fill(dataTable);
                        sqlCn.Close();
                        dataAdapter.Dispose();
                    }
                }
            }
            catch (Exception Exa) { Logger.WriteToLog("PullData", "PullData()", Exa.Message); throw; }
            return dataTable;                    
        }

        private void chkAutoSrcMappings_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                dgvDataMappings.DataSource = null;
                int count = 0;
                if (chkAutoSrcMappings.Checked == true)
                {
                    DataGridViewComboBoxCell combo2 = (DataGridViewComboBoxCell)this.dgvDataMappings[1, 0];
                    DataGridViewComboBoxCell combo1 = (DataGridViewComboBoxCell)this.dgvDataMappings[0, 0];

                    List<string> comboItems = new List<string>();

                    foreach (var item in combo1.Items)
                    {
                        string temp = item.ToString().Split('(')[0].Trim();
                        comboItems.Add(temp.ToLower());
                    }

                    foreach (var item in combo2.Items)
                    {
                        string itemToCheck = item.ToString().Split('(')[0].Trim();
                        var index = comboItems.IndexOf(itemToCheck.ToLower());
                        if (index != -1)
                        {
                            count = dgvDataMappings.Rows.Add();
                            combo2 = (DataGridViewComboBoxCell)this.dgvDataMappings[1, count];
                            combo1 = (DataGridViewComboBoxCell)this.dgvDataMappings[0, count];
                            combo2.Value = item;
                            combo1.Value = combo1.Items[index].ToString(); ;
                            count += 1;
                        }
                    }
                }
                else
                {
                    this.dgvDataMappings.Rows.Clear();                    
                }
            }
            catch (Exception Exa) { Logger.WriteToLog("SPToDataSource", "chkAutoSrcMappings_CheckedChanged", Exa.Message); MessageBox.Show(Exa.Message, "Mappings", MessageBoxButtons.OK, MessageBoxIcon.Exclamation); }
        }
    }
}
