using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Data.OracleClient;
using System.Data;
using System.Data.Odbc;
using System.Net.Mail;
using System.Net;
using Microsoft.SharePoint.Client;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Net.Security;
using System.Data.OleDb;
namespace ExternalConnector
{
    public partial class frmSPDetails : System.Windows.Forms.Form
    {
        public DataTable PullData(string connString, string selectStatement, int sourceIndex)
        {
            DataTable dt = new DataTable();
            try
            {
                if (sourceIndex == 0)
                {
                    using (SqlConnection conn = new SqlConnection(connString))
                    using (SqlCommand cmd = new SqlCommand(selectStatement, conn))
                    using (SqlDataAdapter da = new SqlDataAdapter(cmd))
                    {
                        conn.Open();
                        da.Fill(dt);
                        conn.Close();
                        da.Dispose();
                    }
                }
                else if (sourceIndex == 1)
                {
                    using (OracleConnection conn = new OracleConnection(connString))
                    using (OracleCommand cmd = new OracleCommand(selectStatement, conn))
                    using (OracleDataAdapter da = new OracleDataAdapter(cmd))
                    {
                        conn.Open();
                        da.Fill(dt);
                        conn.Close();
                        da.Dispose();
                    }
                }
                else if (sourceIndex == 2) //csv file
                {
                    CsvToTable ct = new CsvToTable();
                    dt = ct.csvImport(connString);
                }
                else if (sourceIndex == 3) //xlsx
                {
                    XlsxToTable xlt = new XlsxToTable();
                    dt = xlt.xlsUpdate(connString);
                }
                else if (sourceIndex == 5)
                {
                    using (OdbcConnection conn = new OdbcConnection(connString))
                    using (OdbcCommand cmd = new OdbcCommand(selectStatement, conn))
                    using (OdbcDataAdapter da = new OdbcDataAdapter(cmd))
                    {
                        conn.Open();
                        da.Fill(dt);
                        conn.Close();
                        da.Dispose();
                    }
                }
                else if (sourceIndex == 4)
                {
                    using (OdbcConnection conn = new OdbcConnection(connString))
                    using (OdbcCommand cmd = new OdbcCommand(selectStatement, conn))
                    using (OdbcDataAdapter da = new OdbcDataAdapter(cmd))
                    {
                        conn.Open();
                        da.Fill(dt);
                        conn.Close();
                        da.Dispose();
                    }
                }
            }
            catch (Exception e)
            {
                Traces.Log.GetInstance().WriteToLog("PullData", "PullData()", e.Message);
            }
            return dt;
        }
        public object ConvertValueToFieldType(string lstName, string fieldName, string fieldValue, ListItem item)
        {
            object retVal = fieldValue;
            try
            {
                using (ClientContext clientContext = new ClientContext(txtSharePointSiteUrl.Text))
                {                    
                    if (cmbSharePointAuthentication.SelectedIndex == 3)
                    {
                        clientContext.ExecutingWebRequest += (senderWebRequest, eWebRequest) =>
                                {
                                    eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new System.Net.CookieContainer();
                                    eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
                                    foreach (System.Net.Cookie cookie in coll)
                                    {
                                        eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                                    }
                                };
                    }
                    else if (cmbSharePointAuthentication.SelectedIndex == 2)
                    {
                        var securePassword = new SecureString();
                        string pass = txtSharePointPassword.Text.Trim();
                        foreach (char c in pass) { securePassword.AppendChar(c); }
                        clientContext.Credentials = new SharePointOnlineCredentials(cmbSharePointUserName.Text.Trim(), securePassword);
                    }
                    else if (cmbSharePointAuthentication.SelectedIndex == 1)
                    {
                        clientContext.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                        clientContext.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());    
                    }
                    else if (cmbSharePointAuthentication.SelectedIndex == 0)
                    {
                        if (txtSharePointPassword.Text == "StoredCredentials")
                        {                            
                                clientContext.Credentials = System.Net.CredentialCache.DefaultCredentials;
                        }
                        else
                        {                            
                            if (cmbSharePointUserName.Text.Trim().Contains("\\"))
                            {
                                string[] strArray = cmbSharePointUserName.Text.Trim().Split('\\');
                                clientContext.Credentials = new NetworkCredential(strArray[1], txtSharePointPassword.Text.Trim(), strArray[0]);
                            } 
                            else
                            {
                                clientContext.Credentials = new NetworkCredential(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                            }                            
                            ServicePointManager.ServerCertificateValidationCallback = RemoteCertificateValidate;
                            try
                            {
                                clientContext.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>((objsender, objE) => { objE.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f"); });
                            }
                            catch (Exception ex)
                            {
                                Traces.Log.GetInstance().WriteToLog("frmSPDetails", "ConvertValueToFieldType()", ex.Message);
                            }
                        }
                    }
                    Web web = clientContext.Web;
                    clientContext.Load(web.Lists);
                    clientContext.ExecuteQuery();

                    List required = web.Lists.GetByTitle(lstName);
                    clientContext.Load(required, l => l.Id);
                    clientContext.ExecuteQuery();
                    clientContext.Load(required.Fields);
                    clientContext.ExecuteQuery();
                    Field curField = required.Fields.GetByInternalNameOrTitle(fieldName);
                    var query = new CamlQuery();
                    query.ViewXml = "<View><RowLimit>100</RowLimit></View>";
                    clientContext.Load(curField, f => f.FieldTypeKind, f => f.Title, f => f.InternalName, f => f.TypeAsString);
                    clientContext.ExecuteQuery();
                    #region search field type and create value accordingly
                    try
                    {
                        switch (curField.FieldTypeKind)
                        {
                            case Microsoft.SharePoint.Client.FieldType.Text:
                            case Microsoft.SharePoint.Client.FieldType.Note:
                            case Microsoft.SharePoint.Client.FieldType.Counter:
                                retVal = fieldValue;
                                break;
                            case Microsoft.SharePoint.Client.FieldType.DateTime:
                                DateTime dt;
                                dt = DateTime.Now;
                                if (DateTime.TryParse(fieldValue, out dt))
                                {
                                    TimeSpan ts = DateTime.Now - DateTime.UtcNow;
                                    retVal = dt.Subtract(ts);
                                }
                                break;
                            case Microsoft.SharePoint.Client.FieldType.Integer:

                                int tempInt;
                                if (Int32.TryParse(fieldValue, out tempInt))
                                    retVal = tempInt;
                                break;
                            case Microsoft.SharePoint.Client.FieldType.Number:
                                string numberValue = GetNumberValue(required.Id, clientContext, curField.InternalName, fieldValue);
                                double numberVal = 0;
                                if (numberValue != null)
                                {
                                    numberVal = Double.Parse(numberValue);
                                }
                                retVal = numberVal;
                                break;
                            case Microsoft.SharePoint.Client.FieldType.User:
                                retVal = GetUserObject(fieldValue, clientContext);
                                break;
                            case Microsoft.SharePoint.Client.FieldType.Lookup:
                                FieldLookup lookupField = clientContext.CastTo<FieldLookup>(curField);
                                clientContext.Load(lookupField);
                                clientContext.ExecuteQuery();
                                retVal = lookupsearchs(lookupField, required.Id, clientContext, curField.InternalName, fieldValue);
                                break;

                            case Microsoft.SharePoint.Client.FieldType.Choice:
                                retVal = getChoiceObject(required.Id, clientContext, curField.InternalName, fieldValue);
                                break;
                            case Microsoft.SharePoint.Client.FieldType.MultiChoice:
                                retVal = GetMultiChoiceObject(required.Id, clientContext, curField.InternalName, fieldValue);
                                break;
                            case Microsoft.SharePoint.Client.FieldType.Currency:
                                string currencyValue = GetCurrencyValue(required.Id, clientContext, curField.InternalName, fieldValue);
                                double currencyVal = 0;
                                if (currencyValue != null)
                                {
                                    currencyVal = Double.Parse(currencyValue);
                                }
                                retVal = currencyVal;
                                break;
                            case Microsoft.SharePoint.Client.FieldType.Boolean:
                                if (String.Equals(fieldValue.ToLower(), "yes"))
                                {
                                    retVal = "True";
                                }
                                else if (String.Equals(fieldValue.ToLower(), "no"))
                                {
                                    retVal = "False";
                                }
                                break;
                            case Microsoft.SharePoint.Client.FieldType.Invalid:
                                if (curField.TypeAsString == "BusinessData")
                                {
                                    retVal = fieldValue;
                                }
                                else if (String.Equals(curField.TypeAsString, "TaxonomyFieldType"))
                                {
                                    retVal = GetTaxonomyFieldValueSingle(required.Id, curField.InternalName, fieldValue);
                                }
                                break;
                            default:
                                retVal = fieldValue;
                                break;
                        }
                    }
                    catch (Exception e)
                    {
                        Traces.Log.GetInstance().WriteToLog("ConvertValueToFieldType", "ConvertValueToFieldType()", e.Message + " Field: " + curField.Title);
                    }
                    #endregion
                }
            }
            catch (Exception ex)
            {
                Traces.Log.GetInstance().WriteToLog("ConvertValueToFieldType", "ConvertValueToFieldType()", ex.Message);
            }
            return retVal;
        }    
        private string GetNumberValue(Guid lstid, ClientContext clientContext, string fieldName, string fieldValue)
        {
            string finalValue = null;
            try
            {
                Web web = clientContext.Web;
                List required = web.Lists.GetById(lstid);
                FieldNumber fieldToUpdate = clientContext.CastTo<FieldNumber>(required.Fields.GetByInternalNameOrTitle(fieldName));
                clientContext.Load(fieldToUpdate, fldminValue => fldminValue.MinimumValue, fldminValue => fldminValue.MaximumValue);
                clientContext.ExecuteQuery();
                double minfldValue = fieldToUpdate.MinimumValue;
                double maxfldValue = fieldToUpdate.MaximumValue;
                double originalValue = Double.Parse(fieldValue);
                if (originalValue < minfldValue || originalValue > maxfldValue)
                {
                    finalValue = null;
                }
                else
                {
                    finalValue = originalValue.ToString();
                }
            }
            catch (Exception e)
            {
                Traces.Log.GetInstance().WriteToLog("GetNumberValue", "GetNumberValue()", e.Message);
                return null;
            }
            return finalValue;
        }
        private FieldUserValue[] GetUserObject(string values, ClientContext clientContext)
        {
            List<FieldUserValue> userObject = new List<FieldUserValue>();
            try
            {
                string[] vals = values.Split(';');
                foreach (string user in vals)
                {
                    try
                    {
                        User requiredUser = clientContext.Web.EnsureUser(user);
                        if (requiredUser != null)
                        {
                            FieldUserValue updateUser = new FieldUserValue();
                            clientContext.Load<User>(requiredUser, u => u.Id);
                            clientContext.ExecuteQuery();
                            updateUser.LookupId = requiredUser.Id;
                            userObject.Add(updateUser);
                        }
                    }
                    catch (Exception e)
                    {
                        Traces.Log.GetInstance().WriteToLog("GetUserObject", "GetUserObject()", e.Message + " UserObject: " + user);
                    }
                }
            }
            catch (Exception e)
            {
                Traces.Log.GetInstance().WriteToLog("GetUserObject", "GetUserObject()", e.Message);
            }
            return userObject.ToArray();
        }
        private string GetCurrencyValue(Guid lstid, ClientContext clientContext, string fieldName, string fieldValue)
        {
            string finalValue = null;
            try
            {
                Web web = clientContext.Web;
                List required = web.Lists.GetById(lstid);
                FieldCurrency fieldToUpdate = clientContext.CastTo<FieldCurrency>(required.Fields.GetByInternalNameOrTitle(fieldName));
                clientContext.Load(fieldToUpdate, fldminValue => fldminValue.MinimumValue, fldminValue => fldminValue.MaximumValue);
                clientContext.ExecuteQuery();
                double minfldValue = fieldToUpdate.MinimumValue;
                double maxfldValue = fieldToUpdate.MaximumValue;
                double originalValue = Double.Parse(fieldValue);
                if (originalValue < minfldValue || originalValue > maxfldValue)
                {
                    finalValue = null;
                }
                else
                {
                    finalValue = originalValue.ToString();
                }
            }
            catch (Exception e)
            {
                Traces.Log.GetInstance().WriteToLog("GetCurrencyValue", "GetCurrencyValue()", e.Message);
            }
            return finalValue;
        }
        private string getUserObject(string userName, ClientContext clientContext)
        {
            try
            {
                Web web = clientContext.Web;
                if (userName.Contains(";"))
                {
                    string[] vals = userName.Split(';');
                    userName = "";
                    foreach (string user in vals)
                    {
                        userName = userName + web.EnsureUser(user).LoginName + ";";
                    }
                }
                else
                {
                    userName =  web.EnsureUser(userName).LoginName + ";";
                }
            }
            catch (Exception e)
            {
                Traces.Log.GetInstance().WriteToLog("userobject", "userobject()", e.Message);
            }
            return userName;
        }
        private String getChoiceObject(Guid lstid, ClientContext clientContext, string fieldName, string fieldValue)
        {
            string finalValue = null;
            try
            {
                Web web = clientContext.Web;
                List required = web.Lists.GetById(lstid);
                FieldChoice fieldToUpdate = clientContext.CastTo<FieldChoice>(required.Fields.GetByInternalNameOrTitle(fieldName));
                List<string> availableChoices = new List<string>();
                clientContext.Load(fieldToUpdate, fields => fields.Choices);
                clientContext.ExecuteQuery();
                foreach (var currentChoice in ((FieldMultiChoice)fieldToUpdate).Choices)
                {
                    availableChoices.Add(currentChoice);
                }
                if (availableChoices.Contains(fieldValue))
                    finalValue = fieldValue;
                else
                    finalValue = null;
            }
            catch (Exception e)
            {
                Traces.Log.GetInstance().WriteToLog("GetChoiceObject", "GetChoiceObject()", e.Message);
            }
            return finalValue;
        }
        private string[] GetMultiChoiceObject(Guid lstid, ClientContext clientContext, string fieldName, string fieldValue)
        {
            List<string> finalValue = new List<string>();
            try
            {
                Web web = clientContext.Web;
                List required = web.Lists.GetById(lstid);
                string[] multivals=null;
                FieldMultiChoice fieldToUpdate = clientContext.CastTo<FieldMultiChoice>(required.Fields.GetByInternalNameOrTitle(fieldName));
                if (fieldValue.Contains(";"))
                {
                    multivals = fieldValue.Split(';');
                }
                else if (fieldValue.Contains(","))
                {
                    multivals = fieldValue.Split(',');
                }                
                List<string> availableChoices = new List<string>();
                clientContext.Load(fieldToUpdate, fields => fields.Choices);
                clientContext.ExecuteQuery();
                foreach (var currentChoice in fieldToUpdate.Choices)
                {
                    availableChoices.Add(currentChoice);
                }
                if (multivals != null)
                {
                    foreach (var innerItem in multivals)
                    {
                        if (availableChoices.Contains(innerItem.Trim()))
                        {
                            finalValue.Add(innerItem.Trim());
                        }
                    }
                }
                else
                {
                    if (availableChoices.Contains(fieldValue))
                        finalValue.Add(fieldValue);
                }
            }
            catch (Exception e)
            {
                Traces.Log.GetInstance().WriteToLog("GetMultiCHoiceobject", "GetMultiChoiceObject()", e.Message);
            }
            return finalValue.ToArray();
        }
        private void BtnPreview_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            string selectStatement = string.Empty;
            if (rdbManualQuery.Checked == true)
            {
                selectStatement = txt_query.Text.Trim();
            }
            else
            {
                selectStatement = txt_stp.Text.Trim();
            }
            PreviewDialog preview = new PreviewDialog(connString, selectStatement, this.cboSourceType.SelectedIndex);
            preview.StartPosition = FormStartPosition.CenterScreen;
            preview.ShowDialog();
            this.Cursor = Cursors.Default;
        }
        private void cbLocation_SelectedIndexChanged(object sender, EventArgs e)
        {
            pnlDatabaseSource.Visible = false;
            pnlSharePointSource.Visible = false;
            grpDatabase.Text = "Connect to a database";
            lblDatabaseName.Text = "Select or enter a database name";
            cmbDatabaseName.DataSource = null;
            txtServerName.Text = string.Empty;
            if (this.cboSourceType.SelectedIndex == 4)
            {
                pnlSharePointSource.Visible = true;
                pnlSharePointSource.Dock = DockStyle.Fill;
            }
            else
            {
                pnlDatabaseSource.Visible = true;
                pnlDatabaseSource.Dock = DockStyle.Fill;
            }                   
            lblOdbcDriver.Visible = false;
            cboODBCDriver.Visible = false;
            if (this.cboSourceType.SelectedIndex == 5)
            {
                btnBrowseFile.Visible = false;
                if (isEditMode == false)
                    this.rdbManualQuery.Checked = true;
                lblServerName.Text = "Server name:";
                grpDatabaseAuthentication.Visible = true;
                grpDatabase.Visible = true;
                lblServerName.Visible = true;
                txtServerName.Visible = true;
                lblOdbcDriver.Visible = true;
                cboODBCDriver.Visible = true;
                string[] files = ReadCsvFile();
                if (files.Length > 0)
                {
                    cboODBCDriver.DataSource = files;
                    cboODBCDriver.SelectedIndex = 0;
                }
            }
            if (this.cboSourceType.SelectedIndex == 0 || this.cboSourceType.SelectedIndex == 1)
            {
                btnBrowseFile.Visible = false;
                lblServerName.Text = "Server name:";
                grpDatabaseAuthentication.Visible = true;
                grpDatabase.Visible = true;
                lblServerName.Visible = true;
                txtServerName.Visible = true;
                if (this.cboSourceType.SelectedIndex == 1)
                {
                    grpDatabase.Text = "Connect to a schema";
                    lblDatabaseName.Text = "Select or enter a schema name";
                }                            
            }
            else if (this.cboSourceType.SelectedIndex == 4)
            {
                btnBrowseFile.Visible = false;
                lblServerName.Text = "Server name:";
                grpDatabaseAuthentication.Visible = false;
                grpDatabase.Visible = false;
                lblServerName.Visible = false;
                txtServerName.Visible = false;
            }
            else if (this.cboSourceType.SelectedIndex == 2 || this.cboSourceType.SelectedIndex == 3 || this.cboSourceType.SelectedIndex == 6)
            {
                btnBrowseFile.Visible = true;
                lblServerName.Text = "Browse:";
                grpDatabaseAuthentication.Visible = false;
                grpDatabase.Visible = false;
                lblServerName.Visible = true;
                txtServerName.Visible = true;
            }
        }
        private void btnFileNamePath_Click(object sender, EventArgs e)
        {
            openFileDialog1.FileName = "";
            if (cboSourceType.Text.ToLower().Contains(".xlsx"))
            {
                openFileDialog1.Filter = ".xlsx files |*.xlsx";
            }
            if (cboSourceType.Text.ToLower().Contains(".csv"))
            {
                openFileDialog1.Filter = ".csv files |*.csv";
            }
            if (cboSourceType.Text.ToLower().Contains(".pst"))
            {
                openFileDialog1.Filter = ".pst files |*.pst";
            }
            if (cboSourceType.SelectedIndex == 5)
            {
                if (cboODBCDriver.Text.ToLower().Contains("*.xlsx") || cboODBCDriver.Text.ToLower().Contains("*.xls"))
                {
                    openFileDialog1.Filter = "Excel Files|*.xls;*.xlsx;*.xlsm";
                }
                if (cboODBCDriver.Text.ToLower().Contains("*.mdb") || cboODBCDriver.Text.ToLower().Contains("*.accdb") || cboODBCDriver.Text.ToLower().Contains("*.db") || cboODBCDriver.Text.ToLower().Contains("*.dbf"))
                {
                    openFileDialog1.Filter = "Access Files|*.mdb;*.accdb;*.db;*.dbf";
                }
                if (cboODBCDriver.Text.ToLower().Contains("*.csv"))
                {
                    openFileDialog1.Filter = ".csv files |*.csv";
                }
            }
            DialogResult dr = openFileDialog1.ShowDialog();
            if (dr == DialogResult.OK)
            {
                txtServerName.Text = openFileDialog1.FileName;
            }            
        }
    }
}
