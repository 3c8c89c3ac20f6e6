using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Pelvera.Windows.Application.Schedule;
using System.IO;
using System.Management.Automation;
using System.Management.Automation.Runspaces;
using Pelvera.Windows.Management;
using System.Xml.Serialization;
using System.Security;
using System.Security.Cryptography;
using System.Xml.Linq;
using System.DirectoryServices;

namespace ExternalConnector
{
    public partial class frmSPDetails : Form
    {
        /// <summary>
        /// For Creating task based on the settings
        /// </summary>
        public void ScheduleTaskCreation()
        {
            try
            {
                ScheduleTaskCredentials taskCredentialsForm = new ScheduleTaskCredentials();

                taskCredentialsForm.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
                taskCredentialsForm.ShowDialog();

                if (taskCredentialsForm.DialogResult == DialogResult.OK)
                {
                    //calculate path to save the xml file
                    string rootFolderLocation = string.Empty;
                    string appDataRootPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                    if (!Directory.Exists(appDataRootPath))
                    {
                        Directory.CreateDirectory(appDataRootPath);
                    }

                    string settingsFile = string.Format("{0}\\settings.xml", appDataRootPath);
                    if (!System.IO.File.Exists(settingsFile))
                    {
                        rootFolderLocation = string.Format("{0}\\{1}\\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings");
                    }
                    else
                    {
                        XDocument xdocument = XDocument.Load(settingsFile);
                        var fileAttributes = xdocument.Descendants("AppdataFolder");
                        foreach (XElement xEle in fileAttributes)
                        {
                            try
                            {
                                rootFolderLocation = string.Format("{0}\\{1}", xEle.Element("Location").Value, "TaskSettings");
                            }
                            catch (Exception ex)
                            {
                                clsExceptionLog.GetInstance().WriteToLog("frmSPDetails", "AppDataFolderRead", ex.Message);
                            }
                        }
                    }

                    if (!Directory.Exists(rootFolderLocation))
                    {
                        Directory.CreateDirectory(rootFolderLocation);
                    }

                    if (txtTaskName.Text.Trim() == string.Empty)
                    {
                        MessageBox.Show("Connection name cannot be empty", "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                    else
                    {
                        if (taskExists(string.Format("{0}\\{1}", rootFolderLocation, txtTaskName.Text.Trim())) && !isEditMode)
                        {
                            MessageBox.Show("Connection with the same name already exists. Create a connection with an unique name", "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            return;
                        }
                        else
                        {
                            DataTable dt = new DataTable("TaskProperties");
                            dt.Columns.Add("TaskType");
                            dt.Columns.Add("DestinationUrl");
                            dt.Columns.Add("DestSpAuthenticationType");
                            dt.Columns.Add("DestWndUserName");
                            dt.Columns.Add("FedAuthUrl");
                            dt.Columns.Add("WndCredType");
                            dt.Columns.Add("DataSourceProvider");
                            dt.Columns.Add("OdbcDriver");
                            dt.Columns.Add("DataSource");
                            dt.Columns.Add("DbAuthType");
                            dt.Columns.Add("DbUserName");
                            dt.Columns.Add("DataBaseName");
                            dt.Columns.Add("TableName");
                            dt.Columns.Add("SrcSPUrl");
                            dt.Columns.Add("SrcSpAuthType");
                            dt.Columns.Add("SrcWndUserName");
                            dt.Columns.Add("SrcFedAuthUrl");
                            dt.Columns.Add("SrcWndCredType");
                            dt.Columns.Add("DestList");
                            dt.Columns.Add("ListCreated");
                            dt.Columns.Add("ListTemplateType");
                            dt.Columns.Add("SrcList");
                            dt.Columns.Add("QueryType");
                            dt.Columns.Add("SelectStatement");
                            dt.Columns.Add("OverWriteConditions");
                            dt.Columns.Add("AutoSync");
                            dt.Columns.Add("RdbDestination");
                            dt.Columns.Add("RdbPublish");
                            dt.Columns.Add("PublishUrl");
                            dt.Columns.Add("PublishListName");
                            dt.Columns.Add("PublishFileName");
                            dt.Columns.Add("PublishFileFormat");
                            dt.Columns.Add("PublishWndCredType");
                            dt.Columns.Add("PublishOverwriteConditions");
                            dt.Columns.Add("PublishAuthType");
                            dt.Columns.Add("PublishUsername");
                            dt.Columns.Add("ExportChecked");
                            dt.Columns.Add("ExportPath");
                            dt.Columns.Add("CompleteAction");
                            dt.Columns.Add("AdName");
                            dt.Columns.Add("AdUserName");
                            dt.Columns.Add("ItemFilterSettings");
                            dt.Columns.Add("FolderFilterSettings");
                            dt.Columns.Add("SelectedFolderOption");
                            dt.Columns.Add("MailItemSettings");
                            dt.Columns.Add("MultipleList");
                            dt.Columns.Add("TemplateName");
                            dt.Columns.Add("Description");
                            dt.Columns.Add("SAPHost");

                            DataRow row = dt.NewRow();

                            row["TaskType"] = "dbtosp";
                            row["RdbDestination"] = chkDestination.Checked;
                            row["RdbPublish"] = chkPublish.Checked;
                            row["AutoSync"] = chkAutoSync.Checked;
                            row["TableName"] = string.Empty;
                            row["ExportChecked"] = chkExport.Checked;
                            row["AdName"] = string.Empty;
                            row["AdUserName"] = string.Empty;
                            row["ItemFilterSettings"] = string.Empty;
                            row["FolderFilterSettings"] = string.Empty;
                            row["SelectedFolderOption"] = string.Empty;
                            row["MailItemSettings"] = string.Empty;
                            row["MultipleList"] = false;
                            row["TemplateName"] = string.Empty;
                            row["Description"] = txtDescription.Text.Trim();

                            try
                            {
                                if ((cboSourceType.SelectedIndex == 5 && cboODBCDriver.Text.ToLower().Contains("sql anywhere")))
                                {
                                    row["SAPHost"] = txtSAPHost.Text.Trim();
                                }
                                else
                                {
                                    row["SAPHost"] = string.Empty;
                                }
                            }
                            catch { }

                            if (txtCompleteAction.Text.Trim() == string.Empty)
                            {
                                row["CompleteAction"] = string.Empty;
                            }

                            try
                            {
                                if (System.IO.File.Exists(txtCompleteAction.Text.Trim()))
                                {
                                    row["CompleteAction"] = txtCompleteAction.Text.Trim();
                                }
                                else
                                {
                                    row["CompleteAction"] = string.Empty;
                                }
                            }
                            catch (Exception ex)
                            {
                                clsExceptionLog.GetInstance().WriteToLog("frmSPDetails", "CompleteAction", ex.Message);
                            }


                            if (chkExport.Checked)
                            {
                                row["ExportPath"] = txtExportPath.Text.Trim();
                            }

                            if (!chkExport.Checked)
                            {
                                row["ExportPath"] = string.Empty;
                            }

                            if (chkPublish.Checked == true)
                            {
                                row["PublishUrl"] = txtPublishUrl.Text.Trim();
                                row["PublishListName"] = cmbPublishLibrary.Text;
                                row["PublishFileName"] = txtPublishFileName.Text.Trim();
                                row["PublishFileFormat"] = cmbPublishFileFormat.Text;
                                row["PublishOverwriteConditions"] = cmbPublishOverwriteCondition.Text;
                                row["PublishAuthType"] = authSettings.AuthType;
                                row["PublishWndCredType"] = authSettings.PublishWndCredType;
                                if (authSettings.AuthType == 3)
                                {
                                    row["PublishUsername"] = "Use Federated Authentication";
                                }
                                else
                                {
                                    row["PublishUsername"] = authSettings.UserName;
                                }

                            }
                            else
                            {
                                row["PublishUrl"] = string.Empty;
                                row["PublishListName"] = string.Empty;
                                row["PublishFileName"] = string.Empty;
                                row["PublishFileFormat"] = string.Empty;
                                row["PublishOverwriteConditions"] = string.Empty;
                                row["PublishAuthType"] = string.Empty;
                                row["PublishUsername"] = string.Empty;
                                row["PublishWndCredType"] = string.Empty;
                            }


                            row["DestinationUrl"] = txtSharePointSiteUrl.Text.Trim();

                            if (cmbSharePointAuthentication.SelectedIndex == 0)
                            {
                                row["DestSpAuthenticationType"] = "WindowsAuthentication";
                                row["DestWndUserName"] = cmbSharePointUserName.Text.Trim();

                                if (txtSharePointPassword.Text.ToLower() == "storedcredentials")
                                {
                                    row["WndCredType"] = "Default";
                                }
                                else
                                {
                                    row["WndCredType"] = "Entered";

                                    //start of profile section
                                    ProfileManager p = new ProfileManager();
                                    string[] profiles = p.GetProfiles();
                                    if (p.IsProfileExists(cmbSharePointUserName.Text.Trim()) == false)
                                    {
                                        try
                                        {
                                            p.AddProfile(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                                        }
                                        catch (Exception ex)
                                        {
                                            clsExceptionLog.GetInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                        }
                                    }
                                }
                                row["FedAuthUrl"] = string.Empty;
                                txtDestinationUser.Text = cmbSharePointUserName.Text.Trim();
                            }

                            if (cmbSharePointAuthentication.SelectedIndex == 1)
                            {
                                row["DestSpAuthenticationType"] = "FormsAuthentication";
                                row["DestWndUserName"] = cmbSharePointUserName.Text.Trim();
                                if (txtSharePointPassword.Text.ToLower() == "storedcredentials")
                                {
                                    row["WndCredType"] = "Default";
                                }
                                else
                                {
                                    row["WndCredType"] = "Entered";

                                    //start of profile section
                                    ProfileManager p = new ProfileManager();
                                    string[] profiles = p.GetProfiles();
                                    if (p.IsProfileExists(cmbSharePointUserName.Text.Trim()) == false)
                                    {
                                        try
                                        {
                                            p.AddProfile(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                                        }
                                        catch (Exception ex)
                                        {
                                            clsExceptionLog.GetInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                        }
                                    }
                                }
                                row["FedAuthUrl"] = string.Empty;
                                txtDestinationUser.Text = cmbSharePointUserName.Text.Trim();
                            }

                            if (cmbSharePointAuthentication.SelectedIndex == 2)
                            {
                                row["DestSpAuthenticationType"] = "CloudAuthentication";
                                row["DestWndUserName"] = cmbSharePointUserName.Text.Trim();
                                if (txtSharePointPassword.Text.ToLower() == "storedcredentials")
                                {
                                    row["WndCredType"] = "Default";
                                }
                                else
                                {
                                    row["WndCredType"] = "Entered";

                                    //start of profile section
                                    ProfileManager p = new ProfileManager();
                                    string[] profiles = p.GetProfiles();
                                    if (p.IsProfileExists(cmbSharePointUserName.Text.Trim()) == false)
                                    {
                                        try
                                        {
                                            p.AddProfile(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                                        }
                                        catch (Exception ex)
                                        {
                                            clsExceptionLog.GetInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                        }
                                    }
                                }
                                row["FedAuthUrl"] = string.Empty;
                                txtDestinationUser.Text = cmbSharePointUserName.Text.Trim();
                            }

                            if (cmbSharePointAuthentication.SelectedIndex == 3)
                            {
                                row["DestSpAuthenticationType"] = "FederatedAuthentication";
                                row["DestWndUserName"] = string.Empty;
                                row["FedAuthUrl"] = txtSharePointSiteUrl.Text.Trim();
                                txtDestinationUser.Text = "Use Federated Authentication";
                                row["WndCredType"] = string.Empty;
                            }

                            row["DataSourceProvider"] = cboSourceType.SelectedIndex;
                            if (cboSourceType.SelectedIndex != 4)
                            {
                                row["DataSource"] = txtServerName.Text.Trim();
                                if (cboSourceType.SelectedIndex == 5)
                                {
                                    row["OdbcDriver"] = cboODBCDriver.SelectedItem;
                                }
                                else
                                {
                                    row["OdbcDriver"] = string.Empty;
                                }
                            }
                            else
                            {
                                row["DataSource"] = string.Empty;
                                row["OdbcDriver"] = string.Empty;
                            }

                            if (cboSourceType.SelectedIndex != 4 && rdbWindowsAuthentication.Checked == true)
                            {
                                row["DbAuthType"] = "WindowsAuthentication";
                                row["DbUserName"] = Environment.UserDomainName + "\\" + Environment.UserName;
                                txtSourceUser.Text = Environment.UserDomainName + "\\" + Environment.UserName;
                            }
                            else if (cboSourceType.SelectedIndex != 4 && rdbSqlAuthentication.Checked == true)
                            {
                                row["DbAuthType"] = "SqlAuthentication";
                                row["DbUserName"] = cmbDatabaseUserName.Text.Trim();
                                txtSourceUser.Text = cmbDatabaseUserName.Text.Trim();
                            }
                            else
                            {
                                row["DbAuthType"] = string.Empty;
                                row["DbUserName"] = string.Empty;
                            }

                            row["DataBaseName"] = cmbDatabaseName.Text.Trim();

                            if (cboSourceType.SelectedIndex == 4 || cboSourceType.SelectedIndex == 2 || cboSourceType.SelectedIndex == 3 || cboSourceType.SelectedIndex == 6)
                            { row["DataBaseName"] = string.Empty; }

                            if (cmbDatabaseName.Text.Trim() == "")
                            {
                                row["DataBaseName"] = string.Empty;
                            }

                            row["SrcSPUrl"] = txtSourceSiteUrl.Text.Trim();

                            if (cboSourceType.SelectedIndex == 4)
                            {
                                if (cmbSourceAuthentication.SelectedIndex == 0)
                                {
                                    row["SrcSpAuthType"] = "WindowsAuthentication";
                                    row["SrcWndUserName"] = cmbSourceUserName.Text.Trim();
                                    txtSourceUser.Text = cmbSourceUserName.Text.Trim();
                                    row["SrcList"] = cmbSourceList.SelectedItem.ToString();
                                    if (txtSourcePassword.Text.ToLower() == "storedcredentials")
                                    {
                                        row["SrcWndCredType"] = "Default";
                                    }
                                    else
                                    {
                                        row["SrcWndCredType"] = "Entered";

                                        //start of profile section
                                        ProfileManager p = new ProfileManager();
                                        string[] profiles = p.GetProfiles();
                                        if (p.IsProfileExists(cmbSourceUserName.Text.Trim()) == false)
                                        {
                                            try
                                            {
                                                p.AddProfile(cmbSourceUserName.Text.Trim(), txtSourcePassword.Text.Trim());
                                            }
                                            catch (Exception ex)
                                            {
                                                clsExceptionLog.GetInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                            }
                                        }
                                    }
                                }

                                if (cmbSourceAuthentication.SelectedIndex == 1)
                                {
                                    row["SrcSpAuthType"] = "FormsAuthentication";
                                    row["SrcWndUserName"] = cmbSourceUserName.Text.Trim();
                                    txtSourceUser.Text = cmbSourceUserName.Text.Trim();
                                    row["SrcList"] = cmbSourceList.SelectedItem.ToString();
                                    if (txtSourcePassword.Text.ToLower() == "storedcredentials")
                                    {
                                        row["SrcWndCredType"] = "Default";
                                    }
                                    else
                                    {
                                        row["SrcWndCredType"] = "Entered";

                                        //start of profile section
                                        ProfileManager p = new ProfileManager();
                                        string[] profiles = p.GetProfiles();
                                        if (p.IsProfileExists(cmbSourceUserName.Text.Trim()) == false)
                                        {
                                            try
                                            {
                                                p.AddProfile(cmbSourceUserName.Text.Trim(), txtSourcePassword.Text.Trim());
                                            }
                                            catch (Exception ex)
                                            {
                                                clsExceptionLog.GetInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                            }
                                        }
                                    }
                                }
                                if (cmbSourceAuthentication.SelectedIndex == 2)
                                {
                                    row["SrcSpAuthType"] = "CloudAuthentication";
                                    row["SrcWndUserName"] = cmbSourceUserName.Text.Trim();
                                    txtSourceUser.Text = cmbSourceUserName.Text.Trim();
                                    row["SrcList"] = cmbSourceList.SelectedItem.ToString();
                                    if (txtSourcePassword.Text.ToLower() == "storedcredentials")
                                    {
                                        row["SrcWndCredType"] = "Default";
                                    }
                                    else
                                    {
                                        row["SrcWndCredType"] = "Entered";

                                        //start of profile section
                                        ProfileManager p = new ProfileManager();
                                        string[] profiles = p.GetProfiles();
                                        if (p.IsProfileExists(cmbSourceUserName.Text.Trim()) == false)
                                        {
                                            try
                                            {
                                                p.AddProfile(cmbSourceUserName.Text.Trim(), txtSourcePassword.Text.Trim());
                                            }
                                            catch (Exception ex)
                                            {
                                                clsExceptionLog.GetInstance().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                            }
                                        }
                                    }
                                }

                                if (cmbSourceAuthentication.SelectedIndex == 3)
                                {
                                    row["SrcSpAuthType"] = "FederatedAuthentication";
                                    row["SrcFedAuthUrl"] = txtSourceSiteUrl.Text.Trim();
                                    txtSourceUser.Text = "Use Federated Authentication";
                                    row["SrcList"] = cmbSourceList.SelectedItem.ToString();
                                }
                            }
                            else
                            {
                                row["SrcSpAuthType"] = string.Empty;
                                row["SrcWndUserName"] = string.Empty;
                                row["SrcList"] = string.Empty;
                                row["SrcWndCredType"] = string.Empty;
                            }

                            if (rdbExistingList.Checked == true)
                            {
                                row["DestList"] = cmbExistingList.Text.Trim();
                                row["ListCreated"] = "false";
                                row["ListTemplateType"] = string.Empty;
                            }
                            if (rdbNewList.Checked == true)
                            {
                                //validate List Name
                                ValidateListName(txtNewListName.Text.Trim());
                                row["DestList"] = txtNewListName.Text.Trim();
                                row["ListCreated"] = "true";
                                row["ListTemplateType"] = cmbListTemplate.Text;
                            }

                            if (rdbManualQuery.Checked == true)
                            {
                                row["QueryType"] = "Manual";
                                row["SelectStatement"] = txt_query.Text.Trim();
                            }
                            if (optstoreproc.Checked == true)
                            {
                                row["QueryType"] = "QueryBuilder";
                                row["SelectStatement"] = txt_stp.Text.Trim();
                            }

                            row["OverWriteConditions"] = cmbOverwriteCondition.Text;


                            if (chkDestination.Checked == true)
                            {
                                //List Mapping model while mapping columns manually
                                ColumnMappingList mappingList = new ColumnMappingList();
                                for (int i = 0; i <= gridColumnMapping.Rows.Count - 1; i++)
                                {
                                    ColumnMapping mapObj = new ColumnMapping();

                                    try
                                    {
                                        string listColumnName = string.Empty;
                                        string dbColumnName = string.Empty;
                                        string refColumn = string.Empty;

                                        if (rdbNewList.Checked == true)
                                        {
                                            DataGridViewTextBoxCell listCell =
                                                gridColumnMapping.Rows[i].Cells[0] as DataGridViewTextBoxCell;
                                            DataGridViewComboBoxCell componentTypeCell =
                                                gridColumnMapping.Rows[i].Cells[1] as DataGridViewComboBoxCell;
                                            DataGridViewComboBoxCell dbCell =
                                                gridColumnMapping.Rows[i].Cells[2] as DataGridViewComboBoxCell;
                                            DataGridViewCheckBoxCell refCell =
                                                gridColumnMapping.Rows[i].Cells[3] as DataGridViewCheckBoxCell;

                                            if (listCell.Value != null && dbCell.Value != null)
                                            {
                                                listColumnName = string.Format("{0 } ({1})", listCell.Value.ToString(),
                                                    GetDataTypeString(componentTypeCell.Value.ToString()));
                                                dbColumnName = dbCell.Value.ToString();
                                                var reference = refCell.Value;
                                                if (reference != null)
                                                {
                                                    refColumn = reference.ToString();
                                                }
                                                else
                                                {
                                                    refColumn = "false";
                                                }
                                            }
                                            else
                                            {
                                                listColumnName = null;
                                                dbColumnName = null;
                                                refColumn = null;
                                            }
                                        }
                                        else
                                        {
                                            DataGridViewComboBoxCell comboCell =
                                                gridColumnMapping.Rows[i].Cells[0] as DataGridViewComboBoxCell;
                                            DataGridViewComboBoxCell dbCell =
                                                gridColumnMapping.Rows[i].Cells[1] as DataGridViewComboBoxCell;
                                            DataGridViewCheckBoxCell refCell =
                                                gridColumnMapping.Rows[i].Cells[2] as DataGridViewCheckBoxCell;

                                            if (comboCell.Value != null && dbCell.Value != null)
                                            {
                                                listColumnName = comboCell.Value.ToString();
                                                dbColumnName = dbCell.Value.ToString();

                                                var reference = refCell.Value;

                                                if (reference != null)
                                                {
                                                    refColumn = reference.ToString();
                                                }
                                                else
                                                {
                                                    refColumn = "false";
                                                }
                                            }
                                            else
                                            {
                                                listColumnName = null;
                                                dbColumnName = null;
                                                refColumn = null;
                                            }
                                        }

                                        if (listColumnName != null && dbColumnName != null)
                                        {
                                            mapObj.listColumn = listColumnName;
                                            mapObj.dbColumn = dbColumnName;
                                            mapObj.refColumn = refColumn;

                                            mappingList.mappingDetails.Add(mapObj);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        clsExceptionLog.GetInstance().WriteToLog("TaskSchedule", "Schedule_Save()", ex.Message);
                                        MessageBox.Show("Column mapping in row " + (i + 1) + " could not be saved: " + ex.Message, "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    }
                                }

                                Directory.CreateDirectory(string.Format("{0}\\{1}", rootFolderLocation, txtTaskName.Text.Trim()));
                                XmlSerializer xserial = new XmlSerializer(typeof(ColumnMappingList));
                                StreamWriter wr = new StreamWriter(rootFolderLocation + "\\" + txtTaskName.Text.Trim() + "\\" + "Mappings.xml");
                                xserial.Serialize(wr, mappingList);
                                wr.Close();
                            }

                            //Join Preview Mapping Write XML
                            if (joinPreviewDetails.Count > 0)
                            {
                                try
                                {
                                    Directory.CreateDirectory(string.Format("{0}\\{1}", rootFolderLocation, txtTaskName.Text.Trim()));
                                    XmlSerializer xSerial = new XmlSerializer(typeof(JoinMappingList));
                                    System.IO.StreamWriter wr = new StreamWriter(rootFolderLocation + "\\" + txtTaskName.Text.Trim() + "\\" + "JoinMappings.xml");
                                    JoinMappingList list = new JoinMappingList();
                                    foreach (JoinMapping jm in joinPreviewDetails)
                                    {
                                        try
                                        {
                                            list.mappingDetails.Add(jm);
                                        }
                                        catch (Exception ex)
                                        {
                                            clsExceptionLog.GetInstance().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                                        }
                                    }
                                    xSerial.Serialize(wr, list);
                                    wr.Close();

                                    DataTable dtable = new DataTable("JoinMappings");
                                    dtable.Columns.Add("WhereQuery");
                                    dtable.Columns.Add("ColumnConditions");
                                    dtable.Columns.Add("SelectedTables");
                                    dtable.Columns.Add("SelectedColumns");
                                    dtable.Columns.Add("FinalQuery");

                                    DataRow joinRow = dtable.NewRow();
                                    joinRow["WhereQuery"] = where;

                                    if (columnconditionlist.Count > 0)
                                    {
                                        foreach (string colConditions in columnconditionlist)
                                        {
                                            try
                                            {
                                                if (colConditions != "")
                                                {
                                                    joinRow["ColumnConditions"] = joinRow["ColumnConditions"] + colConditions + "|";  // for multiple conditions
                                                }
                                            }
                                            catch (Exception ex)
                                            {
                                                clsExceptionLog.GetInstance().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                                            }
                                        }
                                        joinRow["ColumnConditions"] = joinRow["ColumnConditions"].ToString().TrimEnd('|');

                                    }

                                    if (tables.Count > 0)
                                    {
                                        foreach (string tableinfo in tables)
                                        {
                                            try
                                            {
                                                joinRow["SelectedTables"] = joinRow["SelectedTables"] + tableinfo + ",";
                                            }
                                            catch (Exception ex)
                                            {
                                                clsExceptionLog.GetInstance().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                                            }
                                        }
                                        joinRow["SelectedTables"] = joinRow["SelectedTables"].ToString().TrimEnd(',');
                                    }

                                    if (selectedcolumns.Count > 0)
                                    {
                                        foreach (string columninfo in selectedcolumns)
                                        {
                                            try
                                            {
                                                joinRow["SelectedColumns"] = joinRow["SelectedColumns"] + columninfo + ",";
                                            }
                                            catch (Exception ex)
                                            {
                                                clsExceptionLog.GetInstance().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                                            }
                                        }
                                        joinRow["SelectedColumns"] = joinRow["SelectedColumns"].ToString().TrimEnd(',');
                                    }
                                    else
                                    {
                                        joinRow["SelectedColumns"] = string.Empty;
                                    }
                                    joinRow["FinalQuery"] = FinalQuery;
                                    dtable.Rows.Add(joinRow);
                                    dtable.WriteXml(rootFolderLocation + "\\" + txtTaskName.Text.Trim() + "\\" + "JoinProperties.xml");
                                }
                                catch (Exception ex)
                                {
                                    clsExceptionLog.GetInstance().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                                }
                            }

                            Pelvera.Windows.Application.Schedule.ScheduleTaskSettings ts = Schedule_Task(txtTaskName.Text.Trim(), taskCredentialsForm.taskUser, taskCredentialsForm.taskPass);
                            dt.Rows.Add(row);
                            if (!Directory.Exists(string.Format("{0}\\{1}", rootFolderLocation, txtTaskName.Text.Trim())))
                            {
                                Directory.CreateDirectory(string.Format("{0}\\{1}", rootFolderLocation, txtTaskName.Text.Trim()));
                            }

                            dt.WriteXml(rootFolderLocation + "\\" + txtTaskName.Text.Trim() + "\\" + txtTaskName.Text.Trim() + ".xml");
                            Schedule_TaskM(ts);
                            clsExceptionLog.GetInstance().WriteToLog("TaskSchedule", "TaskScheduler()", "Task " + txtTaskName.Text + " is scheduled");
                        }
                        Close();
                    }
                }
                else if (taskCredentialsForm.DialogResult == DialogResult.Cancel)
                {
                    taskCredentialsForm.Close();
                }
            }
            catch (Exception ex)
            {
                clsExceptionLog.GetInstance().WriteToLog("TaskSchedule", "TaskScheduler()", ex.Message);
                MessageBox.Show(ex.Message, "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }
}
