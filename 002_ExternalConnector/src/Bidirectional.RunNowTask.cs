using System;
using System.Data;
using System.IO;
using System.Windows.Forms;
using System.Xml.Linq;
using Microsoft.VisualBasic;

namespace ExternalConnector
{
    public partial class Bidirectional : Form
    {

        private void SetDataOption(string sampleText)
        {
            switch (sampleText.ToLower())
            {
                case "skip the list item if already exists":
                    cmbOverwriteCondition.SelectedIndex = 0;
                    break;
                case "overwrite the existing list item":
                    cmbOverwriteCondition.SelectedIndex = 1;
                    break;
                case "update the existing list item":
                    cmbOverwriteCondition.SelectedIndex = 2;
                    break;
                case "add as new list item":
                    cmbOverwriteCondition.SelectedIndex = 3;
                    break;
                default:
                    cmbOverwriteCondition.SelectedIndex = 4;
                    break;
            }

        }

        private void ShowScheduleDetails(GetScheduleDetails obj)
        {
            int scheduleIndex = cboScheduleType.Items.IndexOf(obj.ScheduleType);
            cboScheduleType.SelectedIndex = scheduleIndex;
            pnlTaskDaily.Visible = false;
            pnlTaskWeekly.Visible = false;
            pnlTaskMonthly.Visible = false;
            pnlTaskOnce.Visible = false;
            idleSettings.Visible = false;
            txtConnectionName.Text = obj.TaskName;
            rdbSchedule.Checked = true;
            pnlScheduleSettings.Enabled = true;
            grpSchedule.Enabled = true;
            dtpStartTime.Value = DateTime.Parse(obj.StartTime);

            switch (obj.ScheduleType)
            {
                case "Daily":
                    pnlTaskDaily.Visible = true;
                    pnlTaskDaily.Dock = DockStyle.Fill;
                    pnlTaskDaily.BringToFront();
                    numDaysInterval.Value = decimal.Parse(obj.DaysInterval);
                    break;
                case "Weekly":
                    chkMonday.Checked = false;
                    chkTuesday.Checked = false;
                    chkWednesday.Checked = false;
                    chkThursday.Checked = false;
                    chkFriday.Checked = false;
                    chkSaturday.Checked = false;
                    chkSunday.Checked = false;
                    string[] SelectedValues = null;
                    SelectedValues = Strings.Split(obj.SelectedWeekDays, " | ", -1, CompareMethod.Binary);
                    for (int dayIndex = 0; dayIndex <= Information.UBound(SelectedValues, 1); dayIndex++)
                    {
                        switch (SelectedValues[dayIndex])
                        {
                            case "MONDAY":
                                chkMonday.Checked = true;
                                break;
                            case "TUESDAY":
                                chkTuesday.Checked = true;
                                break;
                            case "WEDNESDAY":
                                chkWednesday.Checked = true;
                                break;
                            case "THURSDAY":
                                chkThursday.Checked = true;
                                break;
                            case "FRIDAY":
                                chkFriday.Checked = true;
                                break;
                            case "SATURDAY":
                                chkSaturday.Checked = true;
                                break;
                            case "SUNDAY":
                                chkSunday.Checked = true;
                                break;
                        }

                    }
                    pnlTaskWeekly.Visible = true;
                    pnlTaskWeekly.Dock = DockStyle.Fill;
                    pnlTaskWeekly.BringToFront();
                    numWeeksInterval.Value = decimal.Parse(obj.WeeksInterval);
                    break;
                case "Monthly":
                    pnlTaskMonthly.Visible = true;
                    pnlTaskMonthly.Dock = DockStyle.Fill;
                    pnlTaskMonthly.BringToFront();
                    if (obj.OptDayChecked.ToLower() == "false")
                    {
                        rdbDayOfWeek.Checked = true;
                        cmbWeekPart.Text = obj.WeekPart;
                        cmbWeekDay.Text = obj.WeekDays;
                        SelectMonths selectMonths = new SelectMonths(obj.SelectedMonths);
                    }
                    else
                    {
                        numDayOfMonth.Value = decimal.Parse(obj.DayOfMonth);
                    }
                    break;
                case "Once":
                    pnlTaskOnce.Visible = true;
                    pnlTaskOnce.Dock = DockStyle.Fill;
                    pnlTaskOnce.BringToFront();
                    dtpStartDate.Value = DateTime.Parse(obj.StartDate);
                    break;
                case "When idle":
                    idleSettings.Visible = true;
                    idleSettings.Dock = DockStyle.Fill;
                    idleSettings.BringToFront();
                    break;
                case "At System startup":
                    break;
                case "At Logon":
                    break;
                default:
                    pnlTaskDaily.Visible = true;
                    pnlTaskDaily.Dock = DockStyle.Fill;
                    pnlTaskDaily.BringToFront();
                    numDaysInterval.Value = decimal.Parse(obj.DaysInterval);
                    break;
            }
        }

