using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Odbc;
using System.Data.OracleClient;
using System.Data.SqlClient;
using System.Net;
using System.Security;
using System.Windows.Forms;
using Microsoft.SharePoint.Client;
using ErrorLog = Pelvera.Common.Logger.LogManager;

namespace ExternalConnector
{
    public partial class frmSPDetails : Form
    {
        public void loadMappings()
        {
            Loading showLoading = new Loading();
            ClientContext destinationClientContext = null;
            ClientContext destinationClientContextWeb = null;
            try
            {
                chkUseCredentials.Checked = false;
                if (drpDatabases.SelectedIndex == 4)
                {
                    try
                    {

                        destinationClientContext = new ClientContext(txtSPURL.Text);

                        if (drpSPAuthentication.SelectedIndex == 3)
                        {
                            destinationClientContext.ExecutingWebRequest += (sender, e) => 
                            {
                                e.WebRequestExecutor.WebRequest.CookieContainer = new System.Net.CookieContainer();
                                e.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;

                                foreach (Cookie cookie in srcCollection)
                                {
                                    e.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                                };

                            };
                        }

                        if (drpSPAuthentication.SelectedIndex == 2)
                        {
                            SecureString securePassword = new SecureString();
                            foreach (char c in txtSPPassword.Text.Trim())
                            {
                                securePassword.AppendChar(c);
                            }
                            destinationClientContext.Credentials = new SharePointOnlineCredentials(txtSPUserName.Text.Trim(), securePassword);
                        }
                        else if (drpSPAuthentication.SelectedIndex == 0)
                        {
                            if (txtSPPassword.Text == "StoredCredentials")
                            {
                                destinationClientContext.Credentials = CredentialCache.DefaultCredentials;
                            }
                            else
                            {
                                if (txtSPUserName.Text.Trim().Contains("\\"))
                                {
                                    string[] credential = txtSPUserName.Text.Trim().Split('\\');
                                    destinationClientContext.Credentials = new NetworkCredential(credential[1], txtSPPassword.Text.Trim(), credential[0]);
                                }
                                else
                                {
                                    destinationClientContext.Credentials = new NetworkCredential(txtSPUserName.Text.Trim(), txtSPPassword.Text.Trim());
                                }

                                System.Net.ServicePointManager.ServerCertificateValidationCallback = ValidateServerCertificate;
                                try
                                {
                                    destinationClientContext.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>((objsender, obje) =>
                                    {
                                        obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                                    });

                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.GetInstance().WriteToLog("frmSPDetails", "loadMappings()", ex.Message);
                                }
                            }
                        }
                        else if (drpSPAuthentication.SelectedIndex == 1)
                        {
                            destinationClientContext.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                            destinationClientContext.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(txtSPUserName.Text.Trim(), txtSPPassword.Text.Trim());

                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.GetInstance().WriteToLog("LoadMappings", "LoadMappings_Index=4", ex.Message);
                    }
                }

                dgSPDetails.Columns.Clear();
                string DBConnString = string.Empty;
                string DBQuery = string.Empty;

                if (drpDatabases.SelectedIndex == 0)
                {

                    try
                    {
                        if (rdbWindowsAuthentication.Checked)
                        {
                            DBConnString = string.Format("Data Source={0}; Initial Catalog={1}; Integrated Security=True;", txtDBServer.Text, txtDBCatalog.Text.Trim());
                            if (drpDatabases.SelectedIndex == 1)
                            {
                                DBConnString = string.Format("Data Source={0}; Integrated Security=yes;", txtDBServer.Text);
                            }
                        }
                        else if (rdbSQLAuthentication.Checked)
                        {
                            DBConnString = new SqlConnectionStringBuilder { DataSource = txtDBServer.Text.Trim(), InitialCatalog = txtDBCatalog.Text.Trim(), UserID = txtDBUserName.Text, Password = txtDBPassword.Text }.ConnectionString;
                            if (drpDatabases.SelectedIndex == 1)
                            {
                                DBConnString = string.Format("Data Source={0}; User ID={1}; Password={2};", txtDBServer.Text.Trim(), txtDBUserName.Text, txtDBPassword.Text);
                            }
                            var pMgr = new ProfileManager();
                            var profiles = pMgr.GetProfiles();
                            if (!pMgr.IsProfileExists(txtDBUserName.Text.Trim()))
                            {
                                try
                                {
                                    pMgr.AddProfile(txtDBUserName.Text.Trim(), txtDBPassword.Text.Trim());
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.GetInstance().WriteToLog("LoadMappings", "LoadMappings_AddProfile", ex.Message + " User: " + txtDBUserName.Text);
                                }
                            }
                        }
                        if (rdbTableOrView.Checked)
                        {
                            DBQuery = txtTableOrView.Text.Trim();
                        }
                        else
                        {
                            DBQuery = txtDBQuery.Text.Trim();
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.GetInstance().WriteToLog("LoadMappings", "LoadMappings_Index<=1", ex.Message);
                    }
                }
                else if (drpDatabases.SelectedIndex == 1)
                {

                    try
                    {
                        if (rdbWindowsAuthentication.Checked)
                        {
                            var oracleConnectionStringBuilder = new OracleConnectionStringBuilder();
                            oracleConnectionStringBuilder.DataSource = txtDBServer.Text.Trim();
                            oracleConnectionStringBuilder.IntegratedSecurity = true;
                            DBConnString = oracleConnectionStringBuilder.ConnectionString;
                        }
                        else if (rdbSQLAuthentication.Checked)
                        {
                            var oracleConnectionStringBuilder = new OracleConnectionStringBuilder();
                            oracleConnectionStringBuilder.DataSource = txtDBServer.Text.Trim();
                            oracleConnectionStringBuilder.IntegratedSecurity = false;
                            oracleConnectionStringBuilder.UserID = txtDBUserName.Text.Trim();
                            oracleConnectionStringBuilder.Password = txtDBPassword.Text.Trim();
                            DBConnString = oracleConnectionStringBuilder.ConnectionString;

                            var pMgr = new ProfileManager();
                            var profiles = pMgr.GetProfiles();
                            if (!pMgr.IsProfileExists(txtDBUserName.Text.Trim()))
                            {
                                try
                                {
                                    pMgr.AddProfile(txtDBUserName.Text.Trim(), txtDBPassword.Text.Trim());
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.GetInstance().WriteToLog("LoadMappings", "LoadMappings_AddProfile", ex.Message + " User: " + txtDBUserName.Text);
                                }
                            }
                        }
                        if (rdbTableOrView.Checked)
                        {
                            DBQuery = txtTableOrView.Text.Trim();
                        }
                        else
                        {
                            DBQuery = txtDBQuery.Text.Trim();
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.GetInstance().WriteToLog("LoadMappings", "LoadMappings_Index<=1", ex.Message);
                    }
                }
                else if (drpDatabases.SelectedIndex == 5)
                {
                    if (rdbTableOrView.Checked)
                    {
                        DBQuery = txtTableOrView.Text.Trim();
                    }
                    else
                    {
                        DBQuery = txtDBQuery.Text.Trim();
                    }
                    DBConnString = BuildConnectionString(txtOdbcName.Text);

                }
                DataTable dtSchemaCopy = new DataTable();
                if (drpDatabases.SelectedIndex == 2 || drpDatabases.SelectedIndex == 3)
                {
                    DBConnString = txtDBServer.Text.Trim();
                    dtSchemaCopy = PullData(DBConnString, DBQuery, drpDatabases.SelectedIndex);
                }
                if (drpDatabases.SelectedIndex == 0)
                {
                    oSqlDBConnection = new SqlConnection(DBConnString);
                    SqlCommand command = new SqlCommand(DBQuery, oSqlDBConnection);
                    oSqlDBConnection.Open();
                    command.CommandTimeout = 0;
                    SqlDBDataReader = command.ExecuteReader();
                }
                if (drpDatabases.SelectedIndex == 1)
                {
                    OracleDBConnection = new OracleConnection(DBConnString);
                    OracleCommand command1 = new OracleCommand(DBQuery, OracleDBConnection);
                    OracleDBConnection.Open();
                    command1.CommandTimeout = 0;
                    OracleDBDataReader = command1.ExecuteReader();

                }

                if (drpDatabases.SelectedIndex == 5)
                {
                    DBConnString = BuildConnectionString(txtOdbcName.Text.Trim());
                    OdbcDBConnection = new OdbcConnection(DBConnString);
                    OdbcCommand command3 = new OdbcCommand(DBQuery, OdbcDBConnection);
                    OdbcDBConnection.Open();
                    command3.CommandTimeout = 0;
                    OdbcDBDataReader = command3.ExecuteReader();

                }

                destinationClientContextWeb = new ClientContext(txtSPSiteUrl.Text);

                if (drpSPAuthenticationWeb.SelectedIndex == 3)
                {
                    destinationClientContextWeb.ExecutingWebRequest += (sender, e) =>
                    {
                        e.WebRequestExecutor.WebRequest.CookieContainer = new System.Net.CookieContainer();
                        e.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;

                        foreach (Cookie cookie in coll)
                        {
                            e.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                        };
                    };
                }
                else if (drpSPAuthenticationWeb.SelectedIndex == 2)
                {
                    SecureString securePassword = new SecureString();
                    foreach (char c in txtSPPasswordWeb.Text.Trim())
                    {
                        securePassword.AppendChar(c);
                    }
                    destinationClientContextWeb.Credentials = new SharePointOnlineCredentials(txtSPUserNameWeb.Text.Trim(), securePassword);
                }
                else if (drpSPAuthenticationWeb.SelectedIndex == 1)
                {
                    destinationClientContextWeb.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                    destinationClientContextWeb.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(txtSPUserNameWeb.Text.Trim(), txtSPPasswordWeb.Text.Trim());

                }
                else if (drpSPAuthenticationWeb.SelectedIndex == 0)
                {
                    if (txtSPPasswordWeb.Text == "StoredCredentials")
                    {
                        destinationClientContextWeb.Credentials = CredentialCache.DefaultCredentials;
                    }
                    else
                    {
                        if (txtSPUserNameWeb.Text.Trim().Contains("\\"))
                        {
                            string[] credential = txtSPUserNameWeb.Text.Trim().Split('\\');
                            destinationClientContextWeb.Credentials = new NetworkCredential(credential[1], txtSPPasswordWeb.Text.Trim(), credential[0]);
                        }
                        else
                        {
                            destinationClientContextWeb.Credentials = new NetworkCredential(txtSPUserNameWeb.Text.Trim(), txtSPPasswordWeb.Text.Trim());
                        }

                        System.Net.ServicePointManager.ServerCertificateValidationCallback = ValidateServerCertificate;
                        try
                        {
                            destinationClientContextWeb.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>((objsender, obje) =>
                            {
                                obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                            });

                        }
                        catch (Exception ex)
                        {
                            ErrorLog.GetInstance().WriteToLog("frmSPDetails", "loadMappings()", ex.Message);
                        }
                        var pMgr = new ProfileManager();
                        var profiles = pMgr.GetProfiles();
                        if (!pMgr.IsProfileExists(txtSPUserNameWeb.Text.Trim()))
                        {
                            try
                            {
                                pMgr.AddProfile(txtSPUserNameWeb.Text.Trim(), txtSPPasswordWeb.Text.Trim());
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.GetInstance().WriteToLog("LoadMappings", "LoadMappings_AddProfile", ex.Message + " User: " + txtSPUserNameWeb.Text);
                            }
                        }
                    }
                }

                var ListColl = destinationClientContextWeb.Web.Lists;
                destinationClientContextWeb.Load(ListColl);
                destinationClientContextWeb.ExecuteQuery();

                List destList1 = null;
                if (rdbExistingList.Checked)
                {
                    destList1 = ListColl.GetByTitle(drpSPList.Text.Trim());
                    destinationClientContextWeb.Load(destList1);
                    destinationClientContextWeb.ExecuteQuery();
                    DataGridViewComboBoxColumn DGVCol1 = new DataGridViewComboBoxColumn();
                    DataGridViewComboBoxColumn DGVCol2 = new DataGridViewComboBoxColumn();
                    DataGridViewCheckBoxColumn DGVCol3 = new DataGridViewCheckBoxColumn();
                    DGVCol1.HeaderText = "SharePoint List Columns";
                    DGVCol2.HeaderText = "Data Source Columns";
                    DGVCol3.HeaderText = "Reference column";

                    DGVCol1.Name = "SPColumn";
                    DGVCol2.Name = "DBColumn";
                    List<string> lstCol1 = new List<string>();
                    List<string> lstCol2 = new List<string>();                        
                    destinationClientContextWeb.Load(destList1.Fields);
                    destinationClientContextWeb.ExecuteQuery();
                    var Flds = destList1.Fields;
                    foreach (Field fld in Flds)
                    {
                        try
                        {
                            if (fld.Hidden != true && fld.InternalName != "ID" && fld.InternalName.ToLower() != "attachments" && !fld.ReadOnlyField && fld.TypeAsString != "BusinessData" && fld.FieldTypeKind != FieldType.Computed && fld.FieldTypeKind != FieldType.ModStat)
                            {
                                lstCol1.Add(fld.Title + " (" + fld.TypeAsString + ")");
                                DGVCol1.ValueMember = fld.Title;
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.GetInstance().WriteToLog("SPFieldsAdd", "rdbExistingList_FieldsAdd", ex.Message + " Field: " + fld.Title);
                        }
                    }
                    if (drpDatabases.SelectedIndex == 2 || drpDatabases.SelectedIndex == 3)
                    {
                        foreach (DataColumn column in dtSchemaCopy.Columns)
                        {
                            try
                            {
                                lstCol2.Add(column.ColumnName + " (" + column.DataType.FullName + ")");
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.GetInstance().WriteToLog("DbColumnsAdd", "DbColumnsAdd_drpDatabases!=4", ex.Message + " Name: " + column);
                            }
                        }
                    }

                    if (drpDatabases.SelectedIndex == 6)
                    {
                        if (destList1.BaseTemplate == 100)
                        {
                            lstCol2.AddRange(new[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "PostedTime (System.String)" });
                        }
                        else if (destList1.BaseTemplate == 106)
                        {
                            lstCol2.AddRange(new[] { "From (System.String)", "To (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "AppointmentSequenceNumber (System.String)", "AppointmentState (System.String)", "AppointmentType (System.String)", "Duration (System.String)", "End Time (System.String)", "LegacyFreeBusyStatus (System.String)", "Location (System.String)", "MeetingRequestWasSent (System.String)", "Organizer (System.String)", "ReminderDueBy (System.String)", "ReminderMinutesBeforeStart (System.String)", "Start Time (System.String)", "All Day Event (System.String)", "Recurrence (System.String)", "ToRecipients (System.String)", "CcRecipients (System.String)", "BccRecipients (System.String)" });
                        }
                        else if (destList1.BaseTemplate == 105)
                        {
                            lstCol2.AddRange(new[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "Alias (System.String)", "AssistantName (System.String)", "Manager (System.String)", "MiddleName (System.String)", "Mileage (System.String)", "NickName (System.String)", "Notes (System.String)", "OfficeLocation (System.String)", "First Name (System.String)", "Full Name (System.String)", "Last Name (System.String)", "Profession (System.String)", "Surname (System.String)", "Business Phone (System.String)", "Home Phone (System.String)", "Mobile Number (System.String)", "Fax Number (System.String)", "Company (System.String)", "Job Title (System.String)", "Address (System.String)", "Email Address (System.String)" });
                        }
                        else if (destList1.BaseTemplate == 107 || destList1.BaseTemplate == 171)
                        {
                            lstCol2.AddRange(new[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "ActualWork (System.String)", "BillingInformation (System.String)", "ChangeCount (System.String)", "Companies (System.String)", "CompleteDate (System.String)", "Contacts (System.String)", "DueDate (System.String)", "IsComplete (System.String)", "ReminderMinutesBeforeStart (System.String)", "Owner (System.String)", "% Complete (System.String)", "Sensitivity (System.String)", "StartDate (System.String)", "Task Status (System.String)", "StatusDescription (System.String)", "TotalWork (System.String)" });
                        }
                        else
                        {
                            lstCol2.AddRange(new[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "PostedTime (System.String)" });
                        }
                    }
                    if (drpDatabases.SelectedIndex == 0)
                    {
                        for (int i = 0; i <= (SqlDBDataReader.FieldCount - 1); i++)
                        {
                            lstCol2.Add(SqlDBDataReader.GetName(i) + " (" + SqlDBDataReader.GetDataTypeName(i) + ")");
                        }
                    }
                    if (drpDatabases.SelectedIndex == 1)
                    {
                        for (int i = 0; i <= (OracleDBDataReader.FieldCount - 1); i++)
                        {
                            lstCol2.Add(OracleDBDataReader.GetName(i) + " (" + OracleDBDataReader.GetDataTypeName(i) + ")");
                        }

                    }
                    if (drpDatabases.SelectedIndex == 5)
                    {
                        for (int i = 0; i <= (OdbcDBDataReader.FieldCount - 1); i++)
                        {
                            lstCol2.Add(OdbcDBDataReader.GetName(i) + " (" + OdbcDBDataReader.GetDataTypeName(i) + ")");
                        }
                    }
                    else if (drpDatabases.SelectedIndex == 4)
                    {
                        var web = destinationClientContext.Web;
                        var myLists1 = web.Lists;
                        destinationClientContext.Load(myLists1);
                        destinationClientContext.ExecuteQuery();
                        var list1 = myLists1.GetByTitle(drpList.SelectedItem.ToString());

                        destinationClientContext.Load(list1);
                        destinationClientContext.ExecuteQuery();

                        destinationClientContext.Load(list1.Fields);
                        destinationClientContext.ExecuteQuery();
                        var Flds1 = list1.Fields;

                        foreach (Field fld in Flds1)
                        {
                            try
                            {
                                if (fld.Hidden != true && fld.InternalName != "ID" && fld.InternalName.ToLower() != "attachments" && !fld.ReadOnlyField && fld.TypeAsString != "BusinessData" && fld.FieldTypeKind != FieldType.Computed && fld.FieldTypeKind != FieldType.ModStat)
                                {
                                    lstCol2.Add(fld.Title + " (" + fld.TypeAsString + ")");
                                    DGVCol2.ValueMember = fld.Title;
                                }
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.GetInstance().WriteToLog("SrcLstColumns", "SrcLstColumns_Add", ex.Message + " FieldName: " + fld.Title);
                            }
                        }
                    }

                    foreach (string item in lstCol1)
                    {
                        DGVCol1.Items.Add(item);
                    }

                    foreach (string item in lstCol2)
                    {
                        string a = item;
                        DGVCol2.Items.Add(a);
                    }

                    DGVCol1.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                    DGVCol2.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                    DGVCol3.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                    DGVCol1.Width = 250;
                    DGVCol2.Width = 250;
                    DGVCol3.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;

                    dgSPDetails.Columns.Add(DGVCol1);
                    dgSPDetails.Columns.Add(DGVCol2);
                    dgSPDetails.Columns.Add(DGVCol3);
                }
                else
                {
                    DataGridViewTextBoxColumn DGVCol1 = new DataGridViewTextBoxColumn();
                    DataGridViewComboBoxColumn DGVCol1Type = new DataGridViewComboBoxColumn();
                    DataGridViewComboBoxColumn DGVCol2 = new DataGridViewComboBoxColumn();
                    DataGridViewCheckBoxColumn DGVCol3 = new DataGridViewCheckBoxColumn();
                    DGVCol1.HeaderText = "SharePoint List Columns";
                    DGVCol1Type.HeaderText = "Field Type";
                    DGVCol2.HeaderText = "Data Source Columns";
                    DGVCol3.HeaderText = "Reference column";

                    DGVCol1.Name = "SPColumn";
                    DGVCol1Type.Name = "SPColumnType";
                    DGVCol2.Name = "DBColumn";
                    List<string> lstCol2 = new List<string>();
                    List<string> lstTypeDataSource = new List<string>();
                    string[] fieldTypes = new string[] { "Single line of text", "Multiple line of text", "Number", "Date and Time", "Yes/No", "Person or Group" };
                    lstTypeDataSource.AddRange(fieldTypes);

                    if (drpDatabases.SelectedIndex == 2 || drpDatabases.SelectedIndex == 3)
                    {

                        foreach (DataColumn column in dtSchemaCopy.Columns)
                        {
                            try
                            {
                                lstCol2.Add(column.ColumnName + " (" + column.DataType.FullName + ")");
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.GetInstance().WriteToLog("DbColumnsAdd", "DbColumnsAdd_drpDatabases!=4", ex.Message + " Name: " + column);
                            }
                        }
                    }

                    if (drpDatabases.SelectedIndex == 6)
                    {
                        if (chkIsSourceList.Checked == false && destList1 != null)
                        {
                            if (destList1.BaseTemplate == 100)
                            {
                                lstCol2.AddRange(new[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "PostedTime (System.String)" });
                            }
                            else if (destList1.BaseTemplate == 106)
                            {
                                lstCol2.AddRange(new[] { "From (System.String)", "To (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "AppointmentSequenceNumber (System.String)", "AppointmentState (System.String)", "AppointmentType (System.String)", "Duration (System.String)", "End Time (System.String)", "LegacyFreeBusyStatus (System.String)", "Location (System.String)", "MeetingRequestWasSent (System.String)", "Organizer (System.String)", "ReminderDueBy (System.String)", "ReminderMinutesBeforeStart (System.String)", "Start Time (System.String)", "All Day Event (System.String)", "Recurrence (System.String)", "ToRecipients (System.String)", "CcRecipients (System.String)", "BccRecipients (System.String)" });
                            }
                            else if (destList1.BaseTemplate == 105)
                            {
                                lstCol2.AddRange(new[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "Alias (System.String)", "AssistantName (System.String)", "Manager (System.String)", "MiddleName (System.String)", "Mileage (System.String)", "NickName (System.String)", "Notes (System.String)", "OfficeLocation (System.String)", "First Name (System.String)", "Full Name (System.String)", "Last Name (System.String)", "Profession (System.String)", "Surname (System.String)", "Business Phone (System.String)", "Home Phone (System.String)", "Mobile Number (System.String)", "Fax Number (System.String)", "Company (System.String)", "Job Title (System.String)", "Address (System.String)", "Email Address (System.String)" });
                            }
                            else if (destList1.BaseTemplate == 107 || destList1.BaseTemplate == 171)
                            {
                                lstCol2.AddRange(new[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "ActualWork (System.String)", "BillingInformation (System.String)", "ChangeCount (System.String)", "Companies (System.String)", "CompleteDate (System.String)", "Contacts (System.String)", "DueDate (System.String)", "IsComplete (System.String)", "ReminderMinutesBeforeStart (System.String)", "Owner (System.String)", "% Complete (System.String)", "Sensitivity (System.String)", "StartDate (System.String)", "Task Status (System.String)", "StatusDescription (System.String)", "TotalWork (System.String)" });
                            }
                            else
                            {
                                lstCol2.AddRange(new[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "PostedTime (System.String)" });
                            }
                        }
                        else
                        {
                            if (txtExportType.Text.Trim() == "DocumentLibrary")
                            {
                                lstCol2.AddRange(new[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "PostedTime (System.String)" });
                            }
                            else if (txtExportType.Text.Trim() == "GenericList")
                            {
                                lstCol2.AddRange(new[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "PostedTime (System.String)" });
                            }
                            else if (txtExportType.Text.Trim() == "Announcements")
                            {
                                lstCol2.AddRange(new[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "PostedTime (System.String)" });
                            }
                            else if (txtExportType.Text.Trim() == "Calendar")
                            {
                                lstCol2.AddRange(new[] { "From (System.String)", "To (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "AppointmentSequenceNumber (System.String)", "AppointmentState (System.String)", "AppointmentType (System.String)", "Duration (System.String)", "End Time (System.String)", "LegacyFreeBusyStatus (System.String)", "Location (System.String)", "MeetingRequestWasSent (System.String)", "Organizer (System.String)", "ReminderDueBy (System.String)", "ReminderMinutesBeforeStart (System.String)", "Start Time (System.String)", "All Day Event (System.String)", "Recurrence (System.String)", "ToRecipients (System.String)", "CcRecipients (System.String)", "BccRecipients (System.String)" });
                            }
                            else if (txtExportType.Text.Trim() == "Contacts")
                            {
                                lstCol2.AddRange(new[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "Alias (System.String)", "AssistantName (System.String)", "Manager (System.String)", "MiddleName (System.String)", "Mileage (System.String)", "NickName (System.String)", "Notes (System.String)", "OfficeLocation (System.String)", "First Name (System.String)", "Full Name (System.String)", "Last Name (System.String)", "Profession (System.String)", "Surname (System.String)", "Business Phone (System.String)", "Home Phone (System.String)", "Mobile Number (System.String)", "Fax Number (System.String)", "Company (System.String)", "Job Title (System.String)", "Address (System.String)", "Email Address (System.String)" });
                            }
                            else if (txtExportType.Text.Trim() == "Tasks")
                            {
                                lstCol2.AddRange(new[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "ActualWork (System.String)", "BillingInformation (System.String)", "ChangeCount (System.String)", "Companies (System.String)", "CompleteDate (System.String)", "Contacts (System.String)", "DueDate (System.String)", "IsComplete (System.String)", "ReminderMinutesBeforeStart (System.String)", "Owner (System.String)", "% Complete (System.String)", "Sensitivity (System.String)", "StartDate (System.String)", "Task Status (System.String)", "StatusDescription (System.String)", "TotalWork (System.String)" });
                            }
                            else
                            {
                                lstCol2.AddRange(new[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "PostedTime (System.String)" });
                            }
                        }
                    }

                    if (drpDatabases.SelectedIndex == 0)
                    {
                        for (int i = 0; i <= (SqlDBDataReader.FieldCount - 1); i++)
                        {
                            lstCol2.Add(SqlDBDataReader.GetName(i) + " (" + SqlDBDataReader.GetDataTypeName(i) + ")");
                        }
                    }
                    if (drpDatabases.SelectedIndex == 1)
                    {
                        for (int i = 0; i <= (OracleDBDataReader.FieldCount - 1); i++)
                        {
                            lstCol2.Add(OracleDBDataReader.GetName(i) + " (" + OracleDBDataReader.GetDataTypeName(i) + ")");
                        }
                    }
                    if (drpDatabases.SelectedIndex == 5)
                    {
                        for (int i = 0; i <= (OdbcDBDataReader.FieldCount - 1); i++)
                        {
                            lstCol2.Add(OdbcDBDataReader.GetName(i) + " (" + OdbcDBDataReader.GetDataTypeName(i) + ")");
                        }
                    }
                    else if (drpDatabases.SelectedIndex == 4)
                    {
                        var web = destinationClientContext.Web;
                        var myLists1 = web.Lists;
                        destinationClientContext.Load(myLists1);
                        destinationClientContext.ExecuteQuery();
                        var list1 = myLists1.GetByTitle(drpList.SelectedItem.ToString());

                        destinationClientContext.Load(list1);
                        destinationClientContext.ExecuteQuery();

                        destinationClientContext.Load(list1.Fields);
                        destinationClientContext.ExecuteQuery();
                        var Flds1 = list1.Fields;

                        foreach (Field fld in Flds1)
                        {
                            try
                            {
                                if (fld.Hidden != true && fld.InternalName != "ID" && fld.InternalName.ToLower() != "attachments" && !fld.ReadOnlyField && fld.TypeAsString != "BusinessData" && fld.FieldTypeKind != FieldType.Computed && fld.FieldTypeKind != FieldType.ModStat)
                                {
                                    lstCol2.Add(fld.Title + " (" + fld.TypeAsString + ")");
                                    DGVCol2.ValueMember = fld.Title;
                                }
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.GetInstance().WriteToLog("SrcLstColumns", "SrcLstColumns_Add", ex.Message + " FieldName: " + fld.Title);
                            }
                        }
                    }

                    foreach (string column in lstCol2)
                    {
                        string a = column;
                        try
                        {
                            DGVCol2.Items.Add(a);
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.GetInstance().WriteToLog("NewList_DbColumns", "NewList_DbCOlumnsAdd", ex.Message + " Column: " + a);
                        }

                    }
                    foreach (string item in lstTypeDataSource)
                    {
                        try
                        {
                            DGVCol1Type.Items.Add(item);
                        }
                        catch
                        {
                        }
                    }

                    dgSPDetails.Columns.Add(DGVCol1);
                    dgSPDetails.Columns.Add(DGVCol1Type);
                    dgSPDetails.Columns.Add(DGVCol2);
                    dgSPDetails.Columns.Add(DGVCol3);

                    DGVCol1.Width = 180;
                    DGVCol1Type.Width = 150;
                    DGVCol2.Width = 200;
                    DGVCol3.Width = 100;

                    DGVCol3.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;

                }
                if (isEditMode)
                {

                    updateMappingForEditTask(treeSelectedNode);
                }

            }
            catch (Exception ex)
            {
                ErrorLog.GetInstance().WriteToLog("LoadMappings", "LoadColumnMappings", ex.Message);
                MessageBox.Show(ex.Message, "Load Mappings", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                if (destinationClientContext != null)
                {
                    destinationClientContext.Dispose();
                }
                if (destinationClientContextWeb != null)
                {
                    destinationClientContextWeb.Dispose();
                }
            }
        }
    }
}
