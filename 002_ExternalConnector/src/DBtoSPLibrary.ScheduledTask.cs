using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Windows.Forms;
using System.Xml.Serialization;

using Microsoft.SharePoint.Client;
using SP = Microsoft.SharePoint.Client;
using System.Xml.Linq;

using Pelvera.Windows.Application.Schedule;

namespace ExternalConnector
{
    public partial class DBtoSPLibrary : System.Windows.Forms.Form
    {
        #region Event Handler Functions
        #region Schedule Creation
        public void ScheduleTaskCreation()
        {
            try
            {
                ScheduleTaskCredentials scheduleTaskCredentials = new ScheduleTaskCredentials();
                scheduleTaskCredentials.StartPosition = FormStartPosition.CenterScreen;
                scheduleTaskCredentials.ShowDialog();

                if (scheduleTaskCredentials.DialogResult == System.Windows.Forms.DialogResult.OK)
                {
                    string taskfilepath = String.Empty;

                    var appdataFolder = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");

                    if (!System.IO.Directory.Exists(appdataFolder))
                    {
                        System.IO.Directory.CreateDirectory(appdataFolder);
                    }

                    var appdataSettingsFile = string.Format(@"{0}\settings.xml", appdataFolder);

                    if (!System.IO.File.Exists(appdataSettingsFile))
                    {
                        taskfilepath = string.Format(@"{0}\{1}\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings");
                    }
                    else
                    {
                        XDocument doc = XDocument.Load(appdataSettingsFile);
                        IEnumerable<XElement> elements = doc.Descendants("AppdataFolder");

                        foreach (XElement element in elements)
                        {
                            try
                            {
                                taskfilepath = string.Format(@"{0}\{1}", element.Element("Location").Value, "TaskSettings");
                            }
                            catch (Exception ex)
                            {
                                LogHelper.log.WriteToLog("DbToSPLibrary", "AppDataFolderRead", ex.Message);
                            }

                        }
                    }

                    if (!System.IO.Directory.Exists(taskfilepath))
                    {
                        System.IO.Directory.CreateDirectory(taskfilepath);
                    }

                    if (textBoxTaskName.Text.Trim() == string.Empty)
                    {
                        MessageBox.Show("Connection name cannot be empty", "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                    else
                    {
                        if (taskExists(string.Format(@"{0}\{1}", taskfilepath, textBoxTaskName.Text.Trim())) && !isEditMode)
                        {
                            MessageBox.Show("Connection with the same name already exists. Create a connection with an unique name", "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            return;
                        }
                        else
                        {
                            DataTable scheduleTable = new DataTable("TaskProperties");
                            scheduleTable.Columns.Add("TaskType");
                            //DestinationProperties
                            scheduleTable.Columns.Add("DestinationUrl");
                            scheduleTable.Columns.Add("DestSpAuthenticationType");
                            scheduleTable.Columns.Add("DestWndUserName");
                            scheduleTable.Columns.Add("FedAuthUrl");
                            scheduleTable.Columns.Add("WndCredType");
                            //DBProperties
                            scheduleTable.Columns.Add("DataSourceProvider");
                            scheduleTable.Columns.Add("OdbcDriver");
                            scheduleTable.Columns.Add("DataSource");                    
                            scheduleTable.Columns.Add("DbAuthType");
                            scheduleTable.Columns.Add("DbUserName");
                            scheduleTable.Columns.Add("DataBaseName");
                            scheduleTable.Columns.Add("TableName");

                            scheduleTable.Columns.Add("SrcSPUrl");
                            scheduleTable.Columns.Add("SrcSpAuthType");
                            scheduleTable.Columns.Add("SrcWndUserName");
                            scheduleTable.Columns.Add("SrcFedAuthUrl");
                            scheduleTable.Columns.Add("SrcWndCredType");

                            scheduleTable.Columns.Add("DestList");
                            scheduleTable.Columns.Add("ListCreated");
                            scheduleTable.Columns.Add("ListTemplateType");
                            scheduleTable.Columns.Add("SrcList");
                            scheduleTable.Columns.Add("QueryType");
                            scheduleTable.Columns.Add("SelectStatement");
                            scheduleTable.Columns.Add("OverWriteConditions");
                            scheduleTable.Columns.Add("AutoSync");
                            scheduleTable.Columns.Add("RdbDestination");
                            scheduleTable.Columns.Add("RdbPublish");
                            scheduleTable.Columns.Add("PublishUrl");
                            scheduleTable.Columns.Add("PublishListName");
                            scheduleTable.Columns.Add("PublishFileName");
                            scheduleTable.Columns.Add("PublishFileFormat");
                            scheduleTable.Columns.Add("PublishWndCredType");
                            scheduleTable.Columns.Add("PublishOverwriteConditions");
                            scheduleTable.Columns.Add("PublishAuthType");
                            scheduleTable.Columns.Add("PublishUsername");
                            scheduleTable.Columns.Add("ExportChecked");
                            scheduleTable.Columns.Add("ExportPath");
                            scheduleTable.Columns.Add("CompleteAction");
                            scheduleTable.Columns.Add("AdName");
                            scheduleTable.Columns.Add("AdUserName");
                            scheduleTable.Columns.Add("ItemFilterSettings");
                            scheduleTable.Columns.Add("FolderFilterSettings");
                            scheduleTable.Columns.Add("SelectedFolderOption");
                            scheduleTable.Columns.Add("MailItemSettings");
                            scheduleTable.Columns.Add("MultipleList");
                            scheduleTable.Columns.Add("TemplateName");
                            scheduleTable.Columns.Add("Description");
                            DataRow scheduleRow = scheduleTable.NewRow();

                            scheduleRow["TaskType"] = "dbtosplibrary";
                            scheduleRow["AdName"] = string.Empty;
                            scheduleRow["AdUserName"] = string.Empty;
                            scheduleRow["RdbDestination"] = true;
                            scheduleRow["RdbPublish"] = false;
                            scheduleRow["AutoSync"] = checkBoxAutoSync.Checked;
                            scheduleRow["TableName"] = string.Empty;
                            scheduleRow["ExportChecked"] = false;
                            scheduleRow["ItemFilterSettings"] = string.Empty;
                            scheduleRow["FolderFilterSettings"] = string.Empty;
                            scheduleRow["SelectedFolderOption"] = string.Empty;
                            scheduleRow["MailItemSettings"] = string.Empty;
                            scheduleRow["MultipleList"] = false;
                            scheduleRow["TemplateName"] = string.Empty;
                            scheduleRow["Description"] = textBoxDescription.Text.Trim();

                            if (textBoxCompleteAction.Text.Trim() == string.Empty)
                            {
                                scheduleRow["CompleteAction"] = string.Empty;
                            }

                            try
                            {
                                if (System.IO.File.Exists(textBoxCompleteAction.Text.Trim()))
                                {
                                    scheduleRow["CompleteAction"] = textBoxCompleteAction.Text.Trim();

                                }
                                else
                                {

                                    scheduleRow["CompleteAction"] = string.Empty;
                                }
                            }
                            catch (Exception ex)
                            {

                                LogHelper.log.WriteToLog("DbToSPLibrary", "CompleteAction", ex.Message);
                            }

                            scheduleRow["ExportPath"] = string.Empty;
                            scheduleRow["PublishUrl"] = string.Empty;
                            scheduleRow["PublishListName"] = string.Empty;
                            scheduleRow["PublishFileName"] = string.Empty;
                            scheduleRow["PublishFileFormat"] = string.Empty;
                            scheduleRow["PublishOverwriteConditions"] = string.Empty;
                            scheduleRow["PublishAuthType"] = string.Empty;
                            scheduleRow["PublishUsername"] = string.Empty;
                            scheduleRow["PublishWndCredType"] = string.Empty;


                            //Destination Storage

                            scheduleRow["DestinationUrl"] = textBoxSiteUrl.Text.Trim();
                            if (comboBoxAuthentication.SelectedIndex == 0)
                            {
                                scheduleRow["DestSpAuthenticationType"] = "WindowsAuthentication";
                                scheduleRow["DestWndUserName"] = cmbSharePointUserName.Text.Trim();
                                if (textBoxSitePassword.Text.ToLower() == "storedcredentials")
                                {
                                    scheduleRow["WndCredType"] = "Default";
                                }
                                else
                                {
                                    scheduleRow["WndCredType"] = "Entered";
                                    ProfileManager profileManager = new ProfileManager();
                                    String[] profileList = profileManager.GetProfiles();
                                }
                                scheduleRow["FedAuthUrl"] = string.Empty;
                                textBoxSummarySiteUser.Text = cmbSharePointUserName.Text.Trim();
                            }
                            if (comboBoxAuthentication.SelectedIndex == 1)
                            {
                                scheduleRow["DestSpAuthenticationType"] = "FormsAuthentication";
                                scheduleRow["DestWndUserName"] = cmbSharePointUserName.Text.Trim();
                                if (textBoxSitePassword.Text.ToLower() == "storedcredentials")
                                {
                                    scheduleRow["WndCredType"] = "Default";
                                }
                                else
                                {
                                    scheduleRow["WndCredType"] = "Entered";
                                    ProfileManager profileManager = new ProfileManager();
                                    String[] profileList = profileManager.GetProfiles();
                                }
                                scheduleRow["FedAuthUrl"] = string.Empty;
                                textBoxSummarySiteUser.Text = cmbSharePointUserName.Text.Trim();
                            }
                            if (comboBoxAuthentication.SelectedIndex == 2)
                            {


                                scheduleRow["DestSpAuthenticationType"] = "CloudAuthentication";
                                scheduleRow["DestWndUserName"] = cmbSharePointUserName.Text.Trim();
                                if (textBoxSitePassword.Text.ToLower() == "storedcredentials")
                                {
                                    scheduleRow["WndCredType"] = "Default";
                                }
                                else
                                {
                                    scheduleRow["WndCredType"] = "Entered";
                                    ProfileManager profileManager = new ProfileManager();
                                    String[] profileList = profileManager.GetProfiles();
                                }
                                scheduleRow["FedAuthUrl"] = string.Empty;
                                textBoxSummarySiteUser.Text = cmbSharePointUserName.Text.Trim();
                            }
                            if (comboBoxAuthentication.SelectedIndex == 3)
                            {
                                scheduleRow["DestSpAuthenticationType"] = "FederatedAuthentication";
                                scheduleRow["DestWndUserName"] = string.Empty;
                                scheduleRow["FedAuthUrl"] = textBoxSiteUrl.Text.Trim();
                                textBoxSummarySiteUser.Text = "Use Federated Authentication";
                                scheduleRow["WndCredType"] = string.Empty;
                            }

                            //DataBaseProperties
                            scheduleRow["DataSourceProvider"] = comboBoxDatabaseType.SelectedIndex;
                            scheduleRow["DataSource"] = comboBoxServer.Text.Trim();
                            if (comboBoxDatabaseType.SelectedIndex == 4)
                            {
                                 scheduleRow["OdbcDriver"] = comboBoxOdbcDriver.SelectedItem;
                            }
                            else
                            {
                                scheduleRow["OdbcDriver"] = string.Empty;
                            }
                            

                            //DatabaseUsername Used for Windows Authentication
                            if (radioButtonWindowsAuthentication.Checked)
                            {
                                scheduleRow["DbAuthType"] = "WindowsAuthentication";
                                scheduleRow["DbUserName"] = System.Environment.UserDomainName + "\\" + System.Environment.UserName;
                                textBoxSummarySourceUser.Text = System.Environment.UserDomainName + "\\" + System.Environment.UserName;
                            }
                            else
                            {
                                if (radioButtonSqlAuthentication.Checked)
                                {
                                    //DatabaseUserName Used for Sql Authentication
                                    scheduleRow["DbAuthType"] = "SqlAuthentication";
                                    scheduleRow["DbUserName"] = cmbDatabaseUserName.Text.Trim();
                                    textBoxSummarySourceUser.Text = cmbDatabaseUserName.Text.Trim();
                                }
                            }
                           

                            scheduleRow["DataBaseName"] = comboBoxDatabase.Text.Trim();
                            if (comboBoxDatabaseType.SelectedIndex == 2 || comboBoxDatabaseType.SelectedIndex == 3)
                            {
                                scheduleRow["DataBaseName"] = string.Empty;
                            }
                            if (comboBoxDatabase.Text.Trim() == "")
                            {
                                scheduleRow["DataBaseName"] = string.Empty;
                            }
                            scheduleRow["SrcSPUrl"] = string.Empty;
                            scheduleRow["SrcSpAuthType"] = string.Empty;

                            scheduleRow["SrcWndUserName"] = string.Empty;
                            scheduleRow["SrcList"] = string.Empty;
                            scheduleRow["SrcWndCredType"] = string.Empty;
                            scheduleRow["DestList"] = comboBoxLibrary.Text.Trim();
                            scheduleRow["ListCreated"] = "false";
                            scheduleRow["ListTemplateType"] = string.Empty;
                            if (radioButtonManualQuery.Checked == true)
                            {
                                scheduleRow["QueryType"] = "Manual";
                                scheduleRow["SelectStatement"] = textBoxQuery.Text.Trim();
                            }
                            if (radioButtonQueryBuilder.Checked == true)
                            {
                                scheduleRow["QueryType"] = "QueryBuilder";
                                scheduleRow["SelectStatement"] = txtBuiltQuery.Text.Trim();
                            }

                            scheduleRow["OverWriteConditions"] = "Update the existing list item";

                            ColumnMappingList recordMapping = new ColumnMappingList();
                            for (int i = 0; i <= gridColumnMapping.Rows.Count - 1; i++)
                            {
                                ColumnMapping mappingRow = new ColumnMapping();
                                try
                                {
                                    string dbFirstcolumn = string.Empty;
                                    string spSecondcolumn = string.Empty;
                                    string refcolumn = string.Empty;

                                    DataGridViewComboBoxCell sourceColdbFirstcolumnComboBox = gridColumnMapping.Rows[i].Cells[0] as DataGridViewComboBoxCell;
                                    DataGridViewComboBoxCell destColumnspSecondcolumnComboBox = gridColumnMapping.Rows[i].Cells[1] as DataGridViewComboBoxCell;
                                    DataGridViewCheckBoxCell refColumnrefcolumnComboBox = gridColumnMapping.Rows[i].Cells[2] as DataGridViewCheckBoxCell;


                                    if (sourceColdbFirstcolumnComboBox.Value != null && destColumnspSecondcolumnComboBox.Value != null)
                                    {
                                        dbFirstcolumn = sourceColdbFirstcolumnComboBox.Value.ToString();
                                        spSecondcolumn = destColumnspSecondcolumnComboBox.Value.ToString();
                                        if (refColumnrefcolumnComboBox.Value != null)
                                        {
                                            refcolumn = refColumnrefcolumnComboBox.Value.ToString();
                                        }
                                        else
                                        {
                                            refcolumn = "false";
                                        }
                                    }
                                    else
                                    {
                                        dbFirstcolumn = null;
                                        spSecondcolumn = null;
                                        refcolumn = null;
                                    }

                                    if (dbFirstcolumn != null && spSecondcolumn != null)
                                    {
                                        mappingRow.listColumn = dbFirstcolumn;
                                        mappingRow.dbColumn = spSecondcolumn;
                                        mappingRow.refColumn = refcolumn;
                                        recordMapping.mappingDetails.Add(mappingRow);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    LogHelper.log.WriteToLog("TaskSchedule", "Schedule_Save()", ex.Message);
                                    MessageBox.Show("Column mapping in row " + (i + 1) + " could not be saved: " + ex.Message, "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                }
                            }

                            for (int i = 0; i <= gridMetadata.Rows.Count - 1; i++)
                            {
                                try
                                {
                                    DataGridViewTextBoxCell newColumnCell = gridMetadata.Rows[i].Cells[0] as DataGridViewTextBoxCell;
                                    DataGridViewComboBoxCell newColumnTypeCell = gridMetadata.Rows[i].Cells[1] as DataGridViewComboBoxCell;
                                    DataGridViewComboBoxCell newColumnSourceCell = gridMetadata.Rows[i].Cells[2] as DataGridViewComboBoxCell;
                                    if (newColumnCell.Value != null && newColumnSourceCell.Value != null)
                                    {
                                        ColumnMapping mappingRow = new ColumnMapping();
                                        mappingRow.listColumn = string.Format(@"{0} ({1})", newColumnCell.Value.ToString(), GetColumnType(newColumnTypeCell.Value.ToString()));
                                        mappingRow.dbColumn = newColumnSourceCell.Value.ToString();
                                        mappingRow.refColumn = "false";
                                        recordMapping.mappingDetails.Add(mappingRow);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    LogHelper.log.WriteToLog("TaskSchedule", "Schedule_Save()", ex.Message);
                                    MessageBox.Show("New column in row " + (i + 1) + " could not be saved: " + ex.Message, "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                }
                            }

                            System.IO.Directory.CreateDirectory(string.Format(@"{0}\{1}", taskfilepath, textBoxTaskName.Text.Trim()));
                            XmlSerializer xmlSerializer = new XmlSerializer(typeof(ColumnMappingList));
                            System.IO.StreamWriter mappingsWriter = new System.IO.StreamWriter(taskfilepath + "\\" + textBoxTaskName.Text.Trim() + "\\Mappings.xml");
                            xmlSerializer.Serialize(mappingsWriter, recordMapping);
                            mappingsWriter.Close();

                            if (joinPreviewDetails.Count > 0)
                            {
                                try
                                {
                                    System.IO.Directory.CreateDirectory(string.Format(@"{0}\{1}", taskfilepath, textBoxTaskName.Text.Trim()));

                                    XmlSerializer xmlSerializer1 = new XmlSerializer(typeof(JoinMappingList));
                                    System.IO.StreamWriter mappingJoinsWriter = new System.IO.StreamWriter(taskfilepath + "\\" + textBoxTaskName.Text.Trim() + "\\JoinMappings.xml");

                                    JoinMappingList joinMapping = new JoinMappingList();
                                    foreach (JoinMapping joinDetails in joinPreviewDetails)
                                    {
                                        try
                                        {
                                            joinMapping.mappingDetails.Add(joinDetails);
                                        }
                                        catch (Exception ex)
                                        {
                                            LogHelper.log.WriteToLog("DbToSPLibrary", "WriteJoinMappings", ex.Message);
                                        }

                                    }
                                    xmlSerializer1.Serialize(mappingJoinsWriter, joinMapping);
                                    mappingJoinsWriter.Close();

                                    DataTable joinPropertyTable = new DataTable("JoinMappings");
                                    joinPropertyTable.Columns.Add("WhereQuery");
                                    joinPropertyTable.Columns.Add("ColumnConditions");
                                    joinPropertyTable.Columns.Add("SelectedTables");
                                    joinPropertyTable.Columns.Add("SelectedColumns");
                                    joinPropertyTable.Columns.Add("FinalQuery");

                                    DataRow joinRow = joinPropertyTable.NewRow();
                                    joinRow["WhereQuery"] = WhereQuery;

                                    if (columnconditionlist.Count > 0)
                                    {
                                        foreach (String columncond in columnconditionlist)
                                        {
                                            try
                                            {
                                                if (columncond != "")
                                                {
                                                    joinRow["ColumnConditions"] += (columncond + "|");
                                                }
                                            }
                                            catch (Exception ex)
                                            {
                                                LogHelper.log.WriteToLog("DbToSPLibrary", "WriteJoinMappings", ex.Message);
                                            }
                                        }
                                        joinRow["ColumnConditions"] = joinRow["ColumnConditions"].ToString().TrimEnd('|');
                                    }

                                    if (tables.Count > 0)
                                    {
                                        foreach (String tablename in tables)
                                        {
                                            try
                                            {
                                                joinRow["SelectedTables"] += (tablename + ",");
                                            }
                                            catch (Exception ex)
                                            {
                                                LogHelper.log.WriteToLog("DbToSPLibrary", "WriteJoinMappings", ex.Message);
                                            }
                                        }
                                        joinRow["SelectedTables"] = joinRow["SelectedTables"].ToString().TrimEnd(',');
                                    }

                                    if (selectedcolumns.Count > 0)
                                    {
                                        foreach (String columnname in selectedcolumns)
                                        {
                                            try
                                            {
                                                joinRow["SelectedColumns"] += (columnname + ",");
                                            }
                                            catch (Exception ex)
                                            {
                                                LogHelper.log.WriteToLog("DbToSPLibrary", "WriteJoinMappings", ex.Message);
                                            }
                                        }
                                        joinRow["SelectedColumns"] = joinRow["SelectedColumns"].ToString().TrimEnd(',');
                                    }
                                    else
                                    {
                                        joinRow["SelectedColumns"] = string.Empty;
                                    }

                                    joinRow["FinalQuery"] = FinalQuery;
                                    joinPropertyTable.Rows.Add(joinRow);
                                    joinPropertyTable.WriteXml(taskfilepath + "\\" + textBoxTaskName.Text.Trim() + "\\JoinProperties.xml");

                                }
                                catch(Exception ex)
                                {
                                    LogHelper.log.WriteToLog("DbToSPLibrary", "WriteJoinMappings", ex.Message);
                                }
                            }

                            ScheduleTaskSettings scheduleSettings = CreateScheduleSettings(textBoxTaskName.Text.Trim(), scheduleTaskCredentials.taskUser, scheduleTaskCredentials.taskPass);

                            scheduleTable.Rows.Add(scheduleRow);

                            if (!System.IO.Directory.Exists(string.Format(@"{0}\{1}", taskfilepath, textBoxTaskName.Text.Trim())))
                            {
                                System.IO.Directory.CreateDirectory(string.Format(@"{0}\{1}", taskfilepath, textBoxTaskName.Text.Trim()));
                            }

                            scheduleTable.WriteXml(taskfilepath + "\\" + textBoxTaskName.Text.Trim() + "\\" + textBoxTaskName.Text.Trim() + ".xml");

                            SaveScheduleXml(scheduleSettings);

                            LogHelper.log.WriteToLog("TaskSchedule", "TaskScheduler()", "Task " + textBoxTaskName.Text + " is scheduled");
                            DialogResult = System.Windows.Forms.DialogResult.OK;
                            Close();
                        }
                    }
                }
                else if (scheduleTaskCredentials.DialogResult == System.Windows.Forms.DialogResult.Cancel)
                {
                    scheduleTaskCredentials.Close();
                }
            }
            catch (Exception ex)
            {
                LogHelper.log.WriteToLog("TaskSchedule", "TaskScheduler()", ex.Message);
                MessageBox.Show(ex.Message, "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }


        }

        private void SaveScheduleXml(ScheduleTaskSettings objSettings)
        {
            try
            {
                string taskfilepath = string.Empty;

                var appdataFolder = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");

                if (!System.IO.Directory.Exists(appdataFolder))
                {
                    System.IO.Directory.CreateDirectory(appdataFolder);
                }

                var appdataSettingsFile = string.Format(@"{0}\settings.xml", appdataFolder);

                if (!System.IO.File.Exists(appdataSettingsFile))
                {
                    taskfilepath = string.Format(@"{0}\{1}\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings");


                }
                else
                {
                    XDocument doc = XDocument.Load(appdataSettingsFile);
                    IEnumerable<XElement> elements = doc.Descendants("AppdataFolder");

                    foreach (XElement element in elements)
                    {
                        try
                        {
                            taskfilepath = string.Format(@"{0}\{1}", element.Element("Location").Value, "TaskSettings");


                        }
                        catch (Exception ex)
                        {
                            LogHelper.log.WriteToLog("DbToSPLibrary", "AppDataFolderRead", ex.Message);
                        }

                    }


                }


                DataTable scheduleTable = new DataTable("ScheduleProperties");
                scheduleTable.Columns.Add("TaskName");
                scheduleTable.Columns.Add("EnableDefaultScheduleParameter");
                scheduleTable.Columns.Add("ScheduleTaskDescription");
                scheduleTable.Columns.Add("StopTaskIfStillRunning");
                scheduleTable.Columns.Add("RepeatedDuration");
                scheduleTable.Columns.Add("RepeatedCount");
                scheduleTable.Columns.Add("IsRepeated");
                scheduleTable.Columns.Add("HasEndDate");
                scheduleTable.Columns.Add("StartDate");
                scheduleTable.Columns.Add("IdleInterval");
                scheduleTable.Columns.Add("WeeksInterval");
                scheduleTable.Columns.Add("StartTime");
                scheduleTable.Columns.Add("DaysInterval");
                scheduleTable.Columns.Add("DayOfMonth");
                scheduleTable.Columns.Add("UserName");
                scheduleTable.Columns.Add("EnableSchedule");
                scheduleTable.Columns.Add("ScheduleTaskType");
                scheduleTable.Columns.Add("ScheduleParameter");
                scheduleTable.Columns.Add("ScheduleRunType");
                scheduleTable.Columns.Add("SelectedWeekDays");
                scheduleTable.Columns.Add("WeekDays");
                scheduleTable.Columns.Add("WeekPart");
                scheduleTable.Columns.Add("SelectedMonths");
                scheduleTable.Columns.Add("OptDayChecked");
                scheduleTable.Columns.Add("ScheduleType");

                DataRow scheduleRow = scheduleTable.NewRow();

                scheduleRow["TaskName"] = objSettings.ScheduleTaskName;
                scheduleRow["EnableDefaultScheduleParameter"] = ScheduleTaskSettings.EnableDefaultScheduleParameter;
                scheduleRow["ScheduleTaskDescription"] = objSettings.ScheduleTaskDescription;
                scheduleRow["StopTaskIfStillRunning"] = objSettings.StopTaskIfStillRunning;
                scheduleRow["RepeatedDuration"] = objSettings.RepeatedDuration;
                scheduleRow["RepeatedCount"] = objSettings.RepeatedCount;
                scheduleRow["IsRepeated"] = objSettings.IsRepeated.ToString();
                scheduleRow["HasEndDate"] = objSettings.HasEndDate.ToString();
                scheduleRow["StartDate"] = objSettings.StartDate;
                scheduleRow["IdleInterval"] = objSettings.IdleInterval.ToString();
                scheduleRow["WeeksInterval"] = objSettings.WeeksInterval;
                scheduleRow["StartTime"] = objSettings.StartTime;
                scheduleRow["DaysInterval"] = objSettings.DaysInterval.ToString();
                scheduleRow["DayOfMonth"] = objSettings.DayOfMonth;
                scheduleRow["UserName"] = objSettings.UserName;
                scheduleRow["EnableSchedule"] = objSettings.EnableSchedule.ToString();
                scheduleRow["ScheduleTaskType"] = objSettings.ScheduleTaskType.ToString();
                scheduleRow["ScheduleParameter"] = objSettings.ScheduleParameter;
                scheduleRow["ScheduleRunType"] = objSettings.ScheduleRunType;
                scheduleRow["SelectedWeekDays"] = objSettings.SelectedWeekDays;
                scheduleRow["WeekDays"] = objSettings.WeekDays;
                scheduleRow["WeekPart"] = objSettings.WeekPart;
                scheduleRow["SelectedMonths"] = objSettings.SelectedMonths;
                scheduleRow["OptDayChecked"] = radioButtonMonthlyDay.Checked;
                scheduleRow["ScheduleType"] = comboBoxScheduleType.Text;

                scheduleTable.Rows.Add(scheduleRow);

                scheduleTable.WriteXml(taskfilepath + "\\" + textBoxTaskName.Text.Trim() + "\\ScheduleDetails.xml");

            }
            catch (Exception ex)
            {

                LogHelper.log.WriteToLog("DbToSPLibrary", "ScheduleSettingsXml", ex.Message);

            }
        }

        private string GetSharePointColumnObj(string columnFromList)
        {

            switch (columnFromList.ToLower())
            {
                case "single line of text":
                    return "Text";

                case "multiple line of text":
                    return "Note";

                case "date and time":
                    return "DateTime";

                case "number":
                    return "Number";

                case "yes/no":
                    return "Boolean";

                case "person or group":
                    return "User";

                default:
                    return "Text";
            }

        }

        public bool taskExists(string filePath)
        {
            if (System.IO.Directory.Exists(filePath))
            {
                return true;
            }
            else
            {
                return false;
            }

        }


        private ScheduleTaskSettings CreateScheduleSettings(string taskName, string susername, string spassword)
        {
            ScheduleTaskSettings ScheduleSettings = new ScheduleTaskSettings();

            try
            {
                string wdays = null;

                ScheduleTaskSettings.SetScheduleTaskSettings(Application.StartupPath + "\\EDCTaskRunner.exe");
                ScheduleTaskSettings.SetScheduleTaskSettings("EDCSCHEDULEMGR.JobScheduler", "EDCScheduleMgrLIB_1286");

                //Schedule Properties

                ScheduleSettings.ScheduleTaskName = taskName;
                ScheduleSettings.UserName = susername;
                ScheduleSettings.Password = spassword;

                ScheduleSettings.EnableSchedule = true;
                switch (comboBoxScheduleType.Text)
                {

                    case "Daily":
                        ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Daily;
                        ScheduleSettings.DaysInterval = int.Parse(numericUpDownDailyInterval.Value.ToString());

                        break;

                    case "Weekly":
                        ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Weekly;
                        ScheduleSettings.WeeksInterval = int.Parse(numericUpDownWeeklyInterval.Value.ToString());
                        wdays = string.Empty;

                        wdays = checkBoxSunday.Checked ? "Sunday" : "";
                        wdays += checkBoxMonday.Checked ? (wdays != string.Empty ? " | " : "") + "Monday" : "";
                        wdays += checkBoxTuesday.Checked ? (wdays != string.Empty ? " | " : "") + "Tuesday" : "";
                        wdays += checkBoxWednesday.Checked ? (wdays != string.Empty ? " | " : "") + "Wednesday" : "";
                        wdays += checkBoxThursday.Checked ? (wdays != string.Empty ? " | " : "") + "Thursday" : "";
                        wdays += checkBoxFriday.Checked ? (wdays != string.Empty ? " | " : "") + "Friday" : "";
                        wdays += checkBoxSaturday.Checked ? (wdays != string.Empty ? " | " : "") + "Saturday" : "";
                        ScheduleSettings.SelectedWeekDays = wdays.ToUpper();

                        break;

                    case "Monthly":
                        if (radioButtonMonthlyDay.Checked)
                        {
                            ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Monthly;
                            ScheduleSettings.DayOfMonth = int.Parse(numericUpDownMonthlyDay.Value.ToString());
                        }
                        else
                        {
                            ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.MonthlyDayOfWeek;
                            ScheduleSettings.WeekPart = (ScheduleTaskWeekPart)comboBoxMonthlyWeek.SelectedIndex;

                            ScheduleSettings.WeekDays = (ScheduleTaskWeekDays)comboBoxMonthlyWeekday.SelectedIndex;
                        }
                        ScheduleSettings.SelectedMonths = selectedMonths;

                        break;

                    case "Once":
                        ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Once;
                        ScheduleSettings.StartDate = dateTimePickerOnce.Value.ToString();
                        ScheduleSettings.StartTime = dateTimePickerStartTime.Value.ToString("HH:mm");

                        break;

                    case "At System startup":
                        ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.AtSystemStartup;
                        break;

                    case "At Logon":
                        ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.AtLogon;
                        break;

                    case "When idle":
                        ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.WhenIdle;
                        ScheduleSettings.IdleInterval = int.Parse(numIdleMinutes.Value.ToString());

                        break;
                }
                switch (comboBoxScheduleType.SelectedIndex)
                {
                    case 0:
                    case 1:
                    case 2:
                        ScheduleSettings.StartTime = dateTimePickerStartTime.Value.ToString("HH:mm");
                        break;

                    case 3:
                        ScheduleSettings.StartTime = dateTimePickerStartTime.Value.ToString("HH:mm");
                        break;
                }
                if (isEditMode)
                {
                    ScheduleTaskSettings.DeleteScheduleTask(ScheduleSettings.ScheduleTaskName);
                }

                ScheduleSettings.SaveScheduleSettings();

            }
            catch (Exception ex)
            {

                LogHelper.log.WriteToLog("ScheduleCreation", "CreateSchedule", ex.Message);
                throw;
            }

            return ScheduleSettings;
        }
        #endregion

        #endregion

    }
}