        public void TempTaskCreation()
        {
            try
            {
                String serviceLocation = string.Empty;
                var folderLocation = String.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                if (!Directory.Exists(folderLocation))
                {
                    Directory.CreateDirectory(folderLocation);
                }
                var folderFilePath = String.Format(@"{0}\settings.xml", folderLocation);
                if (!File.Exists(folderFilePath))
                {
                    serviceLocation = String.Format("{0}\\{1}\\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks");
                }
                else
                {
                    var xDoc = XDocument.Load(folderFilePath);
                    var serProp = xDoc.Descendants("AppdataFolder");
                    foreach (var attrib in serProp)
                    {
                        try
                        {
                            serviceLocation = String.Format(@"{0}\{1}", attrib.Element("Location").Value, "RunnowTasks");
                        }
                        catch (Exception ex)
                        {
                            new ProcessEvents().WriteToLog("frmSPDetails", "AppDataFolderRead", ex.Message);
                        }
                    }
                }

                DataTable taskTable;
                DataRow taskRow;
                string[] Users;
                ColumnMappingList mappings;
                int i;
                ColumnMapping mapObj;

                if (txtConnectionName.Text.Trim() == string.Empty)
                {
                    MessageBox.Show("Connection name cannot be empty", "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                else
                {
                    if (taskExists(string.Format("{0}\\{1}", serviceLocation, txtConnectionName.Text.Trim())) && !(isEditMode))
                    {
                        MessageBox.Show("Connection with the same name already exists. Create a Connection with an unique name", "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                    else
                    {
                        string taskNameToCreate = txtConnectionName.Text.Trim();
                        if (!Directory.Exists(serviceLocation))
                        {
                            Directory.CreateDirectory(serviceLocation);
                        }

                        taskTable = new DataTable("TaskProperties");
                        taskTable.Columns.Add("TaskType");
                        taskTable.Columns.Add("DestinationUrl");
                        taskTable.Columns.Add("DestSpAuthenticationType");
                        taskTable.Columns.Add("DestWndUserName");
                        taskTable.Columns.Add("WndCredType");
                        taskTable.Columns.Add("FedAuthUrl");
                        taskTable.Columns.Add("DataSourceProvider");
                        taskTable.Columns.Add("DataSource");
                        taskTable.Columns.Add("OdbcDriver");
                        taskTable.Columns.Add("DbAuthType");
                        taskTable.Columns.Add("DbUserName");
                        taskTable.Columns.Add("DataBaseName");
                        taskTable.Columns.Add("TableName");
                        taskTable.Columns.Add("SrcSPUrl");
                        taskTable.Columns.Add("SrcSpAuthType");
                        taskTable.Columns.Add("SrcWndUserName");
                        taskTable.Columns.Add("SrcWndCredType");
                        taskTable.Columns.Add("SrcFedAuthUrl");
                        taskTable.Columns.Add("DestList");
                        taskTable.Columns.Add("ListCreated");
                        taskTable.Columns.Add("ListTemplateType");
                        taskTable.Columns.Add("SrcList");
                        taskTable.Columns.Add("QueryType");
                        taskTable.Columns.Add("SelectStatement");
                        taskTable.Columns.Add("OverWriteConditions");
                        taskTable.Columns.Add("RdbDestination");
                        taskTable.Columns.Add("RdbPublish");
                        taskTable.Columns.Add("PublishUrl");
                        taskTable.Columns.Add("PublishListName");
                        taskTable.Columns.Add("PublishFileName");
                        taskTable.Columns.Add("PublishFileFormat");
                        taskTable.Columns.Add("PublishWndCredType");
                        taskTable.Columns.Add("PublishOverwriteConditions");
                        taskTable.Columns.Add("PublishAuthType");
                        taskTable.Columns.Add("PublishUsername");
                        taskTable.Columns.Add("AutoSync");
                        taskTable.Columns.Add("ExportChecked");
                        taskTable.Columns.Add("ExportPath");
                        taskTable.Columns.Add("CompleteAction");

                        taskRow = taskTable.NewRow();
                        taskRow["TaskType"] = "bidirectional";
                        taskRow["RdbDestination"] = chkDestination.Checked;
                        taskRow["RdbPublish"] = chkPublish.Checked;
                        taskRow["AutoSync"] = chkAutoSync.Checked;
                        taskRow["TableName"] = string.Empty;
                        taskRow["ExportChecked"] = chkExportOldData.Checked;

                        if (txtCompleteAction.Text.Trim() == string.Empty)
                        {
                            taskRow["CompleteAction"] = string.Empty;
                        }

                        try
                        {
                            if (File.Exists(txtCompleteAction.Text.Trim()))
                            {
                                taskRow["CompleteAction"] = txtCompleteAction.Text.Trim();
                            }
                            else
                            {
                                taskRow["CompleteAction"] = string.Empty;
                            }
                        }
                        catch (Exception ex)
                        {
                            new ProcessEvents().WriteToLog("frmSPDetails", "CompleteAction", ex.Message);
                        }

                        if (chkExportOldData.Checked)
                        {
                            taskRow["ExportPath"] = txtExportPath.Text.Trim();
                        }

                        if (!(chkExportOldData.Checked))
                        {
                            taskRow["ExportPath"] = string.Empty;
                        }

                        if (chkPublish.Checked)
                        {
                            taskRow["PublishUrl"] = txtPublishSiteUrl.Text.Trim();
                            taskRow["PublishListName"] = cmbPublishLibrary.Text;
                            taskRow["PublishFileName"] = txtPublishDocName.Text.Trim();
                            taskRow["PublishFileFormat"] = cmbPublishFileFormat.Text;
                            taskRow["PublishOverwriteConditions"] = cmbPublishOverwriteCondition.Text;
                            taskRow["PublishAuthType"] = authSettings.AuthType;
                            taskRow["PublishWndCredType"] = authSettings.PublishWndCredType;
                            if (authSettings.AuthType == AuthenticationMode.WndCookieAuth)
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

                        taskRow["DestinationUrl"] = txtSharePointSiteUrl.Text.Trim();
                        if (cmbSharePointAuthentication.SelectedIndex == 0)
                        {
                            taskRow["DestSpAuthenticationType"] = "WindowsAuthentication";
                            taskRow["DestWndUserName"] = cmbSharePointUserName.Text.Trim();
                            if (txtSharePointPassword.Text.ToLower() == "storedcredentials")
                            {
                                taskRow["WndCredType"] = "Default";
                            }
                            else
                            {
                                taskRow["WndCredType"] = "Entered";
                                ProfileManager profileManager = new ProfileManager();
                                Users = profileManager.GetProfiles();
                                if (!(profileManager.IsProfileExists(cmbSharePointUserName.Text.Trim())))
                                {
                                    try
                                    {
                                        profileManager.AddProfile(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                                    }
                                    catch (Exception ex)
                                    {
                                        new ProcessEvents().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                    }

                                }
                            }
                            taskRow["FedAuthUrl"] = string.Empty;
                            txtDestinationUser.Text = cmbSharePointUserName.Text.Trim();
                        }
                        if (cmbSharePointAuthentication.SelectedIndex == 1)
                        {
                            taskRow["DestSpAuthenticationType"] = "FormsAuthentication";
                            taskRow["DestWndUserName"] = cmbSharePointUserName.Text.Trim();
                            if (txtSharePointPassword.Text.ToLower() == "storedcredentials")
                            {
                                taskRow["WndCredType"] = "Default";
                            }
                            else
                            {
                                taskRow["WndCredType"] = "Entered";
                                ProfileManager profileManager = new ProfileManager();
                                Users = profileManager.GetProfiles();
                                if (!(profileManager.IsProfileExists(cmbSharePointUserName.Text.Trim())))
                                {
                                    try
                                    {
                                        profileManager.AddProfile(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                                    }
                                    catch (Exception ex)
                                    {
                                        new ProcessEvents().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                    }

                                }
                            }
                            taskRow["FedAuthUrl"] = string.Empty;
                            txtDestinationUser.Text = cmbSharePointUserName.Text.Trim();
                        }
                        if (cmbSharePointAuthentication.SelectedIndex == 2)
                        {
                            taskRow["DestSpAuthenticationType"] = "CloudAuthentication";
                            taskRow["DestWndUserName"] = cmbSharePointUserName.Text.Trim();
                            if (txtSharePointPassword.Text.ToLower() == "storedcredentials")
                            {
                                taskRow["WndCredType"] = "Default";
                            }
                            else
                            {
                                taskRow["WndCredType"] = "Entered";
                                ProfileManager profileManager = new ProfileManager();
                                Users = profileManager.GetProfiles();
                                if (!(profileManager.IsProfileExists(cmbSharePointUserName.Text.Trim())))
                                {
                                    try
                                    {
                                        profileManager.AddProfile(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                                    }
                                    catch (Exception ex)
                                    {
                                        new ProcessEvents().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                    }

                                }
                            }
                            taskRow["FedAuthUrl"] = string.Empty;
                            txtDestinationUser.Text = cmbSharePointUserName.Text.Trim();
                        }
                        if (cmbSharePointAuthentication.SelectedIndex == 3)
                        {
                            taskRow["DestSpAuthenticationType"] = "FederatedAuthentication";
                            taskRow["DestWndUserName"] = string.Empty;
                            taskRow["FedAuthUrl"] = txtSharePointSiteUrl.Text.Trim();
                            txtDestinationUser.Text = "Use Federated Authentication";
                            taskRow["WndCredType"] = string.Empty;
                        }


                        taskRow["DataSourceProvider"] = cmbDatabaseType.SelectedIndex;

                        if (cmbDatabaseType.SelectedIndex != 4)
                        {
                            taskRow["DataSource"] = txtDataSource.Text.Trim();
                            if (cmbDatabaseType.SelectedIndex == 5)
                            {
                                taskRow["OdbcDriver"] = cboODBCDriver.SelectedItem;
                            }
                            else
                            {
                                taskRow["OdbcDriver"] = string.Empty;
                            }
                        }
                        else
                        {
                            taskRow["DataSource"] = string.Empty;
                            taskRow["OdbcDriver"] = string.Empty;
                        }

                        if ((cmbDatabaseType.SelectedIndex != 4))
                        {
                            if (rdbWindowsAuthentication.Checked)
                            {
                                taskRow["DbAuthType"] = "WindowsAuthentication";
                                taskRow["DbUserName"] = Environment.UserDomainName + "\\" + Environment.UserName;
                                txtSourceUser.Text = Environment.UserDomainName + "\\" + Environment.UserName;
                            }
                            else if ((rdbSqlAuthentication.Checked))
                            {
                                taskRow["DbAuthType"] = "SqlAuthentication";
                                taskRow["DbUserName"] = cmbDatabaseUserName.Text.Trim();
                                txtSourceUser.Text = cmbDatabaseUserName.Text.Trim();
                            }
                            else
                            {
                                taskRow["DbAuthType"] = string.Empty;
                                taskRow["DbUserName"] = string.Empty;
                            }
                        }
                        else
                        {
                            taskRow["DbAuthType"] = string.Empty;
                            taskRow["DbUserName"] = string.Empty;
                        }

                        taskRow["DataBaseName"] = cmbDatabaseName.Text.Trim();

                        if ((cmbDatabaseType.SelectedIndex == 4 || cmbDatabaseType.SelectedIndex == 2 || cmbDatabaseType.SelectedIndex == 3))
                        {
                            taskRow["DataBaseName"] = string.Empty;
                        }
                        if (cmbDatabaseName.Text.Trim() == "")
                        {
                            taskRow["DataBaseName"] = string.Empty;
                        }

                        taskRow["SrcSPUrl"] = txtSourceSiteUrl.Text.Trim();

                        if ((cmbDatabaseType.SelectedIndex == 4))
                        {
                            if (cmbSourceAuthentication.SelectedIndex == 0)
                            {
                                taskRow["SrcSpAuthType"] = "WindowsAuthentication";
                                taskRow["SrcWndUserName"] = cmbSourceUserName.Text.Trim();
                                txtSourceUser.Text = cmbSourceUserName.Text.Trim();
                                taskRow["SrcList"] = cmbSourceList.SelectedItem.ToString();
                                if (txtSourcePassword.Text.ToLower() == "storedcredentials")
                                {
                                    taskRow["SrcWndCredType"] = "Default";
                                }
                                else
                                {
                                    taskRow["SrcWndCredType"] = "Entered";
                                    ProfileManager profileManager = new ProfileManager();
                                    Users = profileManager.GetProfiles();
                                    if (!(profileManager.IsProfileExists(cmbSourceUserName.Text.Trim())))
                                    {
                                        try
                                        {
                                            profileManager.AddProfile(cmbSourceUserName.Text.Trim(), txtSourcePassword.Text.Trim());
                                        }
                                        catch (Exception ex)
                                        {
                                            new ProcessEvents().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                        }

                                    }
                                }
                            }
                            if (cmbSourceAuthentication.SelectedIndex == 1)
                            {
                                taskRow["SrcSpAuthType"] = "FormsAuthentication";
                                taskRow["SrcWndUserName"] = cmbSourceUserName.Text.Trim();
                                txtSourceUser.Text = cmbSourceUserName.Text.Trim();
                                taskRow["SrcList"] = cmbSourceList.SelectedItem.ToString();
                                if (txtSourcePassword.Text.ToLower() == "storedcredentials")
                                {
                                    taskRow["SrcWndCredType"] = "Default";
                                }
                                else
                                {
                                    taskRow["SrcWndCredType"] = "Entered";
                                    ProfileManager profileManager = new ProfileManager();
                                    Users = profileManager.GetProfiles();
                                    if (!(profileManager.IsProfileExists(cmbSourceUserName.Text.Trim())))
                                    {
                                        try
                                        {
                                            profileManager.AddProfile(cmbSourceUserName.Text.Trim(), txtSourcePassword.Text.Trim());
                                        }
                                        catch (Exception ex)
                                        {
                                            new ProcessEvents().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                        }

                                    }
                                }
                            }
                            if (cmbSourceAuthentication.SelectedIndex == 2)
                            {
                                taskRow["SrcSpAuthType"] = "CloudAuthentication";
                                taskRow["SrcWndUserName"] = cmbSourceUserName.Text.Trim();
                                txtSourceUser.Text = cmbSourceUserName.Text.Trim();
                                taskRow["SrcList"] = cmbSourceList.SelectedItem.ToString();
                                if (txtSourcePassword.Text.ToLower() == "storedcredentials")
                                {
                                    taskRow["SrcWndCredType"] = "Default";
                                }
                                else
                                {
                                    taskRow["SrcWndCredType"] = "Entered";
                                    ProfileManager profileManager = new ProfileManager();
                                    Users = profileManager.GetProfiles();
                                    if (!(profileManager.IsProfileExists(cmbSourceUserName.Text.Trim())))
                                    {
                                        try
                                        {
                                            profileManager.AddProfile(cmbSourceUserName.Text.Trim(), txtSourcePassword.Text.Trim());
                                        }
                                        catch (Exception ex)
                                        {
                                            new ProcessEvents().WriteToLog("frmSPDetails", "TempTaskCreation()", ex.Message);
                                        }

                                    }
                                }
                            }
                            if (cmbSourceAuthentication.SelectedIndex == 3)
                            {
                                taskRow["SrcSpAuthType"] = "FederatedAuthentication";
                                taskRow["SrcFedAuthUrl"] = txtSourceSiteUrl.Text.Trim();
                                taskRow["SrcWndUserName"] = string.Empty;
                                txtSourceUser.Text = "Use Federated Authentication";
                                taskRow["SrcList"] = cmbSourceList.SelectedItem.ToString();
                                taskRow["SrcWndCredType"] = string.Empty;
                            }
                        }
                        else
                        {
                            taskRow["SrcSpAuthType"] = string.Empty;
                            taskRow["SrcWndUserName"] = string.Empty;
                            taskRow["SrcList"] = string.Empty;
                            taskRow["SrcWndCredType"] = string.Empty;
                        }

                        if (rdbExistingList.Checked)
                        {
                            taskRow["DestList"] = cmbExistingList.SelectedItem.ToString();
                            taskRow["ListCreated"] = "false";
                            taskRow["ListTemplateType"] = string.Empty;
                        }
                        if (rdbNewList.Checked)
                        {
                            checkforSuffix(txtNewListName.Text.Trim());
                            taskRow["DestList"] = txtNewListName.Text.Trim();
                            taskRow["ListCreated"] = "true";
                            taskRow["ListTemplateType"] = cmbListTemplate.Text;
                        }

                        taskRow["QueryType"] = "QueryBuilder";
                        taskRow["SelectStatement"] = txtBuiltQuery.Text.Trim();
                        taskRow["OverWriteConditions"] = cmbOverwriteCondition.Text;


                        if ((chkDestination.Checked))
                        {
                            mappings = new ColumnMappingList();


                            for (i = 0; i <= (gridColumnMapping.Rows.Count - 1); i++)
                            {
                                mapObj = new ColumnMapping();
                                try
                                {
                                    string ListColumn;
                                    string TaskColumn;
                                    string referenceFlag;
                                    if (rdbNewList.Checked)
                                    {
                                        DataGridViewTextBoxCell listBox = gridColumnMapping.Rows[i].Cells[0] as DataGridViewTextBoxCell;
                                        DataGridViewComboBoxCell listBox1 = gridColumnMapping.Rows[i].Cells[1] as DataGridViewComboBoxCell;
                                        DataGridViewComboBoxCell flyout = gridColumnMapping.Rows[i].Cells[2] as DataGridViewComboBoxCell;
                                        DataGridViewCheckBoxCell token = gridColumnMapping.Rows[i].Cells[3] as DataGridViewCheckBoxCell;
                                        if (listBox.Value != null && flyout.Value != null)
                                        {
                                            ListColumn = String.Format("{0 } ({1})", listBox.Value.ToString(), dataTypeToSend(listBox1.Value.ToString()));
                                            TaskColumn = flyout.Value.ToString();
                                            if (token.Value != null)
                                            {
                                                referenceFlag = token.Value.ToString();
                                            }
                                            else
                                            {
                                                referenceFlag = "false";
                                            }
                                        }
                                        else
                                        {
                                            ListColumn = null;
                                            TaskColumn = null;
                                            referenceFlag = null;
                                        }
                                    }
                                    else
                                    {
                                        DataGridViewComboBoxCell AutoCompleteCombo = gridColumnMapping.Rows[i].Cells[0] as DataGridViewComboBoxCell;
                                        DataGridViewComboBoxCell flyout = gridColumnMapping.Rows[i].Cells[1] as DataGridViewComboBoxCell;
                                        DataGridViewCheckBoxCell token = gridColumnMapping.Rows[i].Cells[2] as DataGridViewCheckBoxCell;
                                        if (AutoCompleteCombo.Value != null && flyout.Value != null)
                                        {
                                            ListColumn = AutoCompleteCombo.Value.ToString();
                                            TaskColumn = flyout.Value.ToString();
                                            if (token.Value != null)
                                            {
                                                referenceFlag = token.Value.ToString();
                                            }
                                            else
                                            {
                                                referenceFlag = "false";
                                            }
                                        }
                                        else
                                        {
                                            ListColumn = null;
                                            TaskColumn = null;
                                            referenceFlag = null;
                                        }
                                    }

                                    if ((ListColumn != null) && (TaskColumn != null))
                                    {
                                        mapObj.listColumn = ListColumn;
                                        mapObj.dbColumn = TaskColumn;
                                        mapObj.refColumn = referenceFlag;
                                        mappings.mappingDetails.Add(mapObj);

                                    }

                                }
                                catch (Exception ex)
                                {
                                    new ProcessEvents().WriteToLog("TaskSchedule", "Schedule_Save()", ex.Message);
                                    MessageBox.Show("Column mapping in row " + (i + 1) + " could not be saved: " + ex.Message, "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                }


                            }
                            Directory.CreateDirectory(string.Format("{0}\\{1}", serviceLocation, taskNameToCreate));
                            System.Xml.Serialization.XmlSerializer writer = new System.Xml.Serialization.XmlSerializer(typeof(ColumnMappingList));
                            System.IO.StreamWriter file = new System.IO.StreamWriter(serviceLocation + @"\" + taskNameToCreate + @"\" + "Mappings.xml");
                            writer.Serialize(file, mappings);
                            file.Close();
                            if (joinPreviewDetails.Count > 0)
                            {
                                try
                                {
                                    Directory.CreateDirectory(string.Format("{0}\\{1}", serviceLocation, taskNameToCreate));
                                    System.Xml.Serialization.XmlSerializer joinWriter = new System.Xml.Serialization.XmlSerializer(typeof(JoinMappingList));
                                    System.IO.StreamWriter joinFile = new System.IO.StreamWriter(serviceLocation + @"\" + taskNameToCreate + @"\" + "JoinMappings.xml");
                                    JoinMappingList joinMappList = new JoinMappingList();
                                    foreach (JoinMapping joinObj in joinPreviewDetails)
                                    {
                                        try
                                        {
                                            joinMappList.mappingDetails.Add(joinObj);
                                        }
                                        catch (Exception ex)
                                        {
                                            new ProcessEvents().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                                        }
                                    }

                                    joinWriter.Serialize(joinFile, joinMappList);
                                    joinFile.Close();
                                    DataTable tbl = new DataTable("JoinMappings");
                                    tbl.Columns.Add("WhereQuery");
                                    tbl.Columns.Add("ColumnConditions");
                                    tbl.Columns.Add("SelectedTables");
                                    tbl.Columns.Add("SelectedColumns");
                                    tbl.Columns.Add("FinalQuery");
                                    DataRow row = tbl.NewRow();

                                    row["WhereQuery"] = where;
                                    if (columnconditionlist.Count > 0)
                                    {
                                        foreach (string colValue in columnconditionlist)
                                        {
                                            try
                                            {
                                                if (colValue != "")
                                                {
                                                    row["ColumnConditions"] += colValue + "|";
                                                }
                                            }
                                            catch (Exception ex)
                                            {
                                                new ProcessEvents().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                                            }
                                        }
                                        row["ColumnConditions"] = row["ColumnConditions"].ToString().TrimEnd('|');
                                    }

                                    if (tables.Count > 0)
                                    {
                                        foreach (string colValue in tables)
                                        {
                                            try
                                            {
                                                row["SelectedTables"] += colValue + ",";
                                            }
                                            catch (Exception ex)
                                            {
                                                new ProcessEvents().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                                            }
                                        }
                                        row["SelectedTables"] = row["SelectedTables"].ToString().TrimEnd(',');
                                    }

                                    if (selectedcolumns.Count > 0)
                                    {
                                        foreach (string colValue in selectedcolumns)
                                        {
                                            try
                                            {
                                                row["SelectedColumns"] += colValue + ",";
                                            }
                                            catch (Exception ex)
                                            {
                                                new ProcessEvents().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                                            }
                                        }
                                        row["SelectedColumns"] = row["SelectedColumns"].ToString().TrimEnd(',');
                                    }
                                    else
                                    {
                                        row["SelectedColumns"] = string.Empty;
                                    }

                                    row["FinalQuery"] = FinalQuery;
                                    tbl.Rows.Add(row);
                                    tbl.WriteXml(serviceLocation + @"\" + taskNameToCreate + @"\" + "JoinProperties.xml");
                                }
                                catch (Exception ex)
                                {
                                    new ProcessEvents().WriteToLog("frmSPDetails", "WriteJoinMappings", ex.Message);
                                }
                            }
                        }


                        if (!Directory.Exists(string.Format("{0}\\{1}", serviceLocation, taskNameToCreate)))
                        {
                            Directory.CreateDirectory(string.Format("{0}\\{1}", serviceLocation, taskNameToCreate));
                        }

                        taskTable.Rows.Add(taskRow);
                        taskTable.WriteXml(serviceLocation + @"\" + taskNameToCreate + @"\" + taskNameToCreate + ".xml");

                        new ProcessEvents().WriteToLog("frmSPDetails", "TempTaskCreation()", "Task " + taskNameToCreate + " is scheduled");

                        TempTaskRunner startConnector = new TempTaskRunner(txtConnectionName.Text.Trim());
                        startConnector.Show();
                        this.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                new ProcessEvents().WriteToLog("TaskSchedule", "TaskScheduler()", ex.Message);
                MessageBox.Show("Connection could not be created: " + ex.Message, "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Error);

            }

        }

        #region Public Methods
        public bool taskExists(string filePath)
        {
            if (Directory.Exists(filePath))
                return true;
            else
                return false;

        }
        #endregion
    }
}
