using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Data;
using System.Net;
using System.Data.OracleClient;
using Microsoft.SharePoint.Client;
using System.Security.Cryptography.X509Certificates;
using System.Net.Security;
using System.Data.Odbc;
using System.Security;

namespace ExternalConnector
{
    public partial class Bidirectional : System.Windows.Forms.Form
    {
        public void loadMappings()
        {
            Loading p = new Loading();
            ClientContext cntx = null, destCtx1 = null;
            try
            {
                cbReferenceColumn.Checked = false;
                if (drpDatabases.SelectedIndex == 4) //ClientContext as Database connection type
                {
                    try
                    {

                        cntx = new ClientContext(txtSourceListURL.Text);

                        if (cmbDataSourceAuthMode.SelectedIndex == 3)
                        {
                            cntx.ExecutingWebRequest
                                    += new EventHandler<WebRequestEventArgs>((objsender, obje) =>
                                    {
                                        obje.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                                        obje.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                                        foreach (Cookie cookie in srcCollection)
                                            obje.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                                    });

                        }
                        if (cmbDataSourceAuthMode.SelectedIndex == 2)
                        {
                            SecureString passWord = new SecureString();
                            char[] pass = txtSrcPass.Text.Trim().ToCharArray();


                            for (int x = 0; x < pass.Length; x++)
                            {
                                char c = pass[x];
                                passWord.AppendChar(c);
                            }

                            cntx.Credentials = new SharePointOnlineCredentials(txtSrcUser.Text.Trim(), passWord);
                        }
                        else if (cmbDataSourceAuthMode.SelectedIndex == 0)
                        {
                            if (txtSrcPass.Text == "StoredCredentials")
                            {
                                cntx.Credentials = System.Net.CredentialCache.DefaultCredentials;
                            }
                            else
                            {
                                if (txtSrcUser.Text.Trim().Contains("\\"))
                                {
                                    string[] userDomain = txtSrcUser.Text.Trim().Split('\\');
                                    cntx.Credentials = new NetworkCredential(userDomain[1], txtSrcPass.Text.Trim(), userDomain[0]);
                                }
                                else
                                {
                                    cntx.Credentials = new NetworkCredential(txtSrcUser.Text.Trim(), txtSrcPass.Text.Trim());
                                }

                                System.Net.ServicePointManager.ServerCertificateValidationCallback = validateServerCertificate;
                                try
                                {
                                    cntx.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>((objsender, obje) =>
                                    {
                                        obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                                    });
                                }
                                catch (Exception ex)
                                {
                                    Logger.Log.WriteToLog("frmSPDetails", "loadMappings()", ex.Message);
                                }
                            }





                        }

                        else if (cmbDataSourceAuthMode.SelectedIndex == 1)
                        {
                            cntx.AuthenticationMode = Microsoft.SharePoint.Client.ClientAuthenticationMode.FormsAuthentication;
                            cntx.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(txtSrcUser.Text.Trim(), txtSrcPass.Text.Trim());
                        }

                    }
                    catch (Exception ex)
                    {
                        Logger.Log.WriteToLog("LoadMappings", "LoadMappings_Index=4", ex.Message);
                        throw;
                    }
                }
                dgvColumnMappings.Columns.Clear();
                string sqlConnString = string.Empty, sqlTable = string.Empty;
                if (drpDatabases.SelectedIndex <= 1)//Index 0-1 for Databases
                {
                    try
                    {
                        if (rdbtnWindowsAuthSql.Checked == true)
                        {
                            sqlConnString = string.Format("Data Source={0}; Initial Catalog={1}; Integrated Security=True;", txtServerName.Text, cmbDBName.Text.Trim());
                            if (drpDatabases.SelectedIndex == 1)
                            {
                                sqlConnString = string.Format("Data Source={0}; Integrated Security=yes;", txtServerName.Text);
                            }
                        }
                        else if (rdbtnSqlAuth.Checked == true)
                        {
                            SqlConnectionStringBuilder sqlBuilder = new SqlConnectionStringBuilder();
                            sqlBuilder.DataSource = txtServerName.Text.Trim();
                            sqlBuilder.InitialCatalog = cmbDBName.Text.Trim();
                            sqlBuilder.UserID = cbSqlUsername.Text;
                            sqlBuilder.Password = cbSQLPassword.Text;
                            sqlConnString = sqlBuilder.ConnectionString;
                            if (drpDatabases.SelectedIndex == 1)
                            {
                                OracleConnectionStringBuilder orclBuilder = new OracleConnectionStringBuilder();
                                orclBuilder.DataSource = txtServerName.Text.Trim();
                                orclBuilder.UserID = cbSqlUsername.Text;
                                orclBuilder.Password = cbSQLPassword.Text;
                                sqlConnString = orclBuilder.ConnectionString;
                            }
                            ProfileManager manager = new ProfileManager();
                            string[] profiles = manager.GetProfiles();

                            if (!manager.IsProfileExists(cbSqlUsername.Text.Trim()))
                            {
                                try
                                {
                                    manager.AddProfile(cbSqlUsername.Text.Trim(), cbSQLPassword.Text.Trim());
                                }
                                catch (Exception ex)
                                {
                                    Logger.Log.WriteToLog("LoadMappings", "LoadMappings_AddProfile", ex.Message + " User: " + cbSqlUsername.Text);
                                }
                            }
                        }

                        sqlTable = txtSQLTable.Text.Trim();
                    }
                    catch (Exception ex)
                    {
                        Logger.Log.WriteToLog("LoadMappings", "LoadMappings_Index<=1", ex.Message);
                    }
                }

                else if (drpDatabases.SelectedIndex == 5)
                {
                    sqlTable = txtSQLTable.Text.Trim();
                    sqlConnString = getODBCConnectonString(cmbDSN.Text);
                }
                DataTable sqlTb = new DataTable();
                if (drpDatabases.SelectedIndex == 2 || drpDatabases.SelectedIndex == 3)//SQlite and Cosmos DB
                {
                    sqlConnString = txtServerName.Text.Trim();

                    sqlTb = PullData(sqlConnString, sqlTable, drpDatabases.SelectedIndex);
                }
                #region Database connection
                if (drpDatabases.SelectedIndex == 0) //Sql Server
                {
                    dBConnection = new SqlConnection(sqlConnString);
                    SqlCommand cmd = new SqlCommand(sqlTable, dBConnection);
                    dBConnection.Open();
                    cmd.CommandTimeout = 0;
                    sqlRd = cmd.ExecuteReader();
                }
                if (drpDatabases.SelectedIndex == 1) //Oracle
                {
                    oracleConnection = new OracleConnection(sqlConnString);
                    OracleCommand cmd = new OracleCommand(sqlTable, oracleConnection);
                    oracleConnection.Open();
                    cmd.CommandTimeout = 0;
                    oRdr = cmd.ExecuteReader();
                }
                if (drpDatabases.SelectedIndex == 5) //Odbc connection
                {
                    sqlConnString = getODBCConnectonString(cmbDSN.Text.Trim());
                    odbcConnection = new OdbcConnection(sqlConnString);
                    OdbcCommand cmd = new OdbcCommand(sqlTable, odbcConnection);
                    odbcConnection.Open();
                    cmd.CommandTimeout = 0;
                    odbcRdr = cmd.ExecuteReader();
                }
                #endregion
                #region Destination Library
                destCtx1 = new ClientContext(txtDestinationListURL.Text);//Destination 
                if (cmbDestinationAuthMode.SelectedIndex == 3) //ADFS Credentials
                {
                    destCtx1.ExecutingWebRequest
                                        += new EventHandler<WebRequestEventArgs>((objsender, obje) =>
                                        {
                                            obje.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                                            obje.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                                            foreach (Cookie cookie in coll)
                                                obje.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                                        });
                }
                else if (cmbDestinationAuthMode.SelectedIndex == 2)
                {
                    SecureString passWord = new SecureString();
                    char[] pass = txtDestinationPass.Text.Trim().ToCharArray();


                    for (int x = 0; x < pass.Length; x++)
                    {
                        char c = pass[x];
                        passWord.AppendChar(c);
                    }

                    destCtx1.Credentials = new SharePointOnlineCredentials(txtDestinationUserName.Text.Trim(), passWord);
                }
                else if (cmbDestinationAuthMode.SelectedIndex == 1)
                {
                    destCtx1.AuthenticationMode = Microsoft.SharePoint.Client.ClientAuthenticationMode.FormsAuthentication;
                    destCtx1.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(txtDestinationUserName.Text.Trim(), txtDestinationPass.Text.Trim());
                }
                else if (cmbDestinationAuthMode.SelectedIndex == 0)
                {

                    if (txtDestinationPass.Text == "StoredCredentials")
                    {
                        destCtx1.Credentials = System.Net.CredentialCache.DefaultCredentials;
                    }
                    else
                    {
                        if (txtDestinationUserName.Text.Trim().Contains("\\"))
                        {
                            string[] userDomain = txtDestinationUserName.Text.Trim().Split('\\');
                            destCtx1.Credentials = new NetworkCredential(userDomain[1], txtDestinationPass.Text.Trim(), userDomain[0]);
                        }
                        else
                        {
                            destCtx1.Credentials = new NetworkCredential(txtDestinationUserName.Text.Trim(), txtDestinationPass.Text.Trim());
                        }
                        System.Net.ServicePointManager.ServerCertificateValidationCallback = validateServerCertificate;
                        try
                        {
                            destCtx1.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>((objsender, obje) =>
                            {
                                obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                            });
                        }
                        catch (Exception ex)
                        {
                            Logger.Log.WriteToLog("frmSPDetails", "loadMappings()", ex.Message);
                        }
                        ProfileManager manager = new ProfileManager();
                        string[] profiles = manager.GetProfiles();
                        if (!manager.IsProfileExists(txtDestinationUserName.Text.Trim()))
                        {
                            try
                            {
                                manager.AddProfile(txtDestinationUserName.Text.Trim(), txtDestinationPass.Text.Trim());
                            }
                            catch (Exception ex)
                            {
                                Logger.Log.WriteToLog("LoadMappings", "LoadMappings_AddProfile", ex.Message + " User: " + txtDestinationUserName.Text);
                            }
                        }
                    }
                }
                Microsoft.SharePoint.Client.ListCollection destCollList1 = destCtx1.Web.Lists;
                destCtx1.Load(destCollList1);
                destCtx1.ExecuteQuery();
                Microsoft.SharePoint.Client.List destList1 = null;
                #endregion
                if (cbtnExistingLibrary.Checked == true)//Destination Library {Already exists}
                {
                    destList1 = destCollList1.GetByTitle(cmbDestinationLists.SelectedItem.ToString());
                    destCtx1.Load(destList1);
                    destCtx1.ExecuteQuery();



                        #region SharePoint
                        #region Combobox SharePoint Columns
                        DataGridViewComboBoxColumn cboSourceCols = new DataGridViewComboBoxColumn();
                    DataGridViewComboBoxColumn cboBoxColumnDest = new DataGridViewComboBoxColumn();
                    DataGridViewCheckBoxColumn chkBoxRefCol = new DataGridViewCheckBoxColumn();

                    cboSourceCols.HeaderText = "SharePoint List Columns";
                    cboBoxColumnDest.HeaderText = "Data Source Columns";
                    chkBoxRefCol.HeaderText = "Reference column";
                    cboSourceCols.Name = "SPColumn";
                    cboBoxColumnDest.Name = "DBColumn";


                    List<string> fieldCols = new List<string>();
                    List<string> dbCols = new List<string>();
                     destCtx1.Load(destList1.Fields);
                    destCtx1.ExecuteQuery();
                    Microsoft.SharePoint.Client.FieldCollection fcollection = destList1.Fields;
                        foreach (Microsoft.SharePoint.Client.Field fld in fcollection)
                        {
                            try
                            {
                                if (fld.Hidden == false && fld.InternalName != "ID" && fld.InternalName.ToLower() != "attachments" && fld.ReadOnlyField == false && fld.TypeAsString != "BusinessData" && !(fld.FieldTypeKind == Microsoft.SharePoint.Client.FieldType.Computed) && !(fld.FieldTypeKind == Microsoft.SharePoint.Client.FieldType.ModStat))
                                {
                                    fieldCols.Add(string.Format("{0} ({1})", fld.Title, fld.TypeAsString));
                                    cboSourceCols.ValueMember = fld.Title;
                                }

                            }
                            catch (Exception ex)
                            {
                                Logger.Log.WriteToLog("SPFieldsAdd", "rdbExistingList_FieldsAdd", ex.Message + " Field: " + fld.Title);
                            }
                        }
                    #endregion
                    #region Databases Columns
                    if (drpDatabases.SelectedIndex == 2 || drpDatabases.SelectedIndex == 3)
                    {
                        foreach (DataColumn column in sqlTb.Columns)
                        {
                            try
                            {
                                dbCols.Add(string.Format("{0} ({1})", column.ColumnName, column.DataType.FullName));
                            }
                            catch (Exception ex)
                            {
                                Logger.Log.WriteToLog("DbColumnsAdd", "DbColumnsAdd_drpDatabases!=4", ex.Message + " Name: " + column);
                            }
                        }
                    }
                    if (drpDatabases.SelectedIndex == 0)
                    {
                        for (int index = 0; index <= sqlRd.FieldCount - 1; index++)
                        {
                            dbCols.Add(string.Format("{0} ({1})",
                                sqlRd.GetName(index), sqlRd.GetDataTypeName(index)));
                        }

                    }
                    if (drpDatabases.SelectedIndex == 1)
                    {
                        for (int index = 0; index <= oRdr.FieldCount - 1; index++)
                        {
                            dbCols.Add(string.Format("{0} ({1})",
                                oRdr.GetName(index), oRdr.GetDataTypeName(index)));
                        }

                    }
                    if (drpDatabases.SelectedIndex == 5)
                    {
                        for (int index = 0; index <= odbcRdr.FieldCount - 1; index++)
                        {
                            dbCols.Add(string.Format("{0} ({1})",
                                odbcRdr.GetName(index), odbcRdr.GetDataTypeName(index)));
                        }

                    }
                    else if (drpDatabases.SelectedIndex == 4)
                    {
                        Microsoft.SharePoint.Client.ListCollection spColl = cntx.Web.Lists;
                        cntx.Load(spColl);
                        cntx.ExecuteQuery();
                        Microsoft.SharePoint.Client.List spSrcList = spColl.GetByTitle(cmbSrcLists.SelectedItem.ToString());
                        cntx.Load(spSrcList);
                        cntx.ExecuteQuery();
                        cntx.Load(spSrcList.Fields);
                        cntx.ExecuteQuery();
                        Microsoft.SharePoint.Client.FieldCollection fcollection1 = spSrcList.Fields;
                        foreach (Microsoft.SharePoint.Client.Field fld in fcollection1)
                        {
                            try
                            {
                                if (fld.Hidden == false && fld.InternalName != "ID" && fld.InternalName.ToLower() != "attachments" && fld.ReadOnlyField == false && fld.TypeAsString != "BusinessData" && !(fld.FieldTypeKind == Microsoft.SharePoint.Client.FieldType.Computed) && !(fld.FieldTypeKind == Microsoft.SharePoint.Client.FieldType.ModStat))
                                {
                                    dbCols.Add(string.Format("{0} ({1})", fld.Title, fld.TypeAsString));
                                    cboBoxColumnDest.ValueMember = fld.Title;
                                }
                            }
                            catch (Exception ex)
                            {
                                Logger.Log.WriteToLog("SrcLstColumns", "SrcLstColumns_Add", ex.Message + " FieldName: " + fld.Title);
                            }
                        }
                    }
                    #endregion
                    #region Breaking of columns
                    foreach (string fieldItems in fieldCols)
                    {
                        cboSourceCols.Items.Add(fieldItems);
                    }
                    foreach (string dtItems in dbCols)
                    {
                        string item = dtItems;
                        cboBoxColumnDest.Items.Add(item);

                    }
                    #endregion

                    cboSourceCols.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                    cboBoxColumnDest.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;//Centering column headers
                    chkBoxRefCol.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                    cboSourceCols.Width = 250;//SP Columns width
                    cboBoxColumnDest.Width = 250;//DB columns width
                    chkBoxRefCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;

                    dgvColumnMappings.Columns.Add(cboSourceCols);
                    dgvColumnMappings.Columns.Add(cboBoxColumnDest);//To add combobox
                    dgvColumnMappings.Columns.Add(chkBoxRefCol);//To add checkbox
                    #endregion
                }
                else
                {
                    #region SharePoint
                    #region TextBox SharePoint Columns
                    DataGridViewTextBoxColumn cboSourceCols = new DataGridViewTextBoxColumn();
                    DataGridViewComboBoxColumn cboSPField = new DataGridViewComboBoxColumn();

                    DataGridViewComboBoxColumn cboBoxColumnDest = new DataGridViewComboBoxColumn();
                    DataGridViewCheckBoxColumn chkBoxRefCol = new DataGridViewCheckBoxColumn();

                    cboSourceCols.HeaderText = "SharePoint List Columns";
                    cboSPField.HeaderText = "Field Type";
                    cboBoxColumnDest.HeaderText = "Data Source Columns";
                    chkBoxRefCol.HeaderText = "Reference column";
                    cboSourceCols.Name = "SPColumn";
                    cboSPField.Name = "SPColumnType";
                    cboBoxColumnDest.Name = "DBColumn";

                    #endregion

                    List<string> dbCols = new List<string>();
                    #region ComboBox values for Field type
                    List<string> spTypes = new List<string>();
                    string[] fldDataType = { "Single line of text", "Multiple line of text", "Number",
                    "Date and Time", "Yes/No", "Person or Group" };

                    spTypes.AddRange(fldDataType);
                    #endregion
                    if (drpDatabases.SelectedIndex == 2 || drpDatabases.SelectedIndex == 3)
                    {
                        foreach (DataColumn column in sqlTb.Columns)
                        {
                            try
                            {
                                dbCols.Add(string.Format("{0} ({1})", column.ColumnName, column.DataType.FullName));
                            }
                            catch (Exception ex)
                            {
                                Logger.Log.WriteToLog("DbColumnsAdd", "DbColumnsAdd_drpDatabases!=4", ex.Message + " Name: " + column);
                            }
                        }
                    }
                    if (drpDatabases.SelectedIndex == 0)
                    {
                        for (int index = 0; index <= sqlRd.FieldCount - 1; index++)
                        {
                            dbCols.Add(string.Format("{0} ({1})",
                                sqlRd.GetName(index), sqlRd.GetDataTypeName(index)));
                        }

                    }
                    if (drpDatabases.SelectedIndex == 1)
                    {
                        for (int index = 0; index <= oRdr.FieldCount - 1; index++)
                        {
                            dbCols.Add(string.Format("{0} ({1})",
                                oRdr.GetName(index), oRdr.GetDataTypeName(index)));
                        }

                    }
                    if (drpDatabases.SelectedIndex == 5)
                    {
                        for (int index = 0; index <= odbcRdr.FieldCount - 1; index++)
                        {
                            dbCols.Add(string.Format("{0} ({1})",
                                odbcRdr.GetName(index), odbcRdr.GetDataTypeName(index)));
                        }

                    }
                    else if (drpDatabases.SelectedIndex == 4)
                    {
                        Microsoft.SharePoint.Client.ListCollection spColl = cntx.Web.Lists;
                        cntx.Load(spColl);
                        cntx.ExecuteQuery();
                        Microsoft.SharePoint.Client.List spSrcList = spColl.GetByTitle(cmbSrcLists.SelectedItem.ToString());
                        cntx.Load(spSrcList);
                        cntx.ExecuteQuery();
                        cntx.Load(spSrcList.Fields);
                        cntx.ExecuteQuery();
                        Microsoft.SharePoint.Client.FieldCollection fcollection1 = spSrcList.Fields;
                        foreach (Microsoft.SharePoint.Client.Field fld in fcollection1)
                        {
                            try
                            {
                                if (fld.Hidden == false && fld.InternalName != "ID" && fld.InternalName.ToLower() != "attachments" && fld.ReadOnlyField == false && fld.TypeAsString != "BusinessData" && !(fld.FieldTypeKind == Microsoft.SharePoint.Client.FieldType.Computed) && !(fld.FieldTypeKind == Microsoft.SharePoint.Client.FieldType.ModStat))
                                {
                                    dbCols.Add(string.Format("{0} ({1})", fld.Title, fld.TypeAsString));
                                    cboBoxColumnDest.ValueMember = fld.Title;
                                }
                            }
                            catch (Exception ex)
                            {
                                Logger.Log.WriteToLog("SrcLstColumns", "SrcLstColumns_Add", ex.Message + " FieldName: " + fld.Title);
                            }
                        }
                    }


                    #region Breaking of columns
                    foreach (string dtItems in dbCols)
                    {
                        string item = dtItems;
                        try
                        {
                            cboBoxColumnDest.Items.Add(item);
                        }
                        catch (Exception ex)
                        {
                            Logger.Log.WriteToLog("NewList_DbColumns", "NewList_DbCOlumnsAdd", ex.Message + " Column: " + item);
                        }

                    }
                    foreach (string item in spTypes)
                    {
                        try
                        {
                            cboSPField.Items.Add(item);
                        }
                        catch { }
                    }
                    #endregion
                        
                    dgvColumnMappings.Columns.Add(cboSourceCols);
                    dgvColumnMappings.Columns.Add(cboSPField);//Column Data Type in the sharePoint
                    dgvColumnMappings.Columns.Add(cboBoxColumnDest);//To add combobox
                    dgvColumnMappings.Columns.Add(chkBoxRefCol);//To add checkbox

                    cboSourceCols.Width = 180;
                    cboSPField.Width = 150;
                    cboBoxColumnDest.Width = 200;
                    chkBoxRefCol.Width = 100;//Increasing the checkbox width only for the new list
                    chkBoxRefCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                }
                #endregion
                if (isEditMode)
                {
                    fillMappings(treeSelectedNode);
                }
            }
            catch (Exception ex)
            {
                Logger.Log.WriteToLog("LoadMappings", "LoadColumnMappings", ex.Message);
                MessageBox.Show("Unable to load column mappings: " + ex.Message);
            }
            finally
            {
                if (cntx != null) cntx.Dispose();
                if (destCtx1 != null) destCtx1.Dispose();
            }
        }
        private bool validateServerCertificate(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors sslPolicyErrors)
        {
            
                return sslPolicyErrors == SslPolicyErrors.None;
        }
    }
}
