using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Odbc;
using System.Data.OracleClient;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Windows.Forms;
using System.Xml.Linq;
using System.Net.Mail;
using System.Net.Mime;
using System.Security;
using System.Data.Common;

namespace ExternalConnector
{
    public partial class frmSPDetails : Form
    {
        private GetXmlDetails CheckTaskSettings(string TaskName)
        {
            GetXmlDetails editTask = new GetXmlDetails();
            txtTaskName.Text = TaskName;
            bannerText(cmbTaskType.SelectedIndex);
            List<ColumnMapping> columns = new List<ColumnMapping>();
            GetScheduleDetails scheduleDetails = new GetScheduleDetails();
            string TaskSettingPath = string.Empty;
            string taskXmlPath = string.Empty;
            string mappingXmlPath = string.Empty;
            string scheduleXmlPath = string.Empty;
            string joinMappingXmlPath = string.Empty;
            string joinPropertiesFile = string.Empty;
            if (nodeIndex == 0)
            {
                //Load from Admin task
                string path = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                if (!Directory.Exists(path))
                    Directory.CreateDirectory(path);

                string globalConfigPath = string.Format(@"{0}\settings.xml", path);
                if (!File.Exists(globalConfigPath))
                {
                    TaskSettingPath = string.Format(@"{0}\{1}\{2}\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", TaskName);
                    taskXmlPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", TaskName, TaskName);
                    mappingXmlPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", TaskName, "Mappings");
                    scheduleXmlPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", TaskName, "ScheduleDetails");
                    joinMappingXmlPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", TaskName, "JoinMappings");
                    joinPropertiesFile = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", TaskName, "JoinProperties");
                }
                else
                {
                    XDocument globalSettingsDocument = XDocument.Load(globalConfigPath);
                    var AppData = globalSettingsDocument.Descendants("AppdataFolder");
                    foreach (var folder in AppData)
                    {
                        var aa = folder;
                        try
                        {
                            TaskSettingPath = string.Format(@"{0}\{1}\{2}", aa.Element("Location").Value, "TaskSettings", TaskName);
                            taskXmlPath = string.Format(@"{0}\{1}\{2}\{3}.xml", aa.Element("Location").Value, "TaskSettings", TaskName, TaskName);
                            mappingXmlPath = string.Format(@"{0}\{1}\{2}\{3}.xml", aa.Element("Location").Value, "TaskSettings", TaskName, "Mappings");
                            scheduleXmlPath = string.Format(@"{0}\{1}\{2}\{3}.xml", aa.Element("Location").Value, "TaskSettings", TaskName, "ScheduleDetails");
                            joinMappingXmlPath = string.Format(@"{0}\{1}\{2}\{3}.xml", aa.Element("Location").Value, "TaskSettings", TaskName, "JoinMappings");
                            joinPropertiesFile = string.Format(@"{0}\{1}\{2}\{3}.xml", aa.Element("Location").Value, "TaskSettings", TaskName, "JoinProperties");
                        }
                        catch (Exception ex)
                        {
                            LogHandler.GetLogger("taskManager").WriteToLog("frmSPDetails", "AppDataFolderRead", ex.Message);
                        }
                    }
                }
            }
            else
            {

                string path = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                if (!Directory.Exists(path))
                    Directory.CreateDirectory(path);

                string globalConfigPath = string.Format(@"{0}\settings.xml", path);
                if (!File.Exists(globalConfigPath))
                {
                    TaskSettingPath = string.Format(@"{0}\{1}\{2}\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", TaskName);
                    taskXmlPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", TaskName, TaskName);
                    mappingXmlPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", TaskName, "Mappings");
                    scheduleXmlPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", TaskName, "ScheduleDetails");
                    joinMappingXmlPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", TaskName, "JoinMappings");
                    joinPropertiesFile = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", TaskName, "JoinProperties");
                }
                else
                {
                    XDocument globalSettingsDocument = XDocument.Load(globalConfigPath);
                    var AppData = globalSettingsDocument.Descendants("AppdataFolder");
                    foreach (var folder in AppData)
                    {
                        var aa = folder;
                        try
                        {
                            TaskSettingPath = string.Format(@"{0}\{1}\{2}", aa.Element("Location").Value, "RunnowTasks", TaskName);
                            taskXmlPath = string.Format(@"{0}\{1}\{2}\{3}.xml", aa.Element("Location").Value, "RunnowTasks", TaskName, TaskName);
                            mappingXmlPath = string.Format(@"{0}\{1}\{2}\{3}.xml", aa.Element("Location").Value, "RunnowTasks", TaskName, "Mappings");
                            scheduleXmlPath = string.Format(@"{0}\{1}\{2}\{3}.xml", aa.Element("Location").Value, "RunnowTasks", TaskName, "ScheduleDetails");
                            joinMappingXmlPath = string.Format(@"{0}\{1}\{2}\{3}.xml", aa.Element("Location").Value, "RunnowTasks", TaskName, "JoinMappings");
                            joinPropertiesFile = string.Format(@"{0}\{1}\{2}\{3}.xml", aa.Element("Location").Value, "RunnowTasks", TaskName, "JoinProperties");
                        }
                        catch (Exception ex)
                        {
                            LogHandler.GetLogger("taskManager").WriteToLog("frmSPDetails", "AppDataFolderRead", ex.Message);
                        }
                    }
                }
            }
            ProfileManager profile = new ProfileManager();
            string[] profiles = profile.GetProfiles();
            cboUserName.Items.Clear();
            cboDBUserName.Items.Clear();
            cboSrcUserName.Items.Clear();
            foreach (string pro in profiles)
            {
                cboUserName.Items.Add(pro);
                cboDBUserName.Items.Add(pro);
                cboSrcUserName.Items.Add(pro);
            }

            XDocument xmlDocument = XDocument.Load(taskXmlPath);
            var descendants = xmlDocument.Descendants("TaskProperties");

            foreach (var task in descendants)
            {
                var a = task;
                editTask.TaskType = a.Element("TaskType").Value;
                editTask.TableName = a.Element("TableName").Value;
                editTask.DataBaseName = a.Element("DataBaseName").Value;
                editTask.TableName = a.Element("TableName").Value;
                editTask.DataSource = a.Element("DataSource").Value;
                editTask.OdbcDriver = a.Element("OdbcDriver").Value;
                editTask.DataSourceProvider = int.Parse(a.Element("DataSourceProvider").Value);
                editTask.DbAuthType = a.Element("DbAuthType").Value;
                editTask.DbUserName = a.Element("DbUserName").Value;
                editTask.DestinationUrl = a.Element("DestinationUrl").Value;
                editTask.DestList = a.Element("DestList").Value;
                editTask.ListCreated = a.Element("ListCreated").Value;
                editTask.lstTemplateType = a.Element("ListTemplateType").Value;
                editTask.SrcList = a.Element("SrcList").Value;
                editTask.DestSPAuthenticationType = a.Element("DestSpAuthenticationType").Value;
                editTask.DestWndUserName = a.Element("DestWndUserName").Value;
                editTask.OverWriteConditions = a.Element("OverWriteConditions").Value;
                editTask.QueryType = a.Element("QueryType").Value;
                editTask.SelectStatement = a.Element("SelectStatement").Value;
                editTask.SrcSpAuthType = a.Element("SrcSpAuthType").Value;
                editTask.SrcSPUrl = a.Element("SrcSPUrl").Value;
                editTask.SrcWndUserName = a.Element("SrcWndUserName").Value;


                editTask.RdbDestination = a.Element("RdbDestination").Value;
                editTask.RdbPublish = a.Element("RdbPublish").Value;
                editTask.PublishUrl = a.Element("PublishUrl").Value;
                editTask.PublishListName = a.Element("PublishListName").Value;
                editTask.PublishFileName = a.Element("PublishFileName").Value;
                editTask.PublishFileFormat = a.Element("PublishFileFormat").Value;
                editTask.PublishOverwriteConditions = a.Element("PublishOverwriteConditions").Value;
                editTask.PublishWndCredType = a.Element("PublishWndCredType").Value;
                editTask.PublishAuthType = a.Element("PublishAuthType").Value;
                editTask.PublishUserName = a.Element("PublishUsername").Value;





                editTask.AutoSync = bool.Parse(a.Element("AutoSync").Value);
                editTask.ExportChecked = bool.Parse(a.Element("ExportChecked").Value);
                editTask.ExportPath = a.Element("ExportPath").Value;
                editTask.CompleteAction = a.Element("CompleteAction").Value;
                try
                {
                    editTask.TaskDescription = a.Element("Description").Value;
                }
                catch { }
                try
                {
                    editTask.SAPHost = a.Element("SAPHost").Value;
                    if (cboDataSource.SelectedIndex == 5 && cboProvider.Text.ToLower() == "sql anywhere")
                    {
                        txtSAPHost.Text = editTask.SAPHost;
                    }
                }
                catch { }

            }

            rtbDescription.Text = editTask.TaskDescription;

            if (File.Exists(joinPropertiesFile))
            {
                try
                {
                    // Join properties fetching
                    MainForm.FinalQuery = String.Empty;
                    MainForm.where = String.Empty;
                    MainForm.selectedcolumns.Clear();
                    MainForm.columnconditionlist.Clear();
                    MainForm.tables.Clear();
                    XDocument xmlJoinDocument = XDocument.Load(joinPropertiesFile);
                    var joinPropertiesDoc = xmlJoinDocument.Descendants("JoinMappings");
                    JoinDetails joinDetails = new JoinDetails();
                    foreach (var task in joinPropertiesDoc)
                    {
                        joinDetails.WhereQuery = task.Element("WhereQuery").Value;
                        joinDetails.ColumnConditions = task.Element("ColumnConditions").Value;
                        joinDetails.SelectedTables = task.Element("SelectedTables").Value;
                        joinDetails.SelectedColumns = task.Element("SelectedColumns").Value;
                        joinDetails.FinalQuery = task.Element("FinalQuery").Value;
                    }
                    MainForm.where = joinDetails.WhereQuery;
                    MainForm.FinalQuery = joinDetails.FinalQuery;
                    string[] columnCond = joinDetails.ColumnConditions.Split('|');
                    if (columnCond.Length > 0)
                    {
                        foreach (string conds in columnCond)
                        {
                            if (conds != "")
                                MainForm.columnconditionlist.Add(conds);
                        }
                    }
                    else
                    {
                        if (joinDetails.ColumnConditions != "")
                            MainForm.columnconditionlist.Add(joinDetails.ColumnConditions);
                    }

                    string[] selTables = joinDetails.SelectedTables.Split(',');
                    if (selTables.Length > 0)
                    {
                        foreach (string selTab in selTables)
                        {
                            if (selTab != "")
                                MainForm.tables.Add(selTab);
                        }
                    }
                    else
                    {
                        if (joinDetails.SelectedTables != "")
                            MainForm.tables.Add(joinDetails.SelectedTables);
                    }

                    string[] selCols = joinDetails.SelectedColumns.Split(',');
                    if (selCols.Length > 0)
                    {
                        foreach (string selCol in selCols)
                        {
                            if (selCol != "")
                                MainForm.selectedcolumns.Add(selCol);
                        }
                    }
                    else
                    {
                        if (joinDetails.SelectedColumns != "")
                            MainForm.selectedcolumns.Add(joinDetails.SelectedColumns);
                    }
                }
                catch (Exception ex)
                {
                    LogHandler.GetLogger("EditTask").WriteToLog("frmSPDetails", "EditTaskLOadProperties_JoinProperties", ex.Message);
                }

            }
            if (File.Exists(joinMappingXmlPath))
            {
                try
                {
                    XDocument xmlJoinDocument = XDocument.Load(joinMappingXmlPath);
                    var joinBlocks = xmlJoinDocument.Descendants("Join");
                    MainForm.joinPreviewDetails.Clear();

                    foreach (var join in joinBlocks)
                    {
                        var a = join;
                        JoinMapping joinMapping = new JoinMapping();
                        joinMapping.leftTable = a.Element("leftTable").Value;
                        joinMapping.rightTable = a.Element("rightTable").Value;
                        joinMapping.leftColumn = a.Element("leftColumn").Value;
                        joinMapping.rightCOlumn = a.Element("rightCOlumn").Value;
                        joinMapping.joinType = a.Element("joinType").Value;
                        joinMapping.joinOperator = a.Element("joinOperator").Value;
                        MainForm.joinPreviewDetails.Add(joinMapping);
                    }
                }
                catch (Exception ex)
                {
                    LogHandler.GetLogger("EditTask").WriteToLog("frmSPDetails", "EditTaskLOadProperties_joinMappings", ex.Message);
                }
            }
            chkAutoSync.Checked = editTask.AutoSync;
            chkExport.Checked = editTask.ExportChecked;
            if (editTask.CompleteAction != String.Empty)
            {
                cmbCompleteAction.Text = editTask.CompleteAction;
            }
            if (editTask.ExportChecked)
            {
                txtExportPath.Text = editTask.ExportPath;
            }
            if (editTask.RdbDestination.ToLower() == "true")
            {
                xmlDocument = XDocument.Load(mappingXmlPath);
                var mappings = xmlDocument.Descendants("Column");
                foreach (var map in mappings)
                {
                    var a = map;
                    ColumnMapping column = new ColumnMapping();
                    column.listColumn = a.Element("listColumn").Value;
                    column.fldType = a.Element("listColumn").Value.Split('(')[1].Trim();
                    column.dbColumn = a.Element("dbColumn").Value;
                    column.refColumn = a.Element("refColumn").Value;
                    columns.Add(column);
                }
            }

            if (editTask.RdbDestination.ToLower() == "true")
            {
                grpDestinationList.Enabled = true;
                rdbtnDestination.Checked = true;
            }
            if (editTask.RdbDestination.ToLower() == "false")
            {
                grpDestinationList.Enabled = false;
                rdbtnDestination.Checked = false;
            }

            if (editTask.RdbPublish.ToLower() == "true")
            {
                rdbtnPublish.Checked = true;
                groupBox13.Enabled = true;
                txtpubDesurl.Text = editTask.PublishUrl;
                txtPublishFileName.Text = editTask.PublishFileName;
                cmbPublishFileFormat.Text = editTask.PublishFileFormat;
                cmbPublishOverWriteCond.Text = editTask.PublishOverwriteConditions;
                cmbpubTaskname.Text = editTask.PublishListName;
                PublishDestinationList();
            }
            if (editTask.RdbPublish.ToLower() == "false")
            {
                groupBox13.Enabled = false;
                rdbtnPublish.Checked = false;
            }

            if (nodeIndex == 0)
            {
                XDocument schedXmlDocument = XDocument.Load(scheduleXmlPath);
                var tasks = schedXmlDocument.Descendants("ScheduleProperties");
                foreach (var task in tasks)
                {
                    var a = task;
                    try
                    {
                        scheduleDetails.DayOfMonth = a.Element("DayOfMonth").Value;
                        scheduleDetails.DaysInterval = a.Element("DaysInterval").Value;
                        scheduleDetails.EnableDefaultScheduleParameter = a.Element("EnableDefaultScheduleParameter").Value;
                        scheduleDetails.EnableSchedule = a.Element("EnableSchedule").Value;
                        scheduleDetails.HasEndDate = a.Element("HasEndDate").Value;
                        scheduleDetails.IdleInterval = a.Element("IdleInterval").Value;
                        scheduleDetails.IsRepeated = a.Element("IsRepeated").Value;
                        scheduleDetails.RepeatedCount = a.Element("RepeatedCount").Value;
                        scheduleDetails.RepeatedDuration = a.Element("RepeatedDuration").Value;
                        scheduleDetails.ScheduleParameter = a.Element("ScheduleParameter").Value;
                        scheduleDetails.ScheduleRunType = a.Element("ScheduleRunType").Value;
                        scheduleDetails.ScheduleTaskType = a.Element("ScheduleTaskType").Value;
                        scheduleDetails.SelectedMonths = a.Element("SelectedMonths").Value;
                        scheduleDetails.SelectedWeekDays = a.Element("SelectedWeekDays").Value;
                        scheduleDetails.StartDate = a.Element("StartDate").Value;
                        scheduleDetails.StartTime = a.Element("StartTime").Value;
                        scheduleDetails.StopTaskIfStillRunning = a.Element("StopTaskIfStillRunning").Value;
                        scheduleDetails.TaskName = a.Element("TaskName").Value;
                        scheduleDetails.UserName = a.Element("UserName").Value;
                        scheduleDetails.WeekDays = a.Element("WeekDays").Value;
                        scheduleDetails.WeekPart = a.Element("WeekPart").Value;
                        scheduleDetails.WeeksInterval = a.Element("WeeksInterval").Value;
                        scheduleDetails.OptDayChecked = a.Element("OptDayChecked").Value;
                        scheduleDetails.ScheduleType = a.Element("ScheduleType").Value;
                    }
                    catch (Exception ex)
                    {
                        LogHandler.GetLogger("CopyTask").WriteToLog("CopyTask", "CreateSchedule()", ex.Message);
                    }
                }
            }

            int index = int.Parse(editTask.DataSourceProvider.ToString());
            txtDestinationUrl.Text = editTask.DestinationUrl;
            if (editTask.QueryType.ToLower() == "manual")
            {
                txtSelectQuery.Text = editTask.SelectStatement;
                raManual.Checked = true;
            }
            else
            {
                CBuilder.Checked = true;
                txtSourceQueryStep3.Text = editTask.SelectStatement;
            }

            if (editTask.DbAuthType.ToLower() == "sqlauthentication")
            {
                txtsqlauth.Checked = true;
                cboDBUserName.Enabled = true;
                txtDbPassword.Enabled = true;
            }
            else
            {
                winAuthen.Checked = true;
                cboDBUserName.Enabled = false;
                txtDbPassword.Enabled = false;
            }


            if (editTask.DestSPAuthenticationType.ToLower() == "windowsauthentication")
            {
                cmbDestSpAuthType.SelectedIndex = 0;
                if (editTask.DestWndUserName.ToLower() == ((System.Environment.UserDomainName) + @"\" + (System.Environment.UserName)).ToLower())
                {
                    cboUserName.Text = editTask.DestWndUserName;
                    txtDestWndPassword.Text = "StoredCredentials";
                }
                else
                {
                    NetworkCredential networkcredential = (NetworkCredential)profile.GetNetworkCredential(editTask.DestWndUserName);
                    cboUserName.Text = networkcredential.UserName;
                    txtDestWndPassword.Text = networkcredential.Password;
                }
            }
            else if (editTask.DestSPAuthenticationType.ToLower() == "formsauthentication")
            {
                cmbDestSpAuthType.SelectedIndex = 1;
                if (editTask.DestWndUserName.ToLower() == ((System.Environment.UserDomainName) + @"\" + (System.Environment.UserName)).ToLower())
                {
                    cboUserName.Text = editTask.DestWndUserName;
                    txtDestWndPassword.Text = "StoredCredentials";
                }
                else
                {
                    NetworkCredential networkcredential = (NetworkCredential)profile.GetNetworkCredential(editTask.DestWndUserName);
                    cboUserName.Text = networkcredential.UserName;
                    txtDestWndPassword.Text = networkcredential.Password;
                }
            }
            else if (editTask.DestSPAuthenticationType.ToLower() == "cloudauthentication")
            {
                cmbDestSpAuthType.SelectedIndex = 2;
                if (editTask.DestWndUserName.ToLower() == ((System.Environment.UserDomainName) + @"\" + (System.Environment.UserName)).ToLower())
                {
                    cboUserName.Text = editTask.DestWndUserName;
                    txtDestWndPassword.Text = "StoredCredentials";
                }
                else
                {
                    NetworkCredential networkcredential = (NetworkCredential)profile.GetNetworkCredential(editTask.DestWndUserName);
                    cboUserName.Text = networkcredential.UserName;
                    txtDestWndPassword.Text = networkcredential.Password;
                }
            }
            else if (editTask.DestSPAuthenticationType.ToLower() == "federatedauthentication")
            {
                cmbDestSpAuthType.SelectedIndex = 3;
            }

            cboDataSource.SelectedIndex = editTask.DataSourceProvider;
            if (cboDataSource.SelectedIndex == 5)
            {
                int provider_ind = cboProvider.Items.IndexOf(editTask.OdbcDriver);
                cboProvider.SelectedIndex = provider_ind;
            }
            txtDbServername.Text = editTask.DataSource;
            if (index <= 1)
            {
                txtConString.Text = displayConnString;
                if (editTask.DbAuthType.ToLower() == "windowsauthentication")
                {
                    winAuthen.Checked = true;
                }
                else
                {
                    NetworkCredential networkcredential = (NetworkCredential)profile.GetNetworkCredential(editTask.DbUserName);
                    cboDBUserName.Text = networkcredential.UserName;
                    txtDbPassword.Text = networkcredential.Password;
                }
                txtdbtype.Text = cboDataSource.SelectedItem.ToString();
                drpDataBaseName.Text = editTask.DataBaseName;
                if (editTask.DbAuthType.ToLower() == "windowsauthentication")
                {
                    connString = string.Format("Data Source={0}; Initial Catalog={1}; Integrated Security=True;", txtDbServername.Text, drpDataBaseName.Text.Trim());

                    if (index == 1)
                    {
                        OracleConnectionStringBuilder oraBuilder = new OracleConnectionStringBuilder();
                        oraBuilder.DataSource = txtDbServername.Text.Trim();
                        oraBuilder.IntegratedSecurity = true;
                        connString = oraBuilder.ConnectionString;
                    }
                    displayConnString = connString;
                }
                else
                {
                    connString = new SqlConnectionStringBuilder { DataSource = txtDbServername.Text.Trim(), InitialCatalog = drpDataBaseName.Text.Trim(), UserID = cboDBUserName.Text, Password = txtDbPassword.Text }.ConnectionString;
                    displayConnString = string.Format("Data Source={0}; Initial Catalog={1}; User ID={2};", txtDbServername.Text.Trim(), drpDataBaseName.Text.Trim(), cboDBUserName.Text);
                    if (index == 1)
                    {
                        OracleConnectionStringBuilder oraBuilder = new OracleConnectionStringBuilder();
                        oraBuilder.DataSource = txtDbServername.Text.Trim();
                        oraBuilder.IntegratedSecurity = false;
                        oraBuilder.UserID = cboDBUserName.Text.Trim();
                        oraBuilder.Password = txtDbPassword.Text.Trim();
                        connString = oraBuilder.ConnectionString;
                        displayConnString = string.Format("Data Source={0}; User ID={1}; ", txtDbServername.Text.Trim(), cboDBUserName.Text);
                    }
                }
                txtConString.Text = displayConnString;

                if (txtDbServername.Text == "")
                {
                    MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                else if (txtsqlauth.Checked && cboDBUserName.Text == "")
                {
                    MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                else
                {
                    try
                    {
                        List<String> databases = new List<String>();
                        String strConString = String.Empty;
                        if (winAuthen.Checked)
                        {
                            strConString = "Data Source=" + txtDbServername.Text.Trim() + "; Initial Catalog=" + drpDataBaseName.Text.Trim() + "; Integrated Security=True;";
                        }
                        else if (txtsqlauth.Checked)
                        {
                            strConString = "Data Source=" + txtDbServername.Text.Trim() + "; Initial Catalog=" + drpDataBaseName.Text.Trim() + "; User ID=" + cboDBUserName.Text.Trim() + "; Password=" + txtDbPassword.Text.Trim() + ";";

                            ProfileManager objCred = new ProfileManager();
                            string[] profiless = objCred.GetProfiles();
                            if (!objCred.IsProfileExists(cboDBUserName.Text.Trim()))
                            {
                                try
                                {
                                    objCred.AddProfile(cboDBUserName.Text.Trim(), txtDbPassword.Text.Trim());
                                    LogHandler.GetLogger("AddProfile").WriteToLog("AddProfile", "combobox2_Dropdown", cboDBUserName.Text.Trim() + " added to credential manager");
                                }
                                catch (Exception ex)
                                {
                                    LogHandler.GetLogger("AddProfile").WriteToLog("AddProfile", "combobox2_Dropdown", ex.Message);
                                }
                            }
                        }
                        try
                        {
                            if (index == 0)
                            {
                                using (SqlConnection con = new SqlConnection(connString))
                                {
                                    con.Open();
                                    string query = "SELECT name FROM sys.sysdatabases";
                                    SqlCommand cmd = new SqlCommand(query, con);
                                    SqlDataReader dataReader = cmd.ExecuteReader();
                                    while (dataReader.Read())
                                    {
                                        databases.Add(dataReader.GetString(0));
                                    }
                                }
                            }
                            if (index == 1)
                            {
                                using (OracleConnection con = new OracleConnection(connString))
                                {
                                    con.Open();
                                    string query = "select distinct owner from all_tables order by owner";
                                    OracleCommand cmd = new OracleCommand(query, con);
                                    OracleDataReader dataReader = cmd.ExecuteReader();
                                    while (dataReader.Read())
                                    {
                                        databases.Add(dataReader.GetString(0));
                                    }
                                }
                            }
                            this.drpDataBaseName.DataSource = databases;
                            int dbname_ind = this.drpDataBaseName.Items.IndexOf(editTask.DataBaseName);
                            this.drpDataBaseName.SelectedIndex = dbname_ind;
                            LogHandler.GetLogger("DbNamesAdd").WriteToLog("DbNamesAdd", "drpDatabaseName_Add", "Database names added");
                        }
                        catch (Exception ex)
                        {
                            LogHandler.GetLogger("DbNamesAdd").WriteToLog("DbNamesAdd", "drpDatabaseName_Add", ex.Message);
                        }
                    }
                    catch (Exception ex)
                    {
                        MessageBox.Show(ex.Message, "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                }
            }

            else if (index == 5)
            {

                txtConString.Text = displayConnString;
                if (editTask.DbAuthType.ToLower() == "windowsauthentication")
                {
                    winAuthen.Checked = true;
                }
                else
                {
                    NetworkCredential networkcredential = (NetworkCredential)profile.GetNetworkCredential(editTask.DbUserName);
                    cboDBUserName.Text = networkcredential.UserName;
                    txtDbPassword.Text = networkcredential.Password;
                }
                txtdbtype.Text = cboDataSource.SelectedItem.ToString();
                drpDataBaseName.Text = editTask.DataBaseName;
                string strConString = string.Empty;

                strConString = getPostgreConnection(cboProvider.Text);
                txtConString.Text = displayConnString;

                if (txtDbServername.Text == "")
                {
                    MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                else if (txtsqlauth.Checked && cboDBUserName.Text == "")
                {
                    MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                else
                {
                    try
                    {
                        List<String> databases = new List<String>();
                        String strConnString = String.Empty;
                        if (winAuthen.Checked)
                        {
                            strConnString = getPostgreConnection(editTask.OdbcDriver);
                        }
                        else if (txtsqlauth.Checked)
                        {
                            strConnString = getPostgreConnection(editTask.OdbcDriver);

                            ProfileManager objCred = new ProfileManager();
                            string[] profiless = objCred.GetProfiles();
                            if (!objCred.IsProfileExists(cboDBUserName.Text.Trim()))
                            {
                                try
                                {
                                    objCred.AddProfile(cboDBUserName.Text.Trim(), txtDbPassword.Text.Trim());
                                    LogHandler.GetLogger("AddProfile").WriteToLog("AddProfile", "combobox2_Dropdown", cboDBUserName.Text.Trim() + " added to credential manager");
                                }
                                catch (Exception ex)
                                {
                                    LogHandler.GetLogger("AddProfile").WriteToLog("AddProfile", "combobox2_Dropdown", ex.Message);
                                }
                            }
                        }
                        try
                        {
                            OdbcConnection odbccon = new OdbcConnection(strConnString);
                            using (odbccon)
                            {
                                odbccon.Open();
                                string query = "SELECT name FROM sys.sysdatabases";
                                OdbcCommand odbccmd = new OdbcCommand(query, odbccon);
                                OdbcDataReader dataReader = odbccmd.ExecuteReader();
                                while (dataReader.Read())
                                {
                                    databases.Add(dataReader.GetString(0));
                                }
                            }
                            this.drpDataBaseName.DataSource = databases;
                            int dbname_ind = this.drpDataBaseName.Items.IndexOf(editTask.DataBaseName);
                            this.drpDataBaseName.SelectedIndex = dbname_ind;
                            LogHandler.GetLogger("DbNamesAdd").WriteToLog("DbNamesAdd", "drpDatabaseName_Add", "Database names added");
                        }
                        catch (Exception ex)
                        {
                            LogHandler.GetLogger("DbNamesAdd").WriteToLog("DbNamesAdd", "drpDatabaseName_Add", ex.Message);
                        }
                    }
                    catch (Exception ex)
                    {
                        MessageBox.Show(ex.Message, "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                }
            }
            else if (index == 2 || index == 3)
            {
                pnlODBC.Visible = false;
                pnlODBC2.Visible = false;
            }
            else if (index == 4)
            {
                txtSrcSPUrl.Text = editTask.SrcSPUrl;
                if (editTask.SrcSpAuthType.ToLower() == "windowsauthentication")
                {
                    cmbSrcAuthentication.SelectedIndex = 0;
                    if (editTask.SrcWndUserName.ToLower() == ((System.Environment.UserDomainName) + @"\" + (System.Environment.UserName)).ToLower())
                    {
                        cboSrcUserName.Text = editTask.SrcWndUserName;
                        txtSrcSPPassword.Text = "StoredCredentials";
                    }
                    else
                    {
                        NetworkCredential networkcredential = (NetworkCredential)profile.GetNetworkCredential(editTask.SrcWndUserName);
                        cboSrcUserName.Text = networkcredential.UserName;
                        txtSrcSPPassword.Text = networkcredential.Password;
                    }
                }
                else if (editTask.SrcSpAuthType.ToLower() == "formsauthentication")
                {
                    cmbSrcAuthentication.SelectedIndex = 1;
                    if (editTask.SrcWndUserName.ToLower() == ((System.Environment.UserDomainName) + @"\" + (System.Environment.UserName)).ToLower())
                    {
                        cboSrcUserName.Text = editTask.SrcWndUserName;
                        txtSrcSPPassword.Text = "StoredCredentials";
                    }
                    else
                    {
                        NetworkCredential networkcredential = (NetworkCredential)profile.GetNetworkCredential(editTask.SrcWndUserName);
                        cboSrcUserName.Text = networkcredential.UserName;
                        txtSrcSPPassword.Text = networkcredential.Password;
                    }
                }
                if (editTask.SrcSpAuthType.ToLower() == "cloudauthentication")
                {
                    cmbSrcAuthentication.SelectedIndex = 2;
                    if (editTask.SrcWndUserName.ToLower() == ((System.Environment.UserDomainName) + @"\" + (System.Environment.UserName)).ToLower())
                    {
                        cboSrcUserName.Text = editTask.SrcWndUserName;
                        txtSrcSPPassword.Text = "StoredCredentials";
                    }
                    else
                    {
                        NetworkCredential networkcredential = (NetworkCredential)profile.GetNetworkCredential(editTask.SrcWndUserName);
                        cboSrcUserName.Text = networkcredential.UserName;
                        txtSrcSPPassword.Text = networkcredential.Password;
                    }
                }
                else if (editTask.SrcSpAuthType.ToLower() == "federatedauthentication")
                {
                    cmbSrcAuthentication.SelectedIndex = 3;
                }
                LoadSPLists(editTask.SrcList);

            }

            cbNew.Checked = true;

            CheckSPListItems(editTask.OverWriteConditions);

            if (nodeIndex == 0)
            {
                CreateSchedule(scheduleDetails);
            }
            else
            {
                radNoneSchedule.Checked = true;
            }

            return editTask;


        }
    }
}
