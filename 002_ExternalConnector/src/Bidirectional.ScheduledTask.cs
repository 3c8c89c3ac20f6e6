using System;
using System.Windows.Forms;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Data.Sql;
using System.Data.SqlClient;
using System.Data.OracleClient;
using System.Data.Odbc;
using System.IO;
using System.Xml.Linq;
using System.Xml.Serialization;
using System.Management.Automation;
using System.Management.Automation.Runspaces;
using Pelvera.Windows.Application.Schedule;

namespace ExternalConnector
{
    public partial class Bidirectional : System.Windows.Forms.Form
    {
        public void ScheduleTaskCreation()
        {
            try
            {
                ScheduleTaskCredentials lcred = new ScheduleTaskCredentials();
                lcred.StartPosition = FormStartPosition.CenterScreen;
                lcred.ShowDialog();
                if (lcred.DialogResult == DialogResult.OK)
                {

                    String configLocation = String.Empty;
                    //settings.xml
                    String configPath = String.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), @"Pelvera", @"ExternalDataConnector", @"2x", @"Config");
                    if (!Directory.Exists(configPath)) { Directory.CreateDirectory(configPath); }
                    string CfgPath = string.Format(@"{0}\settings.xml", configPath);

                    if (!File.Exists(CfgPath))
                    {
                        configLocation = String.Format(@"{0}\{1}\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), @"ExternalDataConnector2x", @"TaskSettings");
                    }
                    else
                    {
                        XDocument xmlobject = XDocument.Load(CfgPath);
                        IEnumerable<XElement> elements = xmlobject.Descendants("AppdataFolder");
                        foreach (XElement el in elements)
                        {
                            XElement e = el;
                            try
                            {
                                configLocation = String.Format(@"{0}\{1}", e.Element("Location").Value, @"TaskSettings");
                            }
                            catch (Exception ex)
                            {
                                AppLogger.GetInstance().WriteToLog("frmSPDetails", "AppDataFolderRead", ex.Message);
                            }
                        }
                    }
                    if (!Directory.Exists(configLocation)) { Directory.CreateDirectory(configLocation); }

                    if (txtTaskName.Text.Trim() == string.Empty)
                    {
                        MessageBox.Show("Connection name cannot be empty", "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return;
                    }
                    else
                    {
                        if ((taskExists(string.Format(@"{0}\{1}", configLocation, txtTaskName.Text.Trim()))) && (!isEditMode))
                        {
                            MessageBox.Show("Connection with the same name already exists. Create a connection with an unique name", "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            return;
                        }
                    }
                    DataTable dtTask = new DataTable("TaskProperties");

                    dtTask.Columns.Add("TaskType");
                    dtTask.Columns.Add("DestinationUrl");
                    dtTask.Columns.Add("DestSpAuthenticationType");
                    dtTask.Columns.Add("DestWndUserName");
                    dtTask.Columns.Add("FedAuthUrl");
                    dtTask.Columns.Add("WndCredType");
                    dtTask.Columns.Add("DataSourceProvider");
                    dtTask.Columns.Add("OdbcDriver");
                    dtTask.Columns.Add("DataSource");
                    dtTask.Columns.Add("DbAuthType");
                    dtTask.Columns.Add("DbUserName");
                    dtTask.Columns.Add("DataBaseName");
                    dtTask.Columns.Add("TableName");
                    dtTask.Columns.Add("SrcSPUrl");
                    dtTask.Columns.Add("SrcSpAuthType");
                    dtTask.Columns.Add("SrcWndUserName");
                    dtTask.Columns.Add("SrcFedAuthUrl");
                    dtTask.Columns.Add("SrcWndCredType");
                    dtTask.Columns.Add("DestList");
                    dtTask.Columns.Add("ListCreated");
                    dtTask.Columns.Add("ListTemplateType");
                    dtTask.Columns.Add("SrcList");
                    dtTask.Columns.Add("QueryType");
                    dtTask.Columns.Add("SelectStatement");
                    dtTask.Columns.Add("OverWriteConditions");
                    dtTask.Columns.Add("AutoSync");
                    dtTask.Columns.Add("RdbDestination");
                    dtTask.Columns.Add("RdbPublish");
                    dtTask.Columns.Add("PublishUrl");
                    dtTask.Columns.Add("PublishListName");
                    dtTask.Columns.Add("PublishFileName");
                    dtTask.Columns.Add("PublishFileFormat");
                    dtTask.Columns.Add("PublishWndCredType");
                    dtTask.Columns.Add("PublishOverwriteConditions");
                    dtTask.Columns.Add("PublishAuthType");
                    dtTask.Columns.Add("PublishUsername");
                    dtTask.Columns.Add("ExportChecked");
                    dtTask.Columns.Add("ExportPath");
                    dtTask.Columns.Add("CompleteAction");
                    DataRow drTask = dtTask.NewRow();

                    drTask["TaskType"] = "bidirectional";
                    drTask["RdbDestination"] = rdbDestination.Checked;
                    drTask["RdbPublish"] = rdbPublish.Checked;
                    drTask["AutoSync"] = autoSync.Checked;
                    drTask["TableName"] = string.Empty;
                    drTask["ExportChecked"] = exportCheckbox.Checked;
                    if (txtExe.Text.Trim() == string.Empty)
                    {
                        drTask["CompleteAction"] = string.Empty;
                    }
                    try
                    {
                        if (File.Exists(txtExe.Text.Trim()))
                        {
                            drTask["CompleteAction"] = txtExe.Text.Trim();
                        }
                        else
                        {
                            drTask["CompleteAction"] = string.Empty;
                        }

                    }
                    catch (Exception ex)
                    {
                        AppLogger.GetInstance().WriteToLog("frmSPDetails", "CompleteAction", ex.Message);
                    }
                    if (exportCheckbox.Checked)
                    {
                        drTask["ExportPath"] = txtLoc.Text.Trim();
                    }
                    if (!exportCheckbox.Checked)
                    {
                        drTask["ExportPath"] = string.Empty;
                    }

                    if (rdbPublish.Checked)
                    {
                        drTask["PublishUrl"] = txtPublishUrl.Text.Trim();
                        drTask["PublishListName"] = cmbPublishList.Text;
                        drTask["PublishFileName"] = txtPublishFile.Text.Trim();
                        drTask["PublishFileFormat"] = cmbFormat.Text;
                        drTask["PublishOverwriteConditions"] = cmbOverwrite.Text;
                        drTask["PublishWndCredType"] = authSettings.PublishWndCredType;
                        if (!isEditMode)
                        {
                            drTask["PublishAuthType"] = authSettings.AuthType;
                            if (authSettings.AuthType == 4)
                            {
                                drTask["PublishUsername"] = "Use Federated Authentication";
                            }
                            else
                            {
                                drTask["PublishUsername"] = authSettings.UserName;
                            }
                        }
                        else
                        {
                            string filepath = string.Empty;
                            if (nodeIndex == 0)
                            {
                                configPath = String.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), @"Pelvera", @"ExternalDataConnector", @"2x", @"Config");
                                if (!Directory.Exists(configPath)) { Directory.CreateDirectory(configPath); }
                                CfgPath = string.Format(@"{0}\settings.xml", configPath);
                                if (!File.Exists(CfgPath))
                                {
                                    filepath = String.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), @"ExternalDataConnector2x", @"TaskSettings", treeSelectedNode, treeSelectedNode);
                                }
                                else
                                {
                                    XDocument xmlobject = XDocument.Load(CfgPath);
                                    IEnumerable<XElement> elements = xmlobject.Descendants("AppdataFolder");
                                    foreach (XElement el in elements)
                                    {
                                        XElement e = el;
                                        try
                                        {
                                            filepath = String.Format(@"{0}\{1}\{2}\{3}.xml", e.Element("Location").Value, @"TaskSettings", treeSelectedNode, treeSelectedNode);
                                        }
                                        catch (Exception ex)
                                        {
                                            AppLogger.GetInstance().WriteToLog("frmSPDetails", "AppDataFolderRead", ex.Message);
                                        }
                                    }
                                }
                            }
                            else
                            {
                                configPath = String.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), @"Pelvera", @"ExternalDataConnector", @"2x", @"Config");
                                if (!Directory.Exists(configPath)) { Directory.CreateDirectory(configPath); }
                                CfgPath = string.Format(@"{0}\settings.xml", configPath);
                                if (!File.Exists(CfgPath))
                                {
                                    filepath = String.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), @"ExternalDataConnector2x", @"RunnowTasks", treeSelectedNode, treeSelectedNode);
                                }
                                else
                                {
                                    XDocument xmlobject = XDocument.Load(CfgPath);
                                    IEnumerable<XElement> elements = xmlobject.Descendants("AppdataFolder");
                                    foreach (XElement el in elements)
                                    {
                                        XElement e = el;
                                        try
                                        {
                                            filepath = String.Format(@"{0}\{1}\{2}\{3}.xml", e.Element("Location").Value, @"RunnowTasks", treeSelectedNode, treeSelectedNode);
                                        }
                                        catch (Exception ex)
                                        {
                                            AppLogger.GetInstance().WriteToLog("frmSPDetails", "AppDataFolderRead", ex.Message);
                                        }
                                    }
                                }
                            }
                            XDocument xmlDoc = XDocument.Load(filepath);
                            IEnumerable<XElement> Authdetails = xmlDoc.Descendants("TaskProperties");
                            foreach (XElement el in Authdetails)
                            {
                                XElement e = el;
                                drTask["PublishAuthType"] = e.Element("PublishAuthType").Value;
                                drTask["PublishUsername"] = e.Element("PublishUsername").Value;
                            }
                        }
                    }
                    else
                    {
                        drTask["PublishUrl"] = string.Empty;
                        drTask["PublishListName"] = string.Empty;
                        drTask["PublishFileName"] = string.Empty;
                        drTask["PublishFileFormat"] = string.Empty;
                        drTask["PublishOverwriteConditions"] = string.Empty;
                        drTask["PublishAuthType"] = string.Empty;
                        drTask["PublishUsername"] = string.Empty;
                        drTask["PublishWndCredType"] = string.Empty;
                    }

                    drTask["DestinationUrl"] = txtSPUrl.Text.Trim();
                    if (cmbSharepointAuth.SelectedIndex == 0)
                    {
                        drTask["DestSpAuthenticationType"] = "WindowsAuthentication";
                        drTask["DestWndUserName"] = txtSPUsername.Text.Trim();
                        if (cmbSharepointCred.Text.ToLower() == "storedcredentials")
                        {
                            drTask["WndCredType"] = "Default";
                        }
                        else
                        {
                            drTask["WndCredType"] = "Entered";
                            ProfileManager pm = new ProfileManager();
                            Array arrProfiles = pm.GetProfiles();
                            if (pm.IsProfileExists(txtSPUsername.Text.Trim()))
                            { }
                            else
                            {
                                try
                                {
                                    pm.AddProfile(txtSPUsername.Text.Trim(), cmbSharepointCred.Text.Trim());
                                }
                                catch (Exception ex)
                                {
                                    AppLogger.GetInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                }
                            }
                        }
                        drTask["FedAuthUrl"] = string.Empty;
                        txtAuthenticationDetails.Text = txtSPUsername.Text.Trim();
                    }
                    if (cmbSharepointAuth.SelectedIndex == 1)
                    {
                        drTask["DestSpAuthenticationType"] = "FormsAuthentication";
                        drTask["DestWndUserName"] = txtSPUsername.Text.Trim();
                        if (cmbSharepointCred.Text.ToLower() == "storedcredentials")
                        {
                            drTask["WndCredType"] = "Default";
                        }
                        else
                        {
                            drTask["WndCredType"] = "Entered";
                            ProfileManager pm = new ProfileManager();
                            Array arrProfiles = pm.GetProfiles();
                            if (pm.IsProfileExists(txtSPUsername.Text.Trim()))
                            { }
                            else
                            {
                                try
                                {
                                    pm.AddProfile(txtSPUsername.Text.Trim(), cmbSharepointCred.Text.Trim());
                                }
                                catch (Exception ex)
                                {
                                    AppLogger.GetInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                }
                            }
                        }
                        drTask["FedAuthUrl"] = string.Empty;
                        txtAuthenticationDetails.Text = txtSPUsername.Text.Trim();
                    }
                    if (cmbSharepointAuth.SelectedIndex == 2)
                    {
                        drTask["DestSpAuthenticationType"] = "CloudAuthentication";
                        drTask["DestWndUserName"] = txtSPUsername.Text.Trim();
                        if (cmbSharepointCred.Text.ToLower() == "storedcredentials")
                        {
                            drTask["WndCredType"] = "Default";
                        }
                        else
                        {
                            drTask["WndCredType"] = "Entered";
                            ProfileManager pm = new ProfileManager();
                            Array arrProfiles = pm.GetProfiles();
                            if (pm.IsProfileExists(txtSPUsername.Text.Trim()))
                            { }
                            else
                            {
                                try
                                {
                                    pm.AddProfile(txtSPUsername.Text.Trim(), cmbSharepointCred.Text.Trim());
                                }
                                catch (Exception ex)
                                {
                                    AppLogger.GetInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                }
                            }
                        }
                        drTask["FedAuthUrl"] = string.Empty;
                        txtAuthenticationDetails.Text = txtSPUsername.Text.Trim();
                    }
                    if (cmbSharepointAuth.SelectedIndex == 3)
                    {
                        drTask["DestSpAuthenticationType"] = "FederatedAuthentication";
                        drTask["DestWndUserName"] = string.Empty;
                        drTask["FedAuthUrl"] = txtSPUrl.Text.Trim();
                        txtAuthenticationDetails.Text = "Use Federated Authentication";
                    }

                    drTask["DataSourceProvider"] = cmbProvider.SelectedIndex;
                    if (cmbProvider.SelectedIndex != 4)
                    {
                        drTask["DataSource"] = txtSource.Text.Trim();
                        if (cmbProvider.SelectedIndex == 5)
                        {
                            drTask["OdbcDriver"] = cmbDriver.SelectedItem;
                        }
                        else
                        {
                            drTask["OdbcDriver"] = string.Empty;
                        }
                    }
                    else
                    {
                        drTask["DataSource"] = string.Empty;
                        drTask["OdbcDriver"] = string.Empty;
                    }

                    if (cmbProvider.SelectedIndex != 4 && rdbDatabaseAuth1.Checked)
                    {
                        drTask["DbAuthType"] = "WindowsAuthentication";
                        drTask["DbUserName"] = Environment.UserDomainName + "\\" + Environment.UserName;
                        txtSourceAuthDetails.Text = Environment.UserDomainName + "\\" + Environment.UserName;
                    }
                    else if (cmbProvider.SelectedIndex != 4 && rdbDatabaseAuth2.Checked)
                    {
                        drTask["DbAuthType"] = "SqlAuthentication";
                        drTask["DbUserName"] = txtDatabaseUsername.Text.Trim();
                        txtSourceAuthDetails.Text = txtDatabaseUsername.Text.Trim();
                    }
                    else
                    {
                        drTask["DbAuthType"] = string.Empty;
                        drTask["DbUserName"] = string.Empty;
                    }
                    drTask["DataBaseName"] = txtDatabase.Text.Trim();
                    if (cmbProvider.SelectedIndex == 4 || cmbProvider.SelectedIndex == 2 || cmbProvider.SelectedIndex == 3)
                    {
                        drTask["DataBaseName"] = string.Empty;
                    }
                    if (txtDatabase.Text.Trim() == "")
                    {
                        drTask["DataBaseName"] = string.Empty;
                    }
                    drTask["SrcSPUrl"] = txtOriginUrl.Text.Trim();
                    if (cmbProvider.SelectedIndex == 4)
                    {
                        if (cmbOriginAuth.SelectedIndex == 0)
                        {
                            drTask["SrcSpAuthType"] = "WindowsAuthentication";
                            drTask["SrcWndUserName"] = txtOriginUsername.Text.Trim();
                            txtSourceAuthDetails.Text = txtOriginUsername.Text.Trim();
                            drTask["SrcList"] = cmbLists.SelectedItem.ToString();
                            if (txtOriginPassword.Text.ToLower() == "storedcredentials")
                            {
                                drTask["SrcWndCredType"] = "Default";
                            }
                            else
                            {
                                drTask["SrcWndCredType"] = "Entered";
                                ProfileManager pm = new ProfileManager();
                                Array arrProfiles = pm.GetProfiles();
                                if (pm.IsProfileExists(txtOriginUsername.Text.Trim()))
                                { }
                                else
                                {
                                    try
                                    {
                                        pm.AddProfile(txtOriginUsername.Text.Trim(), txtOriginPassword.Text.Trim());
                                    }
                                    catch (Exception ex)
                                    {
                                        AppLogger.GetInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                    }
                                }
                            }
                        }
                        if (cmbOriginAuth.SelectedIndex == 1)
                        {
                            drTask["SrcSpAuthType"] = "FormsAuthentication";
                            drTask["SrcWndUserName"] = txtOriginUsername.Text.Trim();
                            txtSourceAuthDetails.Text = txtOriginUsername.Text.Trim();
                            drTask["SrcList"] = cmbLists.SelectedItem.ToString();
                            if (txtOriginPassword.Text.ToLower() == "storedcredentials")
                            {
                                drTask["SrcWndCredType"] = "Default";
                            }
                            else
                            {
                                drTask["SrcWndCredType"] = "Entered";
                                ProfileManager pm = new ProfileManager();
                                Array arrProfiles = pm.GetProfiles();
                                if (pm.IsProfileExists(txtOriginUsername.Text.Trim()))
                                { }
                                else
                                {
                                    try
                                    {
                                        pm.AddProfile(txtOriginUsername.Text.Trim(), txtOriginPassword.Text.Trim());
                                    }
                                    catch (Exception ex)
                                    {
                                        AppLogger.GetInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                    }
                                }
                            }
                        }
                        if (cmbOriginAuth.SelectedIndex == 2)
                        {
                            drTask["SrcSpAuthType"] = "CloudAuthentication";
                            drTask["SrcWndUserName"] = txtOriginUsername.Text.Trim();
                            txtSourceAuthDetails.Text = txtOriginUsername.Text.Trim();
                            drTask["SrcList"] = cmbLists.SelectedItem.ToString();
                            if (txtOriginPassword.Text.ToLower() == "storedcredentials")
                            {
                                drTask["SrcWndCredType"] = "Default";
                            }
                            else
                            {
                                drTask["SrcWndCredType"] = "Entered";
                                ProfileManager pm = new ProfileManager();
                                Array arrProfiles = pm.GetProfiles();
                                if (pm.IsProfileExists(txtOriginUsername.Text.Trim()))
                                { }
                                else
                                {
                                    try
                                    {
                                        pm.AddProfile(txtOriginUsername.Text.Trim(), txtOriginPassword.Text.Trim());
                                    }
                                    catch (Exception ex)
                                    {
                                        AppLogger.GetInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                    }
                                }
                            }
                        }
                        if (cmbOriginAuth.SelectedIndex == 3)
                        {
                            drTask["SrcSpAuthType"] = "FederatedAuthentication";
                            drTask["SrcFedAuthUrl"] = txtOriginUrl.Text.Trim();
                            txtSourceAuthDetails.Text = "Use Federated Authentication";
                            drTask["SrcList"] = cmbLists.SelectedItem.ToString();
                        }

                    }
                    else
                    {
                        drTask["SrcSpAuthType"] = string.Empty;
                        drTask["SrcWndUserName"] = string.Empty;
                        drTask["SrcList"] = string.Empty;
                        drTask["SrcWndCredType"] = string.Empty;
                    }

                    if (rdbExisting.Checked)
                    {
                        drTask["DestList"] = cmbDestinationList.SelectedItem.ToString();
                        drTask["ListCreated"] = "false";
                        drTask["ListTemplateType"] = string.Empty;
                    }
                    if (rdbNew.Checked)
                    {
                        createList(txtListName.Text.Trim());
                        drTask["DestList"] = txtListName.Text.Trim();
                        drTask["ListCreated"] = "true";
                        drTask["ListTemplateType"] = cmbTListType.Text;
                    }

                    drTask["QueryType"] = "QueryBuilder";
                    drTask["SelectStatement"] = txtSelectStatement.Text.Trim();
                    drTask["OverWriteConditions"] = cmbOWriteRules.Text;

                    if (rdbDestination.Checked)
                    {
                        ColumnMappingList mappingLists = new ColumnMappingList();
                        for (int i = 0; i <= dgvMappingColumns.Rows.Count - 1; i++)
                        {
                            ColumnMapping mapping = new ColumnMapping();
                            try
                            {
                                string strListCol = string.Empty;
                                string strDbCol = string.Empty;
                                string strIsLookup = string.Empty;
                                if (rdbNew.Checked)
                                {
                                    DataGridViewTextBoxCell txtLcol = dgvMappingColumns.Rows[i].Cells[0] as DataGridViewTextBoxCell;
                                    DataGridViewComboBoxCell cmbLtype = dgvMappingColumns.Rows[i].Cells[1] as DataGridViewComboBoxCell;
                                    DataGridViewComboBoxCell cmbDbcol = dgvMappingColumns.Rows[i].Cells[2] as DataGridViewComboBoxCell;
                                    DataGridViewCheckBoxCell chkIsLkup = dgvMappingColumns.Rows[i].Cells[3] as DataGridViewCheckBoxCell;
                                    if (txtLcol.Value != null && cmbDbcol.Value != null)
                                    {
                                        strListCol = string.Format("{0 } ({1})", txtLcol.Value.ToString(), GetType(cmbLtype.Value.ToString()));
                                        strDbCol = cmbDbcol.Value.ToString();
                                        if (chkIsLkup.Value != null)
                                        {
                                            strIsLookup = chkIsLkup.Value.ToString();
                                        }
                                        else
                                        {
                                            strIsLookup = "false";
                                        }
                                    }
                                    else
                                    {
                                        strListCol = null;
                                        strDbCol = null;
                                        strIsLookup = null;
                                    }
                                }
                                else
                                {
                                    DataGridViewComboBoxCell cmbLcol = dgvMappingColumns.Rows[i].Cells[0] as DataGridViewComboBoxCell;
                                    DataGridViewComboBoxCell cmbDbcol = dgvMappingColumns.Rows[i].Cells[1] as DataGridViewComboBoxCell;
                                    DataGridViewCheckBoxCell chkIsLkup = dgvMappingColumns.Rows[i].Cells[2] as DataGridViewCheckBoxCell;
                                    if (cmbLcol.Value != null && cmbDbcol.Value != null)
                                    {
                                        strListCol = cmbLcol.Value.ToString();
                                        strDbCol = cmbDbcol.Value.ToString();
                                        if (chkIsLkup.Value != null)
                                        {
                                            strIsLookup = chkIsLkup.Value.ToString();
                                        }
                                        else
                                        {
                                            strIsLookup = "false";
                                        }
                                    }
                                    else
                                    {
                                        strListCol = null;
                                        strDbCol = null;
                                        strIsLookup = null;
                                    }
                                }

                                if (strListCol != null && strDbCol != null)
                                {
                                    mapping.listColumn = strListCol;
                                    mapping.dbColumn = strDbCol;
                                    mapping.refColumn = strIsLookup;
                                    mappingLists.mappingDetails.Add(mapping);
                                }
                            }
                            catch (Exception ex)
                            {
                                AppLogger.GetInstance().WriteToLog("TaskSchedule", "Schedule_Save()", ex.Message);
                            }
                        }
                        Directory.CreateDirectory(string.Format(@"{0}\{1}", configLocation, txtTaskName.Text.Trim()));
                        XmlSerializer writer = new XmlSerializer(typeof(ColumnMappingList));
                        StreamWriter file = new StreamWriter(configLocation + "\\" + txtTaskName.Text.Trim() + "\\Mappings.xml");
                        writer.Serialize(file, mappingLists);
                        file.Close();
                    }
                    if (joinPreviewDetails.Count > 0)
                    {
                        try
                        {
                            Directory.CreateDirectory(string.Format(@"{0}\{1}", configLocation, txtTaskName.Text.Trim()));
                            XmlSerializer joinmappingwriter = new XmlSerializer(typeof(JoinMappingList));
                            StreamWriter joinfile = new StreamWriter(configLocation + "\\" + txtTaskName.Text.Trim() + "\\JoinMappings.xml");
                            JoinMappingList joinlist = new JoinMappingList();
                            foreach (JoinMapping mapping in joinPreviewDetails)
                            {
                                try
                                {
                                    joinlist.mappingDetails.Add(mapping);
                                }
                                catch (Exception ex)
                                {
                                    AppLogger.GetInstance().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                                }
                            }
                            joinmappingwriter.Serialize(joinfile, joinlist);
                            joinfile.Close();

                            DataTable dt2 = new DataTable("JoinMappings");
                            dt2.Columns.Add("WhereQuery");
                            dt2.Columns.Add("ColumnConditions");
                            dt2.Columns.Add("SelectedTables");
                            dt2.Columns.Add("SelectedColumns");
                            dt2.Columns.Add("FinalQuery");
                            DataRow dr2 = dt2.NewRow();
                            dr2["WhereQuery"] = whereQuery;
                            if (columnconditionlist.Count > 0)
                            {
                                foreach (string condition in columnconditionlist)
                                {
                                    try
                                    {
                                        if (condition != "")
                                        {
                                            dr2["ColumnConditions"] += condition + "|";
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        AppLogger.GetInstance().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                                    }
                                }
                                dr2["ColumnConditions"] = dr2["ColumnConditions"].ToString().TrimEnd('|');
                            }
                            if (tables.Count > 0)
                            {
                                foreach (string table in tables)
                                {
                                    try
                                    {
                                        dr2["SelectedTables"] += table + ",";
                                    }
                                    catch (Exception ex)
                                    {
                                        AppLogger.GetInstance().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                                    }
                                }
                                dr2["SelectedTables"] = dr2["SelectedTables"].ToString().TrimEnd(',');
                            }
                            if (selectedcolumns.Count > 0)
                            {
                                foreach (string selectcolumn in selectedcolumns)
                                {
                                    try
                                    {
                                        dr2["SelectedColumns"] += selectcolumn + ",";
                                    }
                                    catch (Exception ex)
                                    {
                                        AppLogger.GetInstance().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                                    }
                                }
                                dr2["SelectedColumns"] = dr2["SelectedColumns"].ToString().TrimEnd(',');
                            }
                            else
                            {
                                dr2["SelectedColumns"] = string.Empty;
                            }
                            dr2["FinalQuery"] = FinalQuery;
                            dt2.Rows.Add(dr2);
                            dt2.WriteXml(configLocation + "\\" + txtTaskName.Text.Trim() + "\\JoinProperties.xml");
                        }
                        catch (Exception ex)
                        {
                            AppLogger.GetInstance().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                        }
                    }
                    ScheduleTaskSettings ts = scheduleSettings(txtTaskName.Text.Trim(), lcred.taskUser, lcred.taskPass);
                    dtTask.Rows.Add(drTask);
                    if (!Directory.Exists(string.Format(@"{0}\{1}", configLocation, txtTaskName.Text.Trim())))
                    {
                        Directory.CreateDirectory(string.Format(@"{0}\{1}", configLocation, txtTaskName.Text.Trim()));
                    }
                    dtTask.WriteXml(configLocation + "\\" + txtTaskName.Text.Trim() + "\\" + txtTaskName.Text.Trim() + ".xml");
                    taskScheduler(ts);
                    AppLogger.GetInstance().WriteToLog("TaskSchedule", "TaskScheduler()", "Task " + txtTaskName.Text + " is scheduled");
                }
                this.Close();
            }
            catch (Exception ex)
            {
                AppLogger.GetInstance().WriteToLog("TaskSchedule", "TaskScheduler()", ex.Message);
                MessageBox.Show(ex.Message, "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }
}
