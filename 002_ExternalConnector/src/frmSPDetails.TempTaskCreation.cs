using Microsoft.SharePoint.Client;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Management.Automation;
using System.Management.Automation.Runspaces;
using System.Security;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using Pelvera.Windows.Application;
using Microsoft.Exchange.WebServices.Data;
using ExchangeMailExtractor;

namespace ExternalConnector
{
    public partial class frmSPDetails : System.Windows.Forms.Form
    {
        public void TempTaskCreation()
        {
            try
            {
                string runNowFolder = string.Empty;
                string settingsPath = String.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                if (!Directory.Exists(settingsPath))
                {
                    Directory.CreateDirectory(settingsPath);
                }
                string settingsFile = String.Format("{0}\\settings.xml", settingsPath);
                if (!System.IO.File.Exists(settingsFile))
                {
                    runNowFolder = String.Format("{0}\\{1}\\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks");
                }
                else
                {
                    XDocument xmlDoc = XDocument.Load(settingsFile);
                    IEnumerable<XElement> elements = xmlDoc.Descendants("AppdataFolder");
                    foreach (XElement element in elements)
                    {
                        try
                        {
                            runNowFolder = String.Format("{0}\\{1}", element.Element("Location").Value, "RunnowTasks");
                        }
                        catch (Exception ex)
                        {
                            Logger.getInstance().WriteToLog("frmSPDetails", "AppDataFolderRead", ex.Message);
                        }
                    }
                }
                if (tbxConnectionName.Text.Trim() == string.Empty)
                {
                    MessageBox.Show("Connection name cannot be empty", "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                if (taskExists(String.Format("{0}\\{1}", runNowFolder, tbxConnectionName.Text.Trim())) && !(isEditMode))
                {
                    MessageBox.Show("Connection with the same name already exists. Create a connection with an unique name", "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                else
                {
                    String TaskName = tbxConnectionName.Text.Trim();
                    if (!Directory.Exists(runNowFolder))
                    {
                        Directory.CreateDirectory(runNowFolder);
                    }
                    DataTable taskProperties = new DataTable("TaskProperties");
                    taskProperties.Columns.Add("TaskType");
                    taskProperties.Columns.Add("DestinationUrl");
                    taskProperties.Columns.Add("DestSpAuthenticationType");
                    taskProperties.Columns.Add("DestWndUserName");
                    taskProperties.Columns.Add("WndCredType");
                    taskProperties.Columns.Add("FedAuthUrl");
                    taskProperties.Columns.Add("DataSourceProvider");
                    taskProperties.Columns.Add("DataSource");
                    taskProperties.Columns.Add("OdbcDriver");
                    taskProperties.Columns.Add("DbAuthType");
                    taskProperties.Columns.Add("DbUserName");
                    taskProperties.Columns.Add("DataBaseName");
                    taskProperties.Columns.Add("TableName");
                    taskProperties.Columns.Add("SrcSPUrl");
                    taskProperties.Columns.Add("SrcSpAuthType");
                    taskProperties.Columns.Add("SrcWndUserName");
                    taskProperties.Columns.Add("SrcWndCredType");
                    taskProperties.Columns.Add("SrcFedAuthUrl");
                    taskProperties.Columns.Add("DestList");
                    taskProperties.Columns.Add("ListCreated");
                    taskProperties.Columns.Add("ListTemplateType");
                    taskProperties.Columns.Add("SrcList");
                    taskProperties.Columns.Add("QueryType");
                    taskProperties.Columns.Add("SelectStatement");
                    taskProperties.Columns.Add("OverWriteConditions");
                    taskProperties.Columns.Add("RdbDestination");
                    taskProperties.Columns.Add("RdbPublish");
                    taskProperties.Columns.Add("PublishUrl");
                    taskProperties.Columns.Add("PublishListName");
                    taskProperties.Columns.Add("PublishFileName");
                    taskProperties.Columns.Add("PublishFileFormat");
                    taskProperties.Columns.Add("PublishWndCredType");
                    taskProperties.Columns.Add("PublishOverwriteConditions");
                    taskProperties.Columns.Add("PublishAuthType");
                    taskProperties.Columns.Add("PublishUsername");
                    taskProperties.Columns.Add("AutoSync");
                    taskProperties.Columns.Add("ExportChecked");
                    taskProperties.Columns.Add("ExportPath");
                    taskProperties.Columns.Add("CompleteAction");
                    taskProperties.Columns.Add("AdName");
                    taskProperties.Columns.Add("AdUserName");
                    taskProperties.Columns.Add("ItemFilterSettings");
                    taskProperties.Columns.Add("FolderFilterSettings");
                    taskProperties.Columns.Add("SelectedFolderOption");
                    taskProperties.Columns.Add("MailItemSettings");
                    taskProperties.Columns.Add("MultipleList");
                    taskProperties.Columns.Add("TemplateName");
                    taskProperties.Columns.Add("Description");
                    taskProperties.Columns.Add("SAPHost");
                    DataRow taskRow = taskProperties.NewRow();
                    taskRow["TaskType"] = "dbtosp";
                    taskRow["RdbDestination"] = rdbtnSPList.Checked;
                    taskRow["RdbPublish"] = rdbtnFileShare.Checked;
                    taskRow["AutoSync"] = cbAutoSync.Checked;
                    taskRow["TableName"] = String.Empty;
                    taskRow["ExportChecked"] = cbExportOldData.Checked;
                    taskRow["AdName"] = string.Empty;
                    taskRow["AdUserName"] = string.Empty;
                    taskRow["ItemFilterSettings"] = string.Empty;
                    taskRow["FolderFilterSettings"] = string.Empty;
                    taskRow["SelectedFolderOption"] = string.Empty;
                    taskRow["MailItemSettings"] = string.Empty;
                    taskRow["MultipleList"] = false;
                    taskRow["TemplateName"] = string.Empty;
                    taskRow["Description"] = tbxDescription.Text.Trim();
                    try
                    {
                        if (cboSource.SelectedIndex == 5 && cboODBCDriver.Text.ToLower().Contains("sql anywhere"))
                        {
                            taskRow["SAPHost"] = tbxHost.Text.Trim();
                        }
                        else
                        {
                            taskRow["SAPHost"] = string.Empty;
                        }
                    }
                    catch
                    {
                    }
                    if (tbxCompleteAction.Text.Trim() == string.Empty)
                    {
                        taskRow["CompleteAction"] = String.Empty;
                    }
                    try
                    {
                        if (System.IO.File.Exists(tbxCompleteAction.Text.Trim()))
                        {
                            taskRow["CompleteAction"] = tbxCompleteAction.Text.Trim();
                        }
                        else
                        {
                            taskRow["CompleteAction"] = String.Empty;
                        }
                    }
                    catch (Exception ex)
                    {
                        Logger.getInstance().WriteToLog("frmSPDetails", "CompleteAction", ex.Message);
                    }
                    if (cbExportOldData.Checked)
                    {
                        taskRow["ExportPath"] = tbxExportPath.Text.Trim();
                    }
                    if (!(cbExportOldData.Checked))
                    {
                        taskRow["ExportPath"] = String.Empty;
                    }
                    if (rdbtnFileShare.Checked)
                    {
                        taskRow["PublishUrl"] = txtPublishUrll.Text.Trim();
                        taskRow["PublishListName"] = cbPublishListName.Text;
                        taskRow["PublishFileName"] = txtPublishDocName.Text.Trim();
                        taskRow["PublishFileFormat"] = cbPublishFileFormat.Text;
                        taskRow["PublishOverwriteConditions"] = cbPublishingOverwriteCondition.Text;
                        taskRow["PublishAuthType"] = authSettings.AuthType;
                        taskRow["PublishWndCredType"] = authSettings.PublishWndCredType;
                        if (authSettings.AuthType == 3)
                        {
                            taskRow["PublishUsername"] = "Use Federated Authentication";
                        }
                        else
                        {
                            taskRow["PublishUsername"] = authSettings.UserName;
                        }
                    }
                    else
                    {
                        taskRow["PublishUrl"] = string.Empty;
                        taskRow["PublishListName"] = string.Empty;
                        taskRow["PublishFileName"] = string.Empty;
                        taskRow["PublishFileFormat"] = string.Empty;
                        taskRow["PublishOverwriteConditions"] = string.Empty;
                        taskRow["PublishAuthType"] = string.Empty;
                        taskRow["PublishUsername"] = string.Empty;
                        taskRow["PublishWndCredType"] = string.Empty;
                    }
                    taskRow["DestinationUrl"] = txtUrl.Text.Trim();
                    if (cboSpAuthenticationType.SelectedIndex == 0)
                    {
                        taskRow["DestSpAuthenticationType"] = "WindowsAuthentication";
                        taskRow["DestWndUserName"] = txtuserName.Text.Trim();
                        if (cboCredentialType.Text.ToLower() == "storedcredentials")
                        {
                            taskRow["WndCredType"] = "Default";
                        }
                        else
                        {
                            taskRow["WndCredType"] = "Entered";
                            ProfileManager profileManager = new ProfileManager();
                            string[] strProfiles = profileManager.GetProfiles();
                            if (!profileManager.IsProfileExists(txtuserName.Text.Trim()))
                            {
                                try
                                {
                                    profileManager.AddProfile(txtuserName.Text.Trim(), cboCredentialType.Text.Trim());
                                }
                                catch (Exception ex)
                                {
                                    Logger.getInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                }
                            }
                        }
                        taskRow["FedAuthUrl"] = String.Empty;
                        txtdest_Username.Text = txtuserName.Text.Trim();
                    }
                    if (cboSpAuthenticationType.SelectedIndex == 1)
                    {
                        taskRow["DestSpAuthenticationType"] = "FormsAuthentication";
                        taskRow["DestWndUserName"] = txtuserName.Text.Trim();
                        if (cboCredentialType.Text.ToLower() == "storedcredentials")
                        {
                            taskRow["WndCredType"] = "Default";
                        }
                        else
                        {
                            taskRow["WndCredType"] = "Entered";
                            ProfileManager profileManager = new ProfileManager();
                            string[] strProfiles = profileManager.GetProfiles();
                            if (!profileManager.IsProfileExists(txtuserName.Text.Trim()))
                            {
                                try
                                {
                                    profileManager.AddProfile(txtuserName.Text.Trim(), cboCredentialType.Text.Trim());
                                }
                                catch (Exception ex)
                                {
                                    Logger.getInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                }
                            }
                        }
                        taskRow["FedAuthUrl"] = String.Empty;
                        txtdest_Username.Text = txtuserName.Text.Trim();
                    }
                    if (cboSpAuthenticationType.SelectedIndex == 2)
                    {
                        taskRow["DestSpAuthenticationType"] = "CloudAuthentication";
                        taskRow["DestWndUserName"] = txtuserName.Text.Trim();
                        if (cboCredentialType.Text.ToLower() == "storedcredentials")
                        {
                            taskRow["WndCredType"] = "Default";
                        }
                        else
                        {
                            taskRow["WndCredType"] = "Entered";
                            ProfileManager profileManager = new ProfileManager();
                            string[] strProfiles = profileManager.GetProfiles();
                            if (!profileManager.IsProfileExists(txtuserName.Text.Trim()))
                            {
                                try
                                {
                                    profileManager.AddProfile(txtuserName.Text.Trim(), cboCredentialType.Text.Trim());
                                }
                                catch (Exception ex)
                                {
                                    Logger.getInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                }
                            }
                        }
                        taskRow["FedAuthUrl"] = String.Empty;
                        txtdest_Username.Text = txtuserName.Text.Trim();
                    }
                    if (cboSpAuthenticationType.SelectedIndex == 3)
                    {
                        taskRow["DestSpAuthenticationType"] = "FederatedAuthentication";
                        taskRow["DestWndUserName"] = String.Empty;
                        taskRow["FedAuthUrl"] = txtUrl.Text.Trim();
                        txtdest_Username.Text = "Use Federated Authentication";
                        taskRow["WndCredType"] = String.Empty;
                    }
                    taskRow["DataSourceProvider"] = cboSource.SelectedIndex;
                    if (cboSource.SelectedIndex != 4)
                    {
                        taskRow["DataSource"] = txtServerName.Text.Trim();
                        if (cboSource.SelectedIndex == 5)
                        {
                            taskRow["OdbcDriver"] = cboODBCDriver.SelectedItem;
                        }
                        else
                        {
                            taskRow["OdbcDriver"] = String.Empty;
                        }
                    }
                    else
                    {
                        taskRow["DataSource"] = String.Empty;
                        taskRow["OdbcDriver"] = String.Empty;
                    }
                    if (cboSource.SelectedIndex != 4 && rdbtnWindowsAuth.Checked)
                    {
                        taskRow["DbAuthType"] = "WindowsAuthentication";
                        taskRow["DbUserName"] = Environment.UserDomainName + "\\" + Environment.UserName;
                        txtsrc_Username.Text = Environment.UserDomainName + "\\" + Environment.UserName;
                    }
                    else if (cboSource.SelectedIndex != 4 && rdbtnSQLAuth.Checked)
                    {
                        taskRow["DbAuthType"] = "SqlAuthentication";
                        taskRow["DbUserName"] = txtSqlUserName.Text.Trim();
                        txtsrc_Username.Text = txtSqlUserName.Text.Trim();
                    }
                    else
                    {
                        taskRow["DbAuthType"] = String.Empty;
                        taskRow["DbUserName"] = String.Empty;
                    }
                    taskRow["DataBaseName"] = txtDbName.Text.Trim();
                    if (cboSource.SelectedIndex == 4 || cboSource.SelectedIndex == 2 || cboSource.SelectedIndex == 3 || cboSource.SelectedIndex == 6)
                    {
                        taskRow["DataBaseName"] = String.Empty;
                    }
                    if (txtDbName.Text.Trim() == "")
                    {
                        taskRow["DataBaseName"] = String.Empty;
                    }
                    taskRow["SrcSPUrl"] = txtsrc_Url.Text.Trim();
                    if (cboSource.SelectedIndex == 4)
                    {
                        if (cbosrc_AuthType.SelectedIndex == 0)
                        {
                            taskRow["SrcSpAuthType"] = "WindowsAuthentication";
                            taskRow["SrcWndUserName"] = txtDbUserName.Text.Trim();
                            txtsrc_Username.Text = txtDbUserName.Text.Trim();
                            taskRow["SrcList"] = lstBxSpList.SelectedItem.ToString();
                            if (txtSrcSPPassword.Text.ToLower() == "storedcredentials")
                            {
                                taskRow["SrcWndCredType"] = "Default";
                            }
                            else
                            {
                                taskRow["SrcWndCredType"] = "Entered";
                                ProfileManager profileManager = new ProfileManager();
                                string[] strProfiles = profileManager.GetProfiles();
                                if (!profileManager.IsProfileExists(txtDbUserName.Text.Trim()))
                                {
                                    try
                                    {
                                        profileManager.AddProfile(txtDbUserName.Text.Trim(), txtSrcSPPassword.Text.Trim());
                                    }
                                    catch (Exception ex)
                                    {
                                        Logger.getInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                    }
                                }
                            }
                        }
                        if (cbosrc_AuthType.SelectedIndex == 1)
                        {
                            taskRow["SrcSpAuthType"] = "FormsAuthentication";
                            taskRow["SrcWndUserName"] = txtDbUserName.Text.Trim();
                            txtsrc_Username.Text = txtDbUserName.Text.Trim();
                            taskRow["SrcList"] = lstBxSpList.SelectedItem.ToString();
                            if (txtSrcSPPassword.Text.ToLower() == "storedcredentials")
                            {
                                taskRow["SrcWndCredType"] = "Default";
                            }
                            else
                            {
                                taskRow["SrcWndCredType"] = "Entered";
                                ProfileManager profileManager = new ProfileManager();
                                string[] strProfiles = profileManager.GetProfiles();
                                if (!profileManager.IsProfileExists(txtDbUserName.Text.Trim()))
                                {
                                    try
                                    {
                                        profileManager.AddProfile(txtDbUserName.Text.Trim(), txtSrcSPPassword.Text.Trim());
                                    }
                                    catch (Exception ex)
                                    {
                                        Logger.getInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                    }
                                }
                            }
                        }
                        if (cbosrc_AuthType.SelectedIndex == 2)
                        {
                            taskRow["SrcSpAuthType"] = "CloudAuthentication";
                            taskRow["SrcWndUserName"] = txtDbUserName.Text.Trim();
                            txtsrc_Username.Text = txtDbUserName.Text.Trim();
                            taskRow["SrcList"] = lstBxSpList.SelectedItem.ToString();
                            if (txtSrcSPPassword.Text.ToLower() == "storedcredentials")
                            {
                                taskRow["SrcWndCredType"] = "Default";
                            }
                            else
                            {
                                taskRow["SrcWndCredType"] = "Entered";
                                ProfileManager profileManager = new ProfileManager();
                                string[] strProfiles = profileManager.GetProfiles();
                                if (!profileManager.IsProfileExists(txtDbUserName.Text.Trim()))
                                {
                                    try
                                    {
                                        profileManager.AddProfile(txtDbUserName.Text.Trim(), txtSrcSPPassword.Text.Trim());
                                    }
                                    catch (Exception ex)
                                    {
                                        Logger.getInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                    }
                                }
                            }
                        }
                        if (cbosrc_AuthType.SelectedIndex == 3)
                        {
                            taskRow["SrcSpAuthType"] = "FederatedAuthentication";
                            taskRow["SrcFedAuthUrl"] = txtsrc_Url.Text.Trim();
                            taskRow["SrcWndUserName"] = string.Empty;
                            txtsrc_Username.Text = "Use Federated Authentication";
                            taskRow["SrcList"] = lstBxSpList.SelectedItem.ToString();
                            taskRow["SrcWndCredType"] = string.Empty;
                        }
                    }
                    else
                    {
                        taskRow["SrcSpAuthType"] = String.Empty;
                        taskRow["SrcWndUserName"] = String.Empty;
                        taskRow["SrcList"] = String.Empty;
                        taskRow["SrcWndCredType"] = String.Empty;
                    }
                    if (rdbtnCreateNewList.Checked)
                    {
                        taskRow["DestList"] = cbxExistingList.Text.Trim();
                        taskRow["ListCreated"] = "false";
                        taskRow["ListTemplateType"] = String.Empty;
                    }
                    if (rdbtnAddList.Checked)
                    {
                        createSPList(tbxCreateNewList.Text.Trim());
                        taskRow["DestList"] = tbxCreateNewList.Text.Trim();
                        taskRow["ListCreated"] = "true";
                        taskRow["ListTemplateType"] = cbListTemplates.Text;
                    }
                    if (rdbtnManual.Checked)
                    {
                        taskRow["QueryType"] = "Manual";
                        taskRow["SelectStatement"] = tbxManual.Text.Trim();
                    }
                    if (rdbtnQueryBuilder.Checked)
                    {
                        taskRow["QueryType"] = "QueryBuilder";
                        taskRow["SelectStatement"] = txtQueryBuilder.Text.Trim();
                    }
                    taskRow["OverWriteConditions"] = cbxWriteCondition.Text;
                    if (rdbtnSPList.Checked)
                    {
                        ColumnMappingList mappingDetails = new ColumnMappingList();
                        for (int i = 0; i <= colMapGridVw.Rows.Count - 1; i++)
                        {
                            ColumnMapping mapping = new ColumnMapping();
                            try
                            {
                                string strListColumn = string.Empty;
                                string strDBColumn = string.Empty;
                                string strReferenceColumn = string.Empty;
                                if (rdbtnAddList.Checked)
                                {
                                    DataGridViewTextBoxCell txtBoxCell = colMapGridVw.Rows[i].Cells[0] as DataGridViewTextBoxCell;
                                    DataGridViewComboBoxCell colType = colMapGridVw.Rows[i].Cells[1] as DataGridViewComboBoxCell;
                                    DataGridViewComboBoxCell cbBoxCell = colMapGridVw.Rows[i].Cells[2] as DataGridViewComboBoxCell;
                                    DataGridViewCheckBoxCell cbxBoxCell = colMapGridVw.Rows[i].Cells[3] as DataGridViewCheckBoxCell;
                                    if (txtBoxCell.Value != null && cbBoxCell.Value != null)
                                    {
                                        strListColumn = String.Format("{0 } ({1})", txtBoxCell.Value.ToString(), DetermineListColNameSuffix(colType.Value.ToString()));
                                        strDBColumn = cbBoxCell.Value.ToString();
                                        object cbValue = cbxBoxCell.Value;
                                        if (cbValue != null)
                                        {
                                            strReferenceColumn = cbValue.ToString();
                                        }
                                        else
                                        {
                                            strReferenceColumn = "false";
                                        }
                                    }
                                    else
                                    {
                                        strListColumn = null;
                                        strDBColumn = null;
                                        strReferenceColumn = null;
                                    }
                                }
                                else
                                {
                                    DataGridViewComboBoxCell txtBoxCell = colMapGridVw.Rows[i].Cells[0] as DataGridViewComboBoxCell;
                                    DataGridViewComboBoxCell cbBoxCell = colMapGridVw.Rows[i].Cells[1] as DataGridViewComboBoxCell;
                                    DataGridViewCheckBoxCell cbxBoxCell = colMapGridVw.Rows[i].Cells[2] as DataGridViewCheckBoxCell;
                                    if (txtBoxCell.Value != null && cbBoxCell.Value != null)
                                    {
                                        strListColumn = txtBoxCell.Value.ToString();
                                        strDBColumn = cbBoxCell.Value.ToString();
                                        object cbValue = cbxBoxCell.Value;
                                        if (cbValue != null)
                                        {
                                            strReferenceColumn = cbValue.ToString();
                                        }
                                        else
                                        {
                                            strReferenceColumn = "false";
                                        }
                                    }
                                    else
                                    {
                                        strListColumn = null;
                                        strDBColumn = null;
                                        strReferenceColumn = null;
                                    }
                                }
                                if (strListColumn != null && strDBColumn != null)
                                {
                                    mapping.listColumn = strListColumn;
                                    mapping.dbColumn = strDBColumn;
                                    mapping.refColumn = strReferenceColumn;
                                    mappingDetails.mappingDetails.Add(mapping);
                                }
                            }
                            catch (Exception ex)
                            {
                                Logger.getInstance().WriteToLog("TaskSchedule", "Schedule_Save()", ex.Message);
                                MessageBox.Show("Column mapping in row " + (i + 1) + " could not be saved: " + ex.Message, "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            }
                        }
                        Directory.CreateDirectory(String.Format("{0}\\{1}", runNowFolder, TaskName));
                        System.Xml.Serialization.XmlSerializer xmlSerializer = new System.Xml.Serialization.XmlSerializer(typeof(ColumnMappingList));
                        StreamWriter xmlWriter = new StreamWriter(runNowFolder + "\\" + TaskName + "\\Mappings.xml");
                        xmlSerializer.Serialize(xmlWriter, mappingDetails);
                        xmlWriter.Close();
                        if (joinPreviewDetails.Count > 0)
                        {
                            try
                            {
                                Directory.CreateDirectory(String.Format("{0}\\{1}", runNowFolder, TaskName));
                                System.Xml.Serialization.XmlSerializer joinSerializer = new System.Xml.Serialization.XmlSerializer(typeof(JoinMappingList));
                                StreamWriter joinSerWriter = new StreamWriter(runNowFolder + "\\" + TaskName + "\\JoinMappings.xml");
                                JoinMappingList joinMappingList = new JoinMappingList();
                                foreach (JoinMapping _mapping in joinPreviewDetails)
                                {
                                    try
                                    {
                                        joinMappingList.mappingDetails.Add(_mapping);
                                    }
                                    catch (Exception ex)
                                    {
                                        Logger.getInstance().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                                    }
                                }
                                joinSerializer.Serialize(joinSerWriter, joinMappingList);
                                joinSerWriter.Close();
                                DataTable dtJoinProperties = new DataTable("JoinMappings");
                                dtJoinProperties.Columns.Add("WhereQuery");
                                dtJoinProperties.Columns.Add("ColumnConditions");
                                dtJoinProperties.Columns.Add("SelectedTables");
                                dtJoinProperties.Columns.Add("SelectedColumns");
                                dtJoinProperties.Columns.Add("FinalQuery");
                                DataRow dr = dtJoinProperties.NewRow();
                                dr["WhereQuery"] = where;
                                if (columnconditionlist.Count > 0)
                                {
                                    foreach (string ccl in columnconditionlist)
                                    {
                                        try
                                        {
                                            if (ccl != "")
                                            {
                                                dr["ColumnConditions"] = dr["ColumnConditions"] + ccl + "|";
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            Logger.getInstance().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                                        }
                                    }
                                    dr["ColumnConditions"] = dr["ColumnConditions"].ToString().TrimEnd('|');
                                }
                                if (tables.Count > 0)
                                {
                                    foreach (string sel in tables)
                                    {
                                        try
                                        {
                                            dr["SelectedTables"] = dr["SelectedTables"] + sel + ",";
                                        }
                                        catch (Exception ex)
                                        {
                                            Logger.getInstance().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                                        }
                                    }
                                    dr["SelectedTables"] = dr["SelectedTables"].ToString().TrimEnd(',');
                                }
                                if (selectedcolumns.Count > 0)
                                {
                                    foreach (string _colname in selectedcolumns)
                                    {
                                        try
                                        {
                                            dr["SelectedColumns"] = dr["SelectedColumns"] + _colname + ",";
                                        }
                                        catch (Exception ex)
                                        {
                                            Logger.getInstance().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                                        }
                                    }
                                    dr["SelectedColumns"] = dr["SelectedColumns"].ToString().TrimEnd(',');
                                }
                                else
                                {
                                    dr["SelectedColumns"] = String.Empty;
                                }
                                dr["FinalQuery"] = FinalQuery;
                                dtJoinProperties.Rows.Add(dr);
                                dtJoinProperties.WriteXml(runNowFolder + "\\" + TaskName + "\\JoinProperties.xml");
                            }
                            catch (Exception ex)
                            {
                                Logger.getInstance().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                            }
                        }
                    }
                    if (!Directory.Exists(String.Format("{0}\\{1}", runNowFolder, TaskName)))
                    {
                        Directory.CreateDirectory(String.Format("{0}\\{1}", runNowFolder, TaskName));
                    }
                    taskProperties.Rows.Add(taskRow);
                    taskProperties.WriteXml(runNowFolder + "\\" + TaskName + "\\" + TaskName + ".xml");
                    Logger.getInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", "Task " + TaskName + " is scheduled");
                    TempTaskRunner objRunner = new TempTaskRunner(tbxConnectionName.Text.Trim());
                    objRunner.Show();
                    this.Close();
                }
            }
            catch (Exception ex)
            {
                Logger.getInstance().WriteToLog("TaskSchedule", "TaskScheduler()", ex.Message);
                MessageBox.Show(ex.Message, "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        public bool taskExists(string filePath)
        {
            if (Directory.Exists(filePath))
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        private void cboType_SelectedIndexChanged(System.Object sender, System.EventArgs e)
        {
            pnlTaskDaily.Visible = false;
            pnlTaskWeekly.Visible = false;
            pnlTaskMonthly.Visible = false;
            pnlTaskOnce.Visible = false;
            pnlTaskWhileIdle.Visible = false;
            switch (cboScheduleType.Text)
            {
                case "Daily":
                    pnlTaskDaily.Visible = true;
                    pnlTaskDaily.Dock = DockStyle.Fill;
                    pnlTaskDaily.BringToFront();
                    break;
                case "Weekly":
                    pnlTaskWeekly.Visible = true;
                    pnlTaskWeekly.Dock = DockStyle.Fill;
                    pnlTaskWeekly.BringToFront();
                    break;

                case "Monthly":
                    pnlTaskMonthly.Visible = true;
                    pnlTaskMonthly.Dock = DockStyle.Fill;
                    pnlTaskMonthly.BringToFront();
                    break;

                case "Once":
                    pnlTaskOnce.Visible = true;
                    pnlTaskOnce.Dock = DockStyle.Fill;
                    pnlTaskOnce.BringToFront();
                    break;

                case "When idle":
                    pnlTaskWhileIdle.Visible = true;
                    pnlTaskWhileIdle.Dock = DockStyle.Fill;
                    pnlTaskWhileIdle.BringToFront();
                    break;
            }

            switch (cboScheduleType.SelectedIndex)
            {
                case 0:
                case 1:
                case 2:
                case 3:
                    cboTaskFrequency.Enabled = true;
                    break;

                case 4:
                case 5:
                case 6:
                    cboTaskFrequency.Enabled = false;
                    break;
            }
            this.Refresh();
        }

        private string concatvalues()
        {
            string strvalues = "";

            if (chkTaskWeeklySunday.Checked)
            {
                strvalues += "SUNDAY | ";
            }

            if (chkTaskWeeklyMonday.Checked)
            {
                strvalues += "MONDAY | ";
            }

            if (chkTaskWeeklyTuesday.Checked)
            {
                strvalues += "TUESDAY | ";
            }

            if (chkTaskWeeklyWednesday.Checked)
            {
                strvalues += "WEDNESDAY | ";
            }

            if (chkTaskWeeklyThursday.Checked)
            {
                strvalues += "THURSDAY | ";
            }

            if (chkTaskWeeklyFriday.Checked)
            {
                strvalues += "FRIDAY | ";
            }

            if (chkTaskWeeklySaturday.Checked)
            {
                strvalues += "SATURDAY | ";
            }

            if (strvalues.EndsWith(" | "))
            {
                strvalues = Microsoft.VisualBasic.Strings.Mid(strvalues, 1, Microsoft.VisualBasic.Strings.Len(strvalues) - 3);
            }

            strvalues = Microsoft.VisualBasic.Strings.UCase(strvalues);
            return strvalues;
        }

        private void btnSelMonths_Click(System.Object sender, System.EventArgs e)
        {
            SelectMonths objMonths = new SelectMonths(taskmonths);
            objMonths.StartPosition = FormStartPosition.CenterScreen;
            objMonths.ShowDialog();
            try
            {
                using (objMonths)
                {
                    if (objMonths.DialogResult == DialogResult.OK)
                    {
                        taskmonths = objMonths._selectedMonths;
                    }
                }
            }
            catch (Exception ex)
            {
                Logger.getInstance().WriteToLog("ScheduleSettings", "cmdMonths_Click()", ex.Message);
            }
        }

        private void chkTaskAdvOptions_CheckedChanged(System.Object sender, System.EventArgs e)
        {
            txtTaskJobDuration.Enabled = chkTaskAdvOptions.Checked;
            cboTaskJobDuration.Enabled = chkTaskAdvOptions.Checked;
        }

        private void txtTaskOnceYear_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            if (!((char.IsNumber(e.KeyChar)) | (Microsoft.VisualBasic.Strings.Asc(e.KeyChar) == 8)))
            {
                e.Handled = true;
            }
            else
            {
                if (Microsoft.VisualBasic.Strings.Len(txtTaskOnceYear.Text) == 4 & char.IsNumber(e.KeyChar))
                {
                    e.Handled = true;
                }
            }
        }

        private void txtTaskOnceMinutes_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            if (!((char.IsNumber(e.KeyChar)) | (Microsoft.VisualBasic.Strings.Asc(e.KeyChar) == 8)))
            {
                e.Handled = true;
            }
            else
            {
                if (Microsoft.VisualBasic.Strings.Len(txtTaskJobDuration.Text) == 2 & char.IsNumber(e.KeyChar))
                {
                    e.Handled = true;
                }
            }
        }
    }
}
