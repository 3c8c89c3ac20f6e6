using Microsoft.VisualBasic;
using Microsoft.Win32;
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.DirectoryServices;
using System.IO;
using System.Management.Automation;
using System.Net;
using System.Windows.Forms;
using System.Xml.Linq;
using System.Linq;
using System.Management;
using System.Diagnostics.Eventing.Reader;
using System.Security.Cryptography;
using System.Net.Mail;
using System.Net.Mime;
using Microsoft.SharePoint.Client.Taxonomy;
using Microsoft.Exchange.WebServices.Data;
using System.Data.Odbc;

namespace ExternalConnector
{
    public partial class DBtoSPLibrary : System.Windows.Forms.Form
    {

        private GetXmlDetails ReadTaskDetails(string taskName)
        {
            GetXmlDetails xmlDetails = new GetXmlDetails();

            textBoxTaskName.Text = taskName;
            bannerText(tabControlWizard.SelectedIndex);

            List<ColumnMapping> columnMappings = new List<ColumnMapping>();
            GetScheduleDetails scheduleDetails = new GetScheduleDetails();

            string taskSettingsDestPath = string.Empty;
            string taskSettingsSrcPath = string.Empty;
            string mappingsSrcPath = string.Empty;
            string scheduleSrcPath = string.Empty;
            string joinMappingSrcPath = string.Empty;
            string joinPropertiesSrcPath = string.Empty;
            string appdataPath = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector","2x","Config");
            if (!Directory.Exists(appdataPath))
            {
                Directory.CreateDirectory(appdataPath);
            }
            string appdadataConfigFile = string.Format(@"{0}\settings.xml", appdataPath);
            if (!System.IO.File.Exists(appdadataConfigFile))
            {
                if (nodeIndex == 0)
                {
                    taskSettingsDestPath = string.Format(@"{0}\{1}\{2}\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", taskName);
                    taskSettingsSrcPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", taskName, taskName);
                    mappingsSrcPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", taskName, "Mappings");
                    scheduleSrcPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", taskName, "ScheduleDetails");
                    joinMappingSrcPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", taskName, "JoinMappings");
                    joinPropertiesSrcPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", taskName, "JoinProperties");
                }
                else
                {
                    taskSettingsDestPath = string.Format(@"{0}\{1}\{2}\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskName);
                    taskSettingsSrcPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskName, taskName);
                    mappingsSrcPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskName, "Mappings");
                    scheduleSrcPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskName, "ScheduleDetails");
                    joinMappingSrcPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskName, "JoinMappings");
                    joinPropertiesSrcPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskName, "JoinProperties");
                }
            }
            else
            {
                var XDOC = XDocument.Load(appdadataConfigFile);
                var AppdataFolder = from node in XDOC.Descendants("AppdataFolder") select node;

                foreach (var item in AppdataFolder)
                {
                    try
                    {
                        XElement ele = item;
                        if (nodeIndex == 0)
                        {
                            taskSettingsDestPath = string.Format(@"{0}\{1}\{2}", ele.Element("Location").Value, "TaskSettings", taskName);
                            taskSettingsSrcPath = string.Format(@"{0}\{1}\{2}\{3}.xml", ele.Element("Location").Value, "TaskSettings", taskName, taskName);
                            mappingsSrcPath = string.Format(@"{0}\{1}\{2}\{3}.xml", ele.Element("Location").Value, "TaskSettings", taskName, "Mappings");
                            scheduleSrcPath = string.Format(@"{0}\{1}\{2}\{3}.xml", ele.Element("Location").Value, "TaskSettings", taskName, "ScheduleDetails");
                            joinMappingSrcPath = string.Format(@"{0}\{1}\{2}\{3}.xml", ele.Element("Location").Value, "TaskSettings", taskName, "JoinMappings");
                            joinPropertiesSrcPath = string.Format(@"{0}\{1}\{2}\{3}.xml", ele.Element("Location").Value, "TaskSettings", taskName, "JoinProperties");
                        }
                        else
                        {
                            taskSettingsDestPath = string.Format(@"{0}\{1}\{2}", ele.Element("Location").Value, "RunnowTasks", taskName);
                            taskSettingsSrcPath = string.Format(@"{0}\{1}\{2}\{3}.xml", ele.Element("Location").Value, "RunnowTasks", taskName, taskName);
                            mappingsSrcPath = string.Format(@"{0}\{1}\{2}\{3}.xml", ele.Element("Location").Value, "RunnowTasks", taskName, "Mappings");
                            scheduleSrcPath = string.Format(@"{0}\{1}\{2}\{3}.xml", ele.Element("Location").Value, "RunnowTasks", taskName, "ScheduleDetails");
                            joinMappingSrcPath = string.Format(@"{0}\{1}\{2}\{3}.xml", ele.Element("Location").Value, "RunnowTasks", taskName, "JoinMappings");
                            joinPropertiesSrcPath = string.Format(@"{0}\{1}\{2}\{3}.xml", ele.Element("Location").Value, "RunnowTasks", taskName, "JoinProperties");
                        }
                    }
                    catch (Exception ex)
                    {
                        Logger.GetInstance().WriteToLog("DbToSPLibrary", "AppDataFolderRead", ex.Message);
                    }
                }
            }
            ProfileManager mgr = new ProfileManager();
            string[] userProfiles = mgr.GetProfiles();
            cmbSharePointUserName.Items.Clear();
            cmbDatabaseUserName.Items.Clear();
            foreach (string item in userProfiles)
            {
                cmbSharePointUserName.Items.Add(item);
                cmbDatabaseUserName.Items.Add(item);
            }

            XDocument XDOC1 = XDocument.Load(taskSettingsSrcPath);
            var mappingDetails = from node in XDOC1.Descendants("TaskProperties") select node;
            foreach (var item in mappingDetails)
            {
                XElement ele = item;
                xmlDetails.TaskType = ele.Element("TaskType").Value;
                xmlDetails.TableName = ele.Element("TableName").Value;
                xmlDetails.DataBaseName = ele.Element("DataBaseName").Value;
                xmlDetails.TableName = ele.Element("TableName").Value;
                xmlDetails.DataSource = ele.Element("DataSource").Value;
                xmlDetails.OdbcDriver = ele.Element("OdbcDriver").Value;
                xmlDetails.DataSourceProvider = int.Parse(ele.Element("DataSourceProvider").Value);
                xmlDetails.DbAuthType = ele.Element("DbAuthType").Value;
                xmlDetails.DbUserName = ele.Element("DbUserName").Value;
                xmlDetails.DestinationUrl = ele.Element("DestinationUrl").Value;
                xmlDetails.DestList = ele.Element("DestList").Value;
                xmlDetails.ListCreated = ele.Element("ListCreated").Value;
                xmlDetails.lstTemplateType = ele.Element("ListTemplateType").Value;
                xmlDetails.SrcList = ele.Element("SrcList").Value;
                xmlDetails.DestSPAuthenticationType = ele.Element("DestSpAuthenticationType").Value;
                xmlDetails.DestWndUserName = ele.Element("DestWndUserName").Value;
                xmlDetails.OverWriteConditions = ele.Element("OverWriteConditions").Value;
                xmlDetails.QueryType = ele.Element("QueryType").Value;
                xmlDetails.SelectStatement = ele.Element("SelectStatement").Value;
                xmlDetails.SrcSpAuthType = ele.Element("SrcSpAuthType").Value;
                xmlDetails.SrcSPUrl = ele.Element("SrcSPUrl").Value;
                xmlDetails.SrcWndUserName = ele.Element("SrcWndUserName").Value;
                xmlDetails.RdbDestination = ele.Element("RdbDestination").Value;
                xmlDetails.RdbPublish = ele.Element("RdbPublish").Value;
                xmlDetails.PublishUrl = ele.Element("PublishUrl").Value;
                xmlDetails.PublishListName = ele.Element("PublishListName").Value;
                xmlDetails.PublishFileName = ele.Element("PublishFileName").Value;
                xmlDetails.PublishFileFormat = ele.Element("PublishFileFormat").Value;
                xmlDetails.PublishOverwriteConditions = ele.Element("PublishOverwriteConditions").Value;
                xmlDetails.PublishWndCredType = ele.Element("PublishWndCredType").Value;
                xmlDetails.PublishAuthType = ele.Element("PublishAuthType").Value;
                xmlDetails.PublishUserName = ele.Element("PublishUsername").Value;
                xmlDetails.AutoSync = bool.Parse(ele.Element("AutoSync").Value);
                xmlDetails.ExportChecked = bool.Parse(ele.Element("ExportChecked").Value);
                xmlDetails.ExportPath = ele.Element("ExportPath").Value;
                xmlDetails.CompleteAction = ele.Element("CompleteAction").Value;
                try
                {
                    xmlDetails.TaskDescription = ele.Element("Description").Value;
                }
                catch { }//skip if the description element is not present (backwards compatibility)

            }

            if (System.IO.File.Exists(joinPropertiesSrcPath))
            {
                try
                {
                    MainForm.@where = string.Empty;
                    MainForm.FinalQuery = string.Empty;
                    MainForm.columnconditionlist.Clear();
                    MainForm.tables.Clear();
                    MainForm.selectedcolumns.Clear();

                    XDocument XDOC2 = XDocument.Load(joinPropertiesSrcPath);
                    var mapping = from node in XDOC2.Descendants("JoinMappings") select node;
                    JoinDetails details = new JoinDetails();
                    foreach (var item in mapping)
                    {
                        details.WhereQuery = item.Element("WhereQuery").Value;
                        details.ColumnConditions = item.Element("ColumnConditions").Value;
                        details.SelectedTables = item.Element("SelectedTables").Value;
                        details.SelectedColumns = item.Element("SelectedColumns").Value;
                        details.FinalQuery = item.Element("FinalQuery").Value;
                    }

                    MainForm.@where = details.WhereQuery;
                    MainForm.FinalQuery = details.FinalQuery;
                    string colCnd = details.ColumnConditions;
                    string[] a1 = colCnd.Split('|');
                    if (a1.Length > 0)
                    {
                        foreach (string item in a1)
                        {
                            if (item != "")
                            {
                                MainForm.columnconditionlist.Add(item);
                            }
                        }
                    }
                    else
                    {
                        if (details.ColumnConditions != "")
                        {
                            MainForm.columnconditionlist.Add(details.ColumnConditions);
                        }
                    }

                    string Selectable = details.SelectedTables;
                    string[] a2 = Selectable.Split(',');
                    if (a2.Length > 0)
                    {
                        foreach (string item in a2)
                        {
                            if (item != "")
                            {
                                MainForm.tables.Add(item);
                            }
                        }
                    }
                    else
                    {
                        if (details.SelectedTables != "")
                        {
                            MainForm.tables.Add(details.SelectedTables);
                        }
                    }
                    string Selectatble = details.SelectedColumns;
                    string[] a3 = Selectatble.Split(',');
                    if (a3.Length > 0)
                    {
                        foreach (string item in a3)
                        {
                            if (item != "")
                            {
                                MainForm.selectedcolumns.Add(item);
                            }
                        }
                    }
                    else
                    {
                        if (details.SelectedColumns != "")
                        {
                            MainForm.selectedcolumns.Add(details.SelectedColumns);
                        }
                    }
                }
                catch (Exception ex)
                {
                    Logger.GetInstance().WriteToLog("DbToSPLibrary", "EditTaskLOadProperties_JoinProperties", ex.Message);
                }
            }
            if (System.IO.File.Exists(joinMappingSrcPath))
            {
                try
                {
                    XDocument XDOC2 = XDocument.Load(joinMappingSrcPath);
                    var mapping = from node in XDOC2.Descendants("Join") select node;
                    JoinMapping lm;
                    XElement ele;
                    MainForm.joinPreviewDetails.Clear();
                    foreach (var item in mapping)
                    {
                        ele = item;
                        lm = new JoinMapping();
                        lm.leftTable = ele.Element("leftTable").Value;
                        lm.rightTable = ele.Element("rightTable").Value;
                        lm.leftColumn = ele.Element("leftColumn").Value;
                        lm.rightCOlumn = ele.Element("rightCOlumn").Value;
                        lm.joinType = ele.Element("joinType").Value;
                        lm.joinOperator = ele.Element("joinOperator").Value;
                        MainForm.joinPreviewDetails.Add(lm);
                    }
                }
                catch (Exception ex)
                {
                    Logger.GetInstance().WriteToLog("DbToSPLibrary", "EditTaskLOadProperties_joinMappings", ex.Message);
                }
            }

            checkBoxAutoSync.Checked = xmlDetails.AutoSync;
            textBoxDescription.Text = xmlDetails.TaskDescription;
            if (xmlDetails.CompleteAction != string.Empty)
            {
                textBoxCompleteAction.Text = xmlDetails.CompleteAction;
            }
            if (xmlDetails.RdbDestination.ToLower() == "true")
            {
                XDocument XDOC2 = XDocument.Load(mappingsSrcPath);
                var mapping = from node in XDOC2.Descendants("Column") select node;
                foreach (var item in mapping)
                {
                    XElement ele = item;
                    ColumnMapping cm = new ColumnMapping();
                    cm.listColumn = ele.Element("listColumn").Value;
                    cm.fldType = ele.Element("listColumn").Value.Split('(')[1].Trim();
                    cm.dbColumn = ele.Element("dbColumn").Value;
                    cm.refColumn = ele.Element("refColumn").Value;
                    columnMappings.Add(cm);
                }
            }
            if (nodeIndex == 0)
            {
                XDocument XDOC2 = XDocument.Load(scheduleSrcPath);
                var schedule = from node in XDOC2.Descendants("ScheduleProperties") select node;
                foreach (var item in schedule)
                {
                    XElement ele = item;
                    try
                    {
                        scheduleDetails.DayOfMonth = ele.Element("DayOfMonth").Value;
                        scheduleDetails.DaysInterval = ele.Element("DaysInterval").Value;
                        scheduleDetails.EnableDefaultScheduleParameter = ele.Element("EnableDefaultScheduleParameter").Value;
                        scheduleDetails.EnableSchedule = ele.Element("EnableSchedule").Value;
                        scheduleDetails.HasEndDate = ele.Element("HasEndDate").Value;
                        scheduleDetails.IdleInterval = ele.Element("IdleInterval").Value;
                        scheduleDetails.IsRepeated = ele.Element("IsRepeated").Value;
                        scheduleDetails.RepeatedCount = ele.Element("RepeatedCount").Value;
                        scheduleDetails.RepeatedDuration = ele.Element("RepeatedDuration").Value;
                        scheduleDetails.ScheduleParameter = ele.Element("ScheduleParameter").Value;
                        scheduleDetails.ScheduleRunType = ele.Element("ScheduleRunType").Value;
                        scheduleDetails.ScheduleTaskType = ele.Element("ScheduleTaskType").Value;
                        scheduleDetails.SelectedMonths = ele.Element("SelectedMonths").Value;
                        scheduleDetails.SelectedWeekDays = ele.Element("SelectedWeekDays").Value;
                        scheduleDetails.StartDate = ele.Element("StartDate").Value;
                        scheduleDetails.StartTime = ele.Element("StartTime").Value;
                        scheduleDetails.StopTaskIfStillRunning = ele.Element("StopTaskIfStillRunning").Value;
                        scheduleDetails.TaskName = ele.Element("TaskName").Value;
                        scheduleDetails.UserName = ele.Element("UserName").Value;
                        scheduleDetails.WeekDays = ele.Element("WeekDays").Value;
                        scheduleDetails.WeekPart = ele.Element("WeekPart").Value;
                        scheduleDetails.WeeksInterval = ele.Element("WeeksInterval").Value;
                        scheduleDetails.OptDayChecked = ele.Element("OptDayChecked").Value;
                        scheduleDetails.ScheduleType = ele.Element("ScheduleType").Value;
                    }
                    catch (Exception ex)
                    {
                        Logger.GetInstance().WriteToLog("CopyTask", "CreateSchedule()", ex.Message);
                    }
                }
            }
            int providerIndex = int.Parse(xmlDetails.DataSourceProvider.ToString());
            textBoxSiteUrl.Text = xmlDetails.DestinationUrl;
            if (xmlDetails.QueryType.ToLower() == "manual")
            {
                textBoxQuery.Text = xmlDetails.SelectStatement;
                radioButtonManualQuery.Checked = true;
            }
            else
            {
                radioButtonQueryBuilder.Checked = true;
                txtBuiltQuery.Text = xmlDetails.SelectStatement;
            }
            if (xmlDetails.DbAuthType.ToLower() == "sqlauthentication")
            {
                radioButtonSqlAuthentication.Checked = true;
                cmbDatabaseUserName.Enabled = true;
                textBoxSourcePassword.Enabled = true;
            }
            else
            {
                radioButtonWindowsAuthentication.Checked = true;
                cmbDatabaseUserName.Enabled = false;
                textBoxSourcePassword.Enabled = false;
            }

            NetworkCredential credential;
            if (xmlDetails.DestSPAuthenticationType.ToLower() == "windowsauthentication")
            {
                comboBoxAuthentication.SelectedIndex = 0;
                if (xmlDetails.DestWndUserName.ToLower() == string.Concat(Environment.UserDomainName, "\\", Environment.UserName).ToLower())
                {
                    cmbSharePointUserName.Text = xmlDetails.DestWndUserName;
                    textBoxSitePassword.Text = "StoredCredentials";
                }
                else
                {
                    credential = (NetworkCredential)mgr.GetNetworkCredential(xmlDetails.DestWndUserName);
                    cmbSharePointUserName.Text = credential.UserName;
                    textBoxSitePassword.Text = credential.Password;
                }
            }
            else if (xmlDetails.DestSPAuthenticationType.ToLower() == "formsauthentication")
            {
                comboBoxAuthentication.SelectedIndex = 1;
                if (xmlDetails.DestWndUserName.ToLower() == string.Concat(Environment.UserDomainName, "\\", Environment.UserName).ToLower())
                {
                    cmbSharePointUserName.Text = xmlDetails.DestWndUserName;
                    textBoxSitePassword.Text = "StoredCredentials";
                }
                else
                {
                    credential = (NetworkCredential)mgr.GetNetworkCredential(xmlDetails.DestWndUserName);
                    cmbSharePointUserName.Text = credential.UserName;
                    textBoxSitePassword.Text = credential.Password;
                }
            }
            else if (xmlDetails.DestSPAuthenticationType.ToLower() == "cloudauthentication")
            {
                comboBoxAuthentication.SelectedIndex = 2;
                if (xmlDetails.DestWndUserName.ToLower() == string.Concat(Environment.UserDomainName, "\\", Environment.UserName).ToLower())
                {
                    cmbSharePointUserName.Text = xmlDetails.DestWndUserName;
                    textBoxSitePassword.Text = "StoredCredentials";
                }
                else
                {
                    credential = (NetworkCredential)mgr.GetNetworkCredential(xmlDetails.DestWndUserName);
                    cmbSharePointUserName.Text = credential.UserName;
                    textBoxSitePassword.Text = credential.Password;
                }
            }
            else if (xmlDetails.DestSPAuthenticationType.ToLower() == "federatedauthentication")
            {
                comboBoxAuthentication.SelectedIndex = 3;
            }
            comboBoxDatabaseType.SelectedIndex = xmlDetails.DataSourceProvider;
            if (comboBoxDatabaseType.SelectedIndex == 4)
            {
                int j = comboBoxOdbcDriver.Items.IndexOf(xmlDetails.OdbcDriver);
                comboBoxOdbcDriver.SelectedIndex = j;
            }
            comboBoxServer.Text = xmlDetails.DataSource;
            if (!(providerIndex > 1))
            {
                txtConnectionString.Text = displayConnString;
                if (xmlDetails.DbAuthType.ToLower() == "windowsauthentication")
                {
                    radioButtonWindowsAuthentication.Checked = true;
                }
                else
                {
                    credential = (NetworkCredential)mgr.GetNetworkCredential(xmlDetails.DbUserName);
                    cmbDatabaseUserName.Text = credential.UserName;
                    textBoxSourcePassword.Text = credential.Password;
                }

                labelSummaryDataSource.Text = comboBoxDatabaseType.SelectedItem.ToString();
                comboBoxDatabase.Text = xmlDetails.DataBaseName;

                if (xmlDetails.DbAuthType.ToLower() == "windowsauthentication")
                {
                    connString = string.Format("Data Source={0}; Initial Catalog={1}; Integrated Security=True;", comboBoxServer.Text, comboBoxDatabase.Text.Trim());
                    if (providerIndex == 1)
                    {
                        System.Data.OracleClient.OracleConnectionStringBuilder orclbuilder = new System.Data.OracleClient.OracleConnectionStringBuilder();
                        orclbuilder.DataSource = comboBoxServer.Text.Trim();
                        orclbuilder.IntegratedSecurity = true;
                        connString = orclbuilder.ConnectionString;
                    }
                    displayConnString = connString;
                }
                else
                {
                    SqlConnectionStringBuilder sqlBuilder = new SqlConnectionStringBuilder();
                    sqlBuilder.DataSource = comboBoxServer.Text.Trim();
                    sqlBuilder.InitialCatalog = comboBoxDatabase.Text.Trim();
                    sqlBuilder.UserID = cmbDatabaseUserName.Text;
                    sqlBuilder.Password = textBoxSourcePassword.Text;
                    connString = sqlBuilder.ConnectionString;
                    displayConnString = string.Format("Data Source={0}; Initial Catalog={1}; User ID={2};", comboBoxServer.Text.Trim(), comboBoxDatabase.Text.Trim(), cmbDatabaseUserName.Text);
                    if (providerIndex == 1)
                    {
                        System.Data.OracleClient.OracleConnectionStringBuilder orclbuilder = new System.Data.OracleClient.OracleConnectionStringBuilder();
                        orclbuilder.DataSource = comboBoxServer.Text.Trim();
                        orclbuilder.IntegratedSecurity = false;
                        orclbuilder.UserID = cmbDatabaseUserName.Text.Trim();
                        orclbuilder.Password = textBoxSourcePassword.Text.Trim();
                        connString = orclbuilder.ConnectionString;
                        displayConnString = string.Format("Data Source={0}; User ID={1}; ", comboBoxServer.Text.Trim(), cmbDatabaseUserName.Text);
                    }
                }
                txtConnectionString.Text = displayConnString;

                if (comboBoxServer.Text == "")
                {
                    System.Windows.Forms.MessageBox.Show("Database server name cannot be null", "Connection Wizard", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                }
                else if (radioButtonSqlAuthentication.Checked && cmbDatabaseUserName.Text == "")
                {
                    System.Windows.Forms.MessageBox.Show("User name cannot be null", "Connection Wizard", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                }
                else
                {
                    try
                    {
                        List<string> dbName = new List<string>();
                        string path = string.Empty;
                        if (radioButtonWindowsAuthentication.Checked)
                        {
                            path = "Data Source=" + comboBoxServer.Text.Trim() + "; Initial Catalog=" + comboBoxDatabase.Text.Trim() + "; Integrated Security=True;";
                        }
                        else if (radioButtonSqlAuthentication.Checked)
                        {
                            path = "Data Source=" + comboBoxServer.Text.Trim() + "; Initial Catalog=" + comboBoxDatabase.Text.Trim() + "; User ID=" + cmbDatabaseUserName.Text.Trim() + "; Password=" + textBoxSourcePassword.Text.Trim() + ";";
                            mgr = new ProfileManager();
                            userProfiles = mgr.GetProfiles();
                            if (!mgr.IsProfileExists(cmbDatabaseUserName.Text.Trim()))
                            {
                                try
                                {
                                    mgr.AddProfile(cmbDatabaseUserName.Text.Trim(), textBoxSourcePassword.Text.Trim());
                                    Logger.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", cmbDatabaseUserName.Text.Trim() + " added to credential manager");
                                }
                                catch (Exception ex)
                                {
                                    Logger.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", ex.Message);
                                }
                            }
                        }
                        try
                        {
                            if (providerIndex == 0)
                            {
                                using (SqlConnection sqlCon = new SqlConnection(connString))
                                {
                                    sqlCon.Open();
                                    string query = "SELECT name FROM sys.sysdatabases";
                                    SqlCommand oracleCmd = new SqlCommand(query, sqlCon);
                                    SqlDataReader dt = oracleCmd.ExecuteReader();
                                    while (dt.Read())
                                    {
                                        dbName.Add(dt.GetString(0));
                                    }
                                }
                            }
                            if (providerIndex == 1)
                            {
                                using (System.Data.OracleClient.OracleConnection orclCon = new System.Data.OracleClient.OracleConnection(connString))
                                {
                                    orclCon.Open();
                                    string query = "SELECT name FROM sys.sysdatabases";
                                    System.Data.OracleClient.OracleCommand oracleCmd = new System.Data.OracleClient.OracleCommand(query, orclCon);
                                    System.Data.OracleClient.OracleDataReader dt = oracleCmd.ExecuteReader();
                                    while (dt.Read())
                                    {
                                        dbName.Add(dt.GetString(0));
                                    }
                                }
                            }
                            comboBoxDatabase.DataSource = dbName;
                            int j = comboBoxDatabase.Items.IndexOf(xmlDetails.DataBaseName);
                            comboBoxDatabase.SelectedIndex = j;
                            Logger.GetInstance().WriteToLog("DbNamesAdd", "drpDatabaseName_Add", "Database names added");
                        }
                        catch (Exception ex)
                        {
                            Logger.GetInstance().WriteToLog("DbNamesAdd", "drpDatabaseName_Add", ex.Message);
                        }
                    }
                    catch (Exception ex)
                    {
                        System.Windows.Forms.MessageBox.Show(ex.Message, "Connection Wizard", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                    }
                }
            }
            else if (providerIndex == 4)
            {
                txtConnectionString.Text = displayConnString;
                if (xmlDetails.DbAuthType.ToLower() == "windowsauthentication")
                {
                    radioButtonWindowsAuthentication.Checked = true;
                }
                else
                {
                    credential = (NetworkCredential)mgr.GetNetworkCredential(xmlDetails.DbUserName);
                    cmbDatabaseUserName.Text = credential.UserName;
                    textBoxSourcePassword.Text = credential.Password;
                }

                labelSummaryDataSource.Text = comboBoxDatabaseType.SelectedItem.ToString();
                comboBoxDatabase.Text = xmlDetails.DataBaseName;                
                string driverName = string.Empty;
                driverName = BuildConnectionString(comboBoxOdbcDriver.Text);
                txtConnectionString.Text = displayConnString;
                if (comboBoxServer.Text == "")
                {
                    System.Windows.Forms.MessageBox.Show("Database server name cannot be null", "Connection Wizard", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                }
                else if (radioButtonSqlAuthentication.Checked && cmbDatabaseUserName.Text == "")
                {
                    System.Windows.Forms.MessageBox.Show("User name cannot be null", "Connection Wizard", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                }
                else
                {
                    try
                    {
                        List<string> dbName = new List<string>();
                        string path = string.Empty;
                        if (radioButtonWindowsAuthentication.Checked)
                        {
                            path = BuildConnectionString(xmlDetails.OdbcDriver);
                        }
                        else if (radioButtonSqlAuthentication.Checked)
                        {
                            path = BuildConnectionString(xmlDetails.OdbcDriver);
                            mgr = new ProfileManager();
                            userProfiles = mgr.GetProfiles();
                            if (!mgr.IsProfileExists(cmbDatabaseUserName.Text.Trim()))
                            {
                                try
                                {
                                    mgr.AddProfile(cmbDatabaseUserName.Text.Trim(), textBoxSourcePassword.Text.Trim());
                                    Logger.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", cmbDatabaseUserName.Text.Trim() + " added to credential manager");
                                }
                                catch (Exception ex)
                                {
                                    Logger.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", ex.Message);
                                }
                            }
                        }
                        try
                        {
                            {
                                using (OdbcConnection sqlCon = new OdbcConnection(driverName))
                                {
                                    sqlCon.Open();
                                    string query = "SELECT name FROM sys.sysdatabases";
                                    OdbcCommand oracleCmd = new OdbcCommand(query, sqlCon);
                                    OdbcDataReader dt = oracleCmd.ExecuteReader();
                                    while (dt.Read())
                                    {
                                        dbName.Add(dt.GetString(0));
                                    }
                                }
                            }
                            comboBoxDatabase.DataSource = dbName;
                            int j = comboBoxDatabase.Items.IndexOf(xmlDetails.DataBaseName);
                            comboBoxDatabase.SelectedIndex = j;
                            Logger.GetInstance().WriteToLog("DbNamesAdd", "drpDatabaseName_Add", "Database names added");
                        }
                        catch (Exception ex)
                        {
                            Logger.GetInstance().WriteToLog("DbNamesAdd", "drpDatabaseName_Add", ex.Message);
                        }
                    }
                    catch (Exception ex)
                    {
                        System.Windows.Forms.MessageBox.Show(ex.Message, "Connection Wizard", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                    }
                }
            }
            else if(providerIndex==2 || providerIndex==3)
            {
                buttonQueryBuilder.Visible = false;
                panelQuery.Visible = false;
            }
            if (nodeIndex == 0)
            {
                LoadScheduleDetails(scheduleDetails);
            }
            else
            {
                radioButtonRunNow.Checked = true;
            }
            LoadTaskSettings();
            return xmlDetails;
        }
    }
}
