using System;
using System.Windows.Forms;
using Microsoft.SharePoint.Client;
using System.Security;
using System.Net;
using System.Net.Security;
using System.ServiceModel;
using System.IO;
using Microsoft.Win32;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Security.Cryptography.X509Certificates;
using System.Data.OracleClient;
using System.Xml.XPath;
using File = System.IO.File;

namespace ExternalConnector
{
    public partial class SPToDataSource : Form
    {
        /// <summary>
        /// fields validation
        /// </summary>
        private bool fldsValidation(int tab)
        {
            ClientContext objContext;
            bool result = true;

            try
            {
                if (tab == 0)
                {
                    if (this.txtSharePointSiteUrl.Text != "")
                    {
                        objContext = new ClientContext(txtSharePointSiteUrl.Text);

                        if (cmbSharePointAuthentication.SelectedIndex == 0)
                        {
                            try
                            {
                                if (cmbSharePointUserName.Text == "")
                                {
                                    result = false;
                                }
                                else
                                {
                                    if (txtSharePointPassword.Text == "StoredCredentials")
                                    {
                                        objContext.Credentials = CredentialCache.DefaultCredentials;
                                    }
                                    else
                                    {
                                        if (cmbSharePointUserName.Text.Trim().Contains(@"\"))
                                        {
                                            string[] username = cmbSharePointUserName.Text.Trim().Split('\\');
                                            objContext.Credentials = new NetworkCredential(username[1], txtSharePointPassword.Text.Trim(), username[0]);
                                        }
                                        else
                                        {
                                            objContext.Credentials = new NetworkCredential(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                                        }

                                        ServicePointManager.ServerCertificateValidationCallback = ValidateServerCertificate;

                                        try
                                        {
                                            objContext.ExecutingWebRequest += delegate(object objsender, WebRequestEventArgs obje)
                                            {
                                                obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                                            };
                                        }
                                        catch (Exception Ex)
                                        {
                                            this.LogHandler.WriteToLog("frmSPDetails", "fldsValidation()", Ex.Message);
                                        }

                                        ProfileManager objProfileManager = new ProfileManager();
                                        string[] profiles = objProfileManager.GetProfiles();
                                        if (!objProfileManager.IsProfileExists(cmbSharePointUserName.Text.Trim()))
                                        {
                                            try
                                            {
                                                objProfileManager.AddProfile(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                                                this.LogHandler.WriteToLog("ProfileManager", "AddProfile", cmbSharePointUserName.Text.Trim() + " added in credential manager");
                                            }
                                            catch (Exception Ex)
                                            {
                                                this.LogHandler.WriteToLog("ProfileManager", "AddProfile", Ex.Message);
                                            }
                                        }
                                    }
                                }
                            }
                            catch (NullReferenceException Ex)
                            {
                                this.LogHandler.WriteToLog("fldValidation_EntCred", "TabIndex0", Ex.Message);
                                MessageBox.Show("Cannot connect to SharePoint server. See error log for more information." , "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                result = false;
                            }
                            catch (Exception Ex)
                            {
                                this.LogHandler.WriteToLog("fldValidation_EntCred", "TabIndex0", Ex.Message);
                                MessageBox.Show(Ex.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                result = false;
                            }
                        }
                        else if (cmbSharePointAuthentication.SelectedIndex == 1)
                        {
                            try
                            {
                                if (cmbSharePointUserName.Text == "")
                                {
                                    result = false;
                                }
                                else
                                {
                                    if (txtSharePointPassword.Text == "StoredCredentials")
                                    {
                                        objContext.Credentials = CredentialCache.DefaultCredentials;
                                    }
                                    else
                                    {
                                        objContext.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                                        objContext.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());

                                        ProfileManager objProfileManager = new ProfileManager();
                                        string[] profiles = objProfileManager.GetProfiles();
                                        if (!objProfileManager.IsProfileExists(cmbSharePointUserName.Text.Trim()))
                                        {
                                            try
                                            {
                                                objProfileManager.AddProfile(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                                                this.LogHandler.WriteToLog("ProfileManager", "AddProfile", cmbSharePointUserName.Text.Trim() + "added in credential manager");
                                            }
                                            catch (Exception Ex)
                                            {
                                                this.LogHandler.WriteToLog("ProfileManager", "AddProfile", Ex.Message);
                                            }
                                        }
                                    }
                                }
                            }
                            catch (NullReferenceException Ex)
                            {
                                this.LogHandler.WriteToLog("fldValidation_EntCred", "TabIndex0", Ex.Message);
                                MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                result = false;
                            }
                            catch (Exception Ex)
                            {
                                this.LogHandler.WriteToLog("fldValidation_EntCred", "TabIndex0", Ex.Message);
                                MessageBox.Show(Ex.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                result = false;
                            }
                        }
                        else if (cmbSharePointAuthentication.SelectedIndex == 2)
                        {
                            try
                            {
                                if (cmbSharePointUserName.Text == "")
                                {
                                    result = false;
                                }
                                else
                                {
                                    if (txtSharePointPassword.Text == "StoredCredentials")
                                    {
                                        objContext.Credentials = CredentialCache.DefaultCredentials;
                                    }
                                    else
                                    {
                                        SecureString temp = new SecureString();
                                        string pwd = txtSharePointPassword.Text.Trim();
                                        for (int i = 0; i < pwd.Length; i++)
                                        {
                                            char ch = pwd[i];
                                            temp.AppendChar(ch);
                                        }

                                        objContext.Credentials = new SharePointOnlineCredentials(cmbSharePointUserName.Text.Trim(), temp);

                                        ProfileManager objProfileManager = new ProfileManager();
                                        string[] profiles = objProfileManager.GetProfiles();
                                        if (!objProfileManager.IsProfileExists(cmbSharePointUserName.Text.Trim()))
                                        {
                                            try
                                            {
                                                objProfileManager.AddProfile(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                                                this.LogHandler.WriteToLog("ProfileManager", "AddProfile", cmbSharePointUserName.Text.Trim() + "added in credential manager");
                                            }
                                            catch (Exception Ex)
                                            {
                                                this.LogHandler.WriteToLog("ProfileManager", "AddProfile", Ex.Message);
                                            }
                                        }
                                    }
                                }
                            }
                            catch (NullReferenceException Ex)
                            {
                                this.LogHandler.WriteToLog("fldValidation_EntCred", "TabIndex0", Ex.Message);
                                MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                result = false;
                            }
                            catch (Exception Ex)
                            {
                                this.LogHandler.WriteToLog("fldValidation_EntCred", "TabIndex0", Ex.Message);
                                MessageBox.Show(Ex.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                result = false;
                            }
                        }
                        else if (cmbSharePointAuthentication.SelectedIndex == 3)
                        {
                            try
                            {
                                string sURL = txtSharePointSiteUrl.Text.Trim();

                                this.coll = GetAuthenticatedCookies(sURL);

                                if (this.coll == null)
                                {
                                    this.coll = GetAuthenticatedCookies(sURL, sURL, this, false);
                                }

                                objContext.ExecutingWebRequest += delegate(object sender, WebRequestEventArgs e)
                                {
                                    e.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                                    e.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;

                                    foreach (Cookie item in coll)
                                    {
                                        e.WebRequestExecutor.WebRequest.CookieContainer.Add(item);
                                    }

                                };
                            }
                            catch (NullReferenceException Ex)
                            {
                                this.LogHandler.WriteToLog("fldValidation_FedAuth", "TabIndex0", Ex.Message);
                                MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                result = false;
                            }
                            catch (Exception Ex)
                            {
                                this.LogHandler.WriteToLog("fldValidation_FedAuth", "TabIndex0", Ex.Message);
                                MessageBox.Show(Ex.Message, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                                result = false;
                            }
                        }

                        objContext.Dispose();
                    }
                    else
                    {
                        result = false;
                    }

                    if (!isSiteValid)
                    {
                        result = false;

                        fldValidation_SrcContextLoad();
                    }
                    else if (Product.EvalType == Product.EvalTypeEnum.Eval)
                    {
                        string dataFolderPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                        if (!Directory.Exists(dataFolderPath))
                        {
                            Directory.CreateDirectory(dataFolderPath);
                        }
                        string strEvalType = string.Format("{0}\\\\eval.xml", dataFolderPath);
                        if (!File.Exists(strEvalType))
                        {
                            fldValidation_SrcContextLoad();
                        }
                    }

                    if ((cmbSharePointList.Text.Trim() == string.Empty) && result)
                    {
                        MessageBox.Show("Select a valid list", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        result = false;
                    }

                }
                else if (tab == 1)
                {
                    try
                    {
                        if (cmbDatabaseType.SelectedIndex == 0)
                        {
                            if (txtDataSource.Text == "")
                            {
                                MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                result = false;
                            }
                            else if (rdbSqlAuthentication.Checked && cmbDatabaseUserName.Text == "")
                            {
                                MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                result = false;
                            }
                            else if (cmbDatabaseName.Text.Trim() == "" || cmbTableName.Text.Trim() == "")
                            {
                                MessageBox.Show("Select an external data source for integration", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                result = false;
                            }
                        }
                        else if (cmbDatabaseType.SelectedIndex == 1)
                        {
                            if (txtDataSource.Text == "")
                            {
                                MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                result = false;
                            }
                            else if (rdbSqlAuthentication.Checked && cmbDatabaseUserName.Text == "")
                            {
                                MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                result = false;
                            }
                        }
                        else if (cmbDatabaseType.SelectedIndex > 1 && cmbDatabaseType.SelectedIndex < 4)
                        {
                            if (txtDataSource.Text == "")
                            {
                                MessageBox.Show("Specify the path to export list items", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                result = false;
                            }
                            else
                            {
                                if (cmbDatabaseType.SelectedIndex == 2)
                                {
                                    if (Path.GetExtension(txtDataSource.Text.Trim().ToLower()) != ".csv")
                                    {
                                        MessageBox.Show("Specify the path to export .csv file", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                        result = false;
                                    }
                                }
                                else if (cmbDatabaseType.SelectedIndex == 3)
                                {
                                    if (Path.GetExtension(txtDataSource.Text.Trim().ToLower()) != ".xlsx")
                                    {
                                        MessageBox.Show("Specify the path to export .xlsx file", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                        result = false;
                                    }
                                }
                            }
                        }
                        else if (cmbDatabaseType.SelectedIndex == 4)
                        {
                            if (cmbOdbcDriver.Text.ToLower().Contains("*.mdb"))
                            {
                                if (txtDataSource.Text == "")
                                {
                                    MessageBox.Show("Select a local database to integrate list items", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    result = false;
                                }
                                else if (!File.Exists(txtDataSource.Text.Trim()))
                                {
                                    MessageBox.Show("Select a valid database", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    result = false;
                                }
                                else if (cmbTableName.Text.Trim() == "")
                                {
                                    MessageBox.Show("Select a valid table to integrate list items", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    result = false;
                                }
                            }
                            else if (cmbOdbcDriver.Text.ToLower().Contains("*.xls") || cmbOdbcDriver.Text.ToLower().Contains("*.xlsx") || cmbOdbcDriver.Text.ToLower().Contains("*.csv"))
                            {
                                if (txtDataSource.Text == "")
                                {
                                    MessageBox.Show("Specify the path to export list items", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    result = false;
                                }
                                else
                                {
                                    if (cmbOdbcDriver.Text.ToLower().Contains("*.csv"))
                                    {
                                        if (Path.GetExtension(txtDataSource.Text.Trim().ToLower()) != ".csv")
                                        {
                                            MessageBox.Show("Specify the path to export .csv file", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                            result = false;
                                        }
                                    }
                                    else if (cmbOdbcDriver.Text.ToLower().Contains("*.xls") || cmbOdbcDriver.Text.ToLower().Contains("*.xlsx"))
                                    {
                                        if (Path.GetExtension(txtDataSource.Text.Trim().ToLower()) != ".xlsx")
                                        {
                                            MessageBox.Show("Specify the path to export .xlsx file", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                            result = false;
                                        }
                                    }
                                }
                            }
                            else if (cmbOdbcDriver.Text.ToLower().Contains("oracle"))
                            {
                                if (txtDataSource.Text == "")
                                {
                                    MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    result = false;
                                }
                                else if (rdbSqlAuthentication.Checked && cmbDatabaseUserName.Text == "")
                                {
                                    MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    result = false;
                                }
                            }
                            else
                            {
                                if (txtDataSource.Text == "")
                                {
                                    MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    result = false;
                                }
                                else if (rdbSqlAuthentication.Checked && cmbDatabaseUserName.Text == "")
                                {
                                    MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    result = false;
                                }
                                else if (cmbDatabaseName.Text.Trim() == "" || cmbTableName.Text.Trim() == "")
                                {
                                    MessageBox.Show("Select an external data source for integration", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    result = false;
                                }
                            }
                        }
                    }
                    catch (Exception Ex)
                    {
                        this.LogHandler.WriteToLog("SQLAuthentication", "TabIndex1", Ex.Message);
                        MessageBox.Show(Ex.Message, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        result = false;
                    }
                }
                else if (tab == 2)
                {
                    int noOfReferenceColumns = 0;
                    for (int i = 0; i <= dgvDataMappings.Rows.Count - 1; i++)
                    {
                        try
                        {
                            DataGridViewCheckBoxCell checkBoxCell = dgvDataMappings.Rows[i].Cells[2] as DataGridViewCheckBoxCell;

                            if (checkBoxCell.Value != null)
                            {
                                if (checkBoxCell.Value.ToString().ToLower() == "true")
                                {
                                    noOfReferenceColumns++;
                                }
                            }
                        }
                        catch (Exception Ex)
                        {
                            this.LogHandler.WriteToLog("MappingColumns", "Tab7_ColumnMappings", Ex.Message + " i=" + i);
                        }
                    }

                    string validationMessage = Tab7_ValidateColumnMappings();

                    if (validationMessage == string.Empty)
                    {
                        if (noOfReferenceColumns == 0)
                        {
                            MessageBox.Show("Select at least one reference column", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            result = false;
                        }
                        else
                        {
                            try
                            {
                                LoadTaskSettings();
                            }
                            catch (Exception Ex)
                            {
                                this.LogHandler.WriteToLog("FldValidation", "TabIndex8", Ex.Message);
                            }

                            result = true;
                        }
                    }
                    else
                    {
                        result = false;
                        MessageBox.Show(validationMessage, "Mappings Validation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                }
                else if (tab == 3)
                {
                    if (!chkPerformUpdate.Checked && !chkPerformDelete.Checked && !chkPerformAdd.Checked)
                    {
                        result = false;
                        MessageBox.Show("Select atleast one option to proceed", "Perform operation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                }
                else if (tab == 4)
                {
                    if (MessageBox.Show("Are you sure you want to perform the selected operations?", "Records", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                    {
                        lblStatus.Text = "";
                        result = true;
                    }
                    else
                    {
                        result = false;
                    }
                }
            }
            catch (Exception Ex)
            {
                this.LogHandler.WriteToLog("btnNext_Validation", "fldsValidation", Ex.Message);
                MessageBox.Show("Ensure whether the entered SharePoint URL is valid", "Context", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                result = false;
            }

            return result;
        }
    }
}
