using System;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using System.Xml.Linq;
using System.Xml.Serialization;
using System.IO;
using System.Linq;
using System.DirectoryServices;
using System.Management.Automation;
using System.Management.Automation.Runspaces;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Schedule;
using Microsoft.VisualBasic;



namespace ExternalConnector
{
        public partial class SPToDataSource : System.Windows.Forms.Form
        {
            private void TaskScheduler()
            {
                try
                {
                    ScheduleTaskCredentials task = new ScheduleTaskCredentials();
                    task.StartPosition = FormStartPosition.CenterScreen;
                    if (!runNowTask) task.ShowDialog(); else task.DialogResult = DialogResult.OK;

                    if (task.DialogResult == DialogResult.OK)
                    {

                        string tsPath = string.Empty;
                        string appDataPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                        if (!Directory.Exists(appDataPath))
                        {
                            //create the directory
                            Directory.CreateDirectory(appDataPath);
                        }

                        string configPath = string.Format(@"{0}\settings.xml", appDataPath);

                        if (!System.IO.File.Exists(configPath))
                        {
                            tsPath = string.Format(@"{0}\{1}\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", TaskFolder);
                        }
                        else
                        {
                            XDocument appXML = XDocument.Load(configPath);

                            var folders = from appfolder in appXML.Descendants("AppdataFolder")
                                          select appfolder;

                            foreach (var folder in folders)
                            {
                                try
                                {
                                    tsPath = string.Format(@"{0}\{1}", folder.Element("Location").Value, TaskFolder);
                                }
                                catch (Exception ex)
                                {
                                    ExceptionLogger.GetExceptionLogger().WriteToLog("SPToDataSource", "AppDataFolderRead", ex.Message);
                                }
                            }
                        }

                        if (!Directory.Exists(tsPath))
                            Directory.CreateDirectory(tsPath);

                        if (txt_ConnName_Task.Text.Trim() == String.Empty)
                        {
                            MessageBox.Show("Connection name cannot be empty", "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                        else
                        {
                            if (taskExists(string.Format(@"{0}\{1}", tsPath, txt_ConnName_Task.Text.Trim())) && !isEditMode)
                            {
                                MessageBox.Show("Connection with the same name already exists. Create a connection with an unique name", "Create Connection",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            }
                            else
                            {
                                DataTable taskTable = new System.Data.DataTable("TaskProperties");

                                taskTable.Columns.Add("TaskType");
                                taskTable.Columns.Add("DestinationUrl");
                                taskTable.Columns.Add("DestSpAuthenticationType");
                                taskTable.Columns.Add("DestWndUserName");
                                taskTable.Columns.Add("FedAuthUrl");
                                taskTable.Columns.Add("WndCredType");
                                taskTable.Columns.Add("DataSourceProvider");
                                taskTable.Columns.Add("OdbcDriver");
                                taskTable.Columns.Add("DataSource");
                                taskTable.Columns.Add("DbAuthType");
                                taskTable.Columns.Add("DbUserName");
                                taskTable.Columns.Add("DataBaseName");
                                taskTable.Columns.Add("TableName");
                                taskTable.Columns.Add("SrcSPUrl");
                                taskTable.Columns.Add("SrcSpAuthType");
                                taskTable.Columns.Add("SrcWndUserName");
                                taskTable.Columns.Add("SrcFedAuthUrl");
                                taskTable.Columns.Add("SrcWndCredType");
                                taskTable.Columns.Add("DestList");
                                taskTable.Columns.Add("ListCreated");
                                taskTable.Columns.Add("ListTemplateType");
                                taskTable.Columns.Add("SrcList");
                                taskTable.Columns.Add("QueryType");
                                taskTable.Columns.Add("SelectStatement");
                                taskTable.Columns.Add("OverWriteConditions");
                                taskTable.Columns.Add("AutoSync");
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
                                taskTable.Columns.Add("ExportChecked");
                                taskTable.Columns.Add("ExportPath");
                                taskTable.Columns.Add("CompleteAction");
                                taskTable.Columns.Add("AdName");
                                taskTable.Columns.Add("AdUserName");
                                taskTable.Columns.Add("PerformAdd");
                                taskTable.Columns.Add("PerformUpdate");
                                taskTable.Columns.Add("PerformDelete");
                                taskTable.Columns.Add("ItemFilterSettings");
                                taskTable.Columns.Add("FolderFilterSettings");
                                taskTable.Columns.Add("SelectedFolderOption");
                                taskTable.Columns.Add("MailItemSettings");
                                taskTable.Columns.Add("MultipleList");
                                taskTable.Columns.Add("TemplateName");
                                taskTable.Columns.Add("Description");

                                DataRow taskRow = taskTable.NewRow();
                                taskRow["PerformAdd"] = chkAdd_RunNow.Checked;
                                taskRow["PerformUpdate"] = chkUpdate_Runnow.Checked;
                                taskRow["PerformDelete"] = chkDel_Runnow.Checked;
                                taskRow["TaskType"] = "sptodb";
                                taskRow["RdbDestination"] = "true";
                                taskRow["AdName"] = String.Empty;
                                taskRow["AdUserName"] = String.Empty;
                                taskRow["RdbPublish"] = String.Empty;
                                taskRow["AutoSync"] = String.Empty;
                                taskRow["ExportChecked"] = false;
                                taskRow["PublishUrl"] = String.Empty;
                                taskRow["PublishWndCredType"] = String.Empty;
                                taskRow["PublishListName"] = String.Empty;
                                taskRow["PublishFileName"] = String.Empty;
                                taskRow["PublishFileFormat"] = String.Empty;
                                taskRow["PublishOverwriteConditions"] = String.Empty;
                                taskRow["PublishAuthType"] = String.Empty;
                                taskRow["PublishUsername"] = String.Empty;
                                taskRow["AutoSync"] = false;
                                taskRow["CompleteAction"] = String.Empty;
                                taskRow["ListCreated"] = String.Empty;
                                taskRow["ListTemplateType"] = String.Empty;
                                taskRow["DestinationUrl"] = txt_URL_Task.Text.Trim();
                                taskRow["QueryType"] = String.Empty;
                                taskRow["ItemFilterSettings"] = String.Empty;
                                taskRow["FolderFilterSettings"] = String.Empty;
                                taskRow["ExportPath"] = txtServerCon_Task.Text.Trim();
                                taskRow["SelectedFolderOption"] = String.Empty;
                                taskRow["MailItemSettings"] = String.Empty;
                                taskRow["MultipleList"] = false;
                                taskRow["TemplateName"] = String.Empty;
                                taskRow["Description"] = txtDescription.Text.Trim();
                                taskRow["DestinationUrl"] = txt_URL_Task.Text.Trim();

                                if (cmbSPAuthType.SelectedIndex == 0)
                                {
                                    if (txtCredentials.Text.ToLower() == "storedcredentials")
                                    {
                                        taskRow["WndCredType"] = "Default";
                                    }
                                    else
                                    {
                                        taskRow["WndCredType"] = "Entered";
                                        ProfileManager pm = new ProfileManager();
                                        string[] profiles = pm.GetProfiles();

                                        if (!pm.IsProfileExists(txt_UName_Task.Text.Trim()))
                                        {

                                            try
                                            {
                                                pm.AddProfile(txt_UName_Task.Text.Trim(), txtCredentials.Text.Trim());
                                            }
                                            catch (Exception ex)
                                            {
                                                ExceptionLogger.GetExceptionLogger().WriteToLog("SPToDataSource", "RunNowTaskCreate()", ex.Message);
                                            }
                                        }
                                    }

                                    taskRow["DestSpAuthenticationType"] = "WindowsAuthentication";
                                    taskRow["DestWndUserName"] = txt_UName_Task.Text.Trim();
                                    taskRow["FedAuthUrl"] = String.Empty;
                                    txt_UName2_Task.Text = txt_UName_Task.Text.Trim();

                                }
                                if (cmbSPAuthType.SelectedIndex == 1)
                                {
                                    if (txtCredentials.Text.ToLower() == "storedcredentials")
                                    {
                                        taskRow["WndCredType"] = "Default";
                                    }
                                    else
                                    {
                                        taskRow["WndCredType"] = "Entered";
                                        ProfileManager pm = new ProfileManager();
                                        string[] profiles = pm.GetProfiles();

                                        if (!pm.IsProfileExists(txt_UName_Task.Text.Trim()))
                                        {

                                            try
                                            {
                                                pm.AddProfile(txt_UName_Task.Text.Trim(), txtCredentials.Text.Trim());
                                            }
                                            catch (Exception ex)
                                            {
                                                ExceptionLogger.GetExceptionLogger().WriteToLog("SPToDataSource", "RunNowTaskCreate()", ex.Message);
                                            }
                                        }
                                    }

                                    taskRow["DestSpAuthenticationType"] = "FormsAuthentication";
                                    taskRow["DestWndUserName"] = txt_UName_Task.Text.Trim();
                                    taskRow["FedAuthUrl"] = String.Empty;
                                    txt_UName2_Task.Text = txt_UName_Task.Text.Trim();

                                }
                                if (cmbSPAuthType.SelectedIndex == 2)
                                {
                                    if (txtCredentials.Text.ToLower() == "storedcredentials")
                                    {
                                        taskRow["WndCredType"] = "Default";
                                    }
                                    else
                                    {
                                        taskRow["WndCredType"] = "Entered";
                                        ProfileManager pm = new ProfileManager();
                                        string[] profiles = pm.GetProfiles();

                                        if (!pm.IsProfileExists(txt_UName_Task.Text.Trim()))
                                        {
                                            try
                                            {
                                                pm.AddProfile(txt_UName_Task.Text.Trim(), txtCredentials.Text.Trim());
                                            }
                                            catch (Exception ex)
                                            {
                                                ExceptionLogger.GetExceptionLogger().WriteToLog("SPToDataSource", "RunNowTaskCreate()", ex.Message);
                                            }
                                        }
                                    }

                                    taskRow["DestSpAuthenticationType"] = "CloudAuthentication";
                                    taskRow["DestWndUserName"] = txt_UName_Task.Text.Trim();
                                    taskRow["FedAuthUrl"] = String.Empty;
                                    txt_UName2_Task.Text = txt_UName_Task.Text.Trim();

                                }
                                if (cmbSPAuthType.SelectedIndex == 3)
                                {
                                    if (txtCredentials.Text.ToLower() == "storedcredentials")
                                    {
                                        taskRow["WndCredType"] = "Default";
                                    }
                                    else
                                    {
                                        taskRow["WndCredType"] = "Entered";
                                        ProfileManager pm = new ProfileManager();
                                        string[] profiles = pm.GetProfiles();

                                        if (!pm.IsProfileExists(txt_UName_Task.Text.Trim()))
                                        {

                                            try
                                            {
                                                pm.AddProfile(txt_UName_Task.Text.Trim(), txtCredentials.Text.Trim());
                                            }
                                            catch (Exception ex)
                                            {
                                                ExceptionLogger.GetExceptionLogger().WriteToLog("SPToDataSource", "RunNowTaskCreate()", ex.Message);
                                            }
                                        }
                                    }

                                    taskRow["DestSpAuthenticationType"] = "FederatedAuthentication";
                                    taskRow["DestWndUserName"] = String.Empty;
                                    taskRow["FedAuthUrl"] = txt_URL_Task.Text.Trim();
                                    txt_UName2_Task.Text = "Use Federated Authentication";
                                }

                                //db connection type
                                taskRow["DataSourceProvider"] = cmbDBType.SelectedIndex;
                                taskRow["DataSource"] = txtServerCon_Task.Text.Trim();


                                if (cmbDBType.SelectedIndex == 4)
                                {
                                    taskRow["OdbcDriver"] = cmbOdbcDriver.SelectedItem;
                                }
                                else
                                {
                                    taskRow["OdbcDriver"] = String.Empty;
                                }

                                if (rdbDBWindowsAuth_Task.Checked)
                                {
                                    taskRow["DbAuthType"] = "WindowsAuthentication";
                                    taskRow["DbUserName"] = Environment.UserDomainName + @"\" + Environment.UserName;
                                    txtName_Task.Text = Environment.UserDomainName + @"\" + Environment.UserName;
                                }
                                else if (rdbDBSQLAuth_Task.Checked)
                                {
                                    taskRow["DbAuthType"] = "SqlAuthentication";
                                    taskRow["DbUserName"] = cmbDBUserName_Task.Text.Trim();
                                    txtName_Task.Text = cmbDBUserName_Task.Text.Trim();
                                }
                                else
                                {
                                    taskRow["DbAuthType"] = String.Empty;
                                    taskRow["DbUserName"] = String.Empty;

                                }

                                taskRow["DataBaseName"] = cmbMultipleDBNames.Text.Trim();
                                taskRow["TableName"] = cmbTableName_Task.Text.Trim();
                                taskRow["SrcSPUrl"] = string.Empty;
                                taskRow["SrcSpAuthType"] = string.Empty;
                                taskRow["SrcWndUserName"] = string.Empty;
                                taskRow["SrcList"] = string.Empty;
                                taskRow["SrcWndCredType"] = string.Empty;

                                if (cmbDBType.SelectedIndex == 2 || cmbDBType.SelectedIndex == 3)
                                {
                                    taskRow["DataBaseName"] = string.Empty;
                                }
                                if (cmbMultipleDBNames.Text == string.Empty)
                                {
                                    taskRow["DataBaseName"] = string.Empty;
                                }

                                taskRow["DestList"] = cmbLists_Task.Text;
                                taskRow["ListCreated"] = "false";
                                taskRow["SelectStatement"] = string.Empty;
                                taskRow["OverWriteConditions"] = "Update the existing list item";

                                ColumnMappingList mappingList = new ColumnMappingList();


                                for (int i = 0; i <= dgView_Tab7_Task.Rows.Count - 1; i++)
                                {
                                    ColumnMapping mappingDetails = new ColumnMapping();
                                    try
                                    {
                                        string lstValue = string.Empty;
                                        string DbValue = string.Empty;
                                        string refColumn = string.Empty;
                                        DataGridViewComboBoxCell Lst = dgView_Tab7_Task.Rows[i].Cells[0] as DataGridViewComboBoxCell;
                                        DataGridViewComboBoxCell Cmb = dgView_Tab7_Task.Rows[i].Cells[1] as DataGridViewComboBoxCell;
                                        DataGridViewCheckBoxCell Chk = dgView_Tab7_Task.Rows[i].Cells[2] as DataGridViewCheckBoxCell;

                                        if (Lst.Value != null && Cmb.Value != null)
                                        {
                                            lstValue = Lst.Value.ToString();
                                            DbValue = Cmb.Value.ToString();

                                            Object objList = Chk.Value;

                                            if (objList != null)
                                            {
                                                refColumn = objList.ToString();

                                            }
                                            else
                                            {
                                                refColumn = "false";
                                            }
                                        }
                                        else
                                        {
                                            lstValue = null;
                                            DbValue = null;
                                            refColumn = null;
                                        }

                                        if (lstValue != null && DbValue != null)
                                        {
                                            mappingDetails.listColumn = lstValue;
                                            mappingDetails.dbColumn = DbValue;
                                            mappingDetails.refColumn = refColumn;

                                            mappingList.mappingDetails.Add(mappingDetails);
                                        }
                                    }
                                    catch (Exception ex)
                                    {

                                        ExceptionLogger.GetExceptionLogger().WriteToLog("TaskSchedule", "Schedule_Save()", ex.Message);
                                    }
                                }


                                Directory.CreateDirectory(string.Format(@"{0}\{1}", tsPath, txt_ConnName_Task.Text.Trim()));
                                XmlSerializer serializer = new XmlSerializer(typeof(ColumnMappingList));
                                TextWriter filestream = new StreamWriter(tsPath + @"\" + txt_ConnName_Task.Text.Trim() + @"\" + "Mappings.xml");
                                serializer.Serialize(filestream, mappingList);
                                filestream.Close();



                                ScheduleTaskSettings ts = runNowTask ? null : SetSchedule(txt_ConnName_Task.Text.Trim(), task.taskUser, task.taskPass);
                                taskTable.Rows.Add(taskRow);
                                if (!Directory.Exists(string.Format(@"{0}\{1}", tsPath, txt_ConnName_Task.Text.Trim())))
                                {
                                    Directory.CreateDirectory(string.Format(@"{0}\{1}", tsPath, txt_ConnName_Task.Text.Trim()));
                                }

                                taskTable.WriteXml(tsPath + @"\" + txt_ConnName_Task.Text.Trim() + @"\" + txt_ConnName_Task.Text.Trim() + @".xml");
                                if (!runNowTask) ScheduleProperties(ts);

                                ExceptionLogger.GetExceptionLogger().WriteToLog("TaskSchedule", "TaskScheduler()", "Task " + txt_ConnName_Task.Text + " is scheduled");
                                if (runNowTask) TransferListToDatabase();
                                this.DialogResult = DialogResult.OK;
                                this.Close();


                            }//task exists check's end
                        }
                    }//scheduled user if check's end
                    else if (task.DialogResult == DialogResult.Cancel)
                    {
                        task.Close();
                    }
                }
                catch (Exception ex)
                {
                    ExceptionLogger.GetExceptionLogger().WriteToLog("TaskSchedule", "TaskScheduler()", ex.Message);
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

            private ScheduleTaskSettings SetSchedule(string taskName, string userName, string password)
            {
                ScheduleTaskSettings ts = new ScheduleTaskSettings();
                try
                {
                    string weekDays = null;

                    ScheduleTaskSettings.SetScheduleTaskSettings(Application.StartupPath + "\\EDCTaskRunner.exe");

                    ScheduleTaskSettings.SetScheduleTaskSettings("EDCSCHEDULEMGR.JobScheduler", "<BIZ_LIBRARY_KEY>");

                    ts.ScheduleTaskName = taskName;
                    ts.UserName = userName;
                    ts.Password = password;
                    ts.EnableSchedule = true;


                    switch (cmbScheduleType.Text)
                    {

                        case "Daily":
                            {
                                ts.ScheduleRunType = ScheduleTaskRunType.Daily;
                                ts.DaysInterval = int.Parse(numDays.Value.ToString());
                                break;
                            }
                        case "Weekly":
                            {
                                ts.ScheduleRunType = ScheduleTaskRunType.Weekly;
                                ts.WeeksInterval = int.Parse(numWeeks.Value.ToString());
                                weekDays = string.Empty;
                                weekDays = chkSun.Checked == true ? "" + "Sunday" : "";
                                weekDays += chkMon.Checked == true ? ((weekDays != string.Empty) ? " | " : "") + "Monday" : "";
                                weekDays += chkTue.Checked == true ? ((weekDays != string.Empty) ? " | " : "") + "Tuesday" : "";
                                weekDays += chkWed.Checked == true ? ((weekDays != string.Empty) ? " | " : "") + "Wednesday" : "";
                                weekDays += chkThu.Checked == true ? ((weekDays != string.Empty) ? " | " : "") + "Thursday" : "";
                                weekDays += chkFri.Checked == true ? ((weekDays != string.Empty) ? " | " : "") + "Friday" : "";
                                weekDays += chkSat.Checked == true ? ((weekDays != string.Empty) ? " | " : "") + "Saturday" : "";
                                ts.SelectedWeekDays = weekDays.ToUpper();
                                break;
                            }
                        case "Monthly":
                            {
                                if (optDay.Checked)
                                {
                                    ts.ScheduleRunType = ScheduleTaskRunType.Monthly;
                                    ts.DayOfMonth = int.Parse(numDay.Value.ToString());
                                }
                                else
                                {
                                    ts.ScheduleRunType = ScheduleTaskRunType.MonthlyDayOfWeek;
                                    ts.WeekPart = (ScheduleTaskWeekPart)cboWeek.SelectedIndex;
                                    ts.WeekDays = (ScheduleTaskWeekDays)cboDays.SelectedIndex;
                                }

                                ts.SelectedMonths = months;

                                break;
                            }


                        case "Once":
                            {
                                ts.ScheduleRunType = ScheduleTaskRunType.Once;
                                ts.StartDate = dtpStart.Value.ToString();
                                break;
                            }
                        case "At System startup":
                            {
                                ts.ScheduleRunType = ScheduleTaskRunType.AtSystemStartup;
                                break;
                            }
                        case "At Logon":
                            {
                                ts.ScheduleRunType = ScheduleTaskRunType.AtLogon;
                                break;
                            }
                        case "When idle":
                            {
                                ts.ScheduleRunType = ScheduleTaskRunType.WhenIdle;

                                ts.IdleInterval = int.Parse(NUD_WhenIdle.Value.ToString());
                                break;
                            }
                        default:
                            break;
                    }

                    switch (cmbScheduleType.SelectedIndex)
                    {
                        case 0://Daily
                        case 1://Weekly
                        case 2://Monthly                                
                            {
                                ts.StartTime = dtpTime.Value.ToString("HH:mm");

                                break;
                            }
                        case 3://Once
                            {
                                ts.StartTime = dtpTime.Value.ToString("HH:mm");
                                break;
                            }
                        default:
                            break;
                    }

                    ts.SaveScheduleSettings();
                }
                catch (Exception ex)
                {
                    ExceptionLogger.GetExceptionLogger().WriteToLog("ScheduleCreation", "CreateSchedule", ex.Message);
                    throw;
                }

                return ts;
            }

            private void ScheduleProperties(ScheduleTaskSettings ts)
            {
                try
                {
                    string tsPath = string.Empty;

                    string appDataPath = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                    if (!Directory.Exists(appDataPath))
                    {
                        //create the directory
                        Directory.CreateDirectory(appDataPath);
                    }

                    string configPath = string.Format(@"{0}\settings.xml", appDataPath);

                    if (!System.IO.File.Exists(configPath))
                    {
                        tsPath = string.Format(@"{0}\{1}\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings");
                    }
                    else
                    {
                        XDocument appXML = XDocument.Load(configPath);

                        var folders = from appfolder in appXML.Descendants("AppdataFolder")
                                      select appfolder;

                        foreach (var folder in folders)
                        {
                            try
                            {
                                tsPath = string.Format(@"{0}\{1}", folder.Element("Location").Value, "TaskSettings");
                            }
                            catch (Exception ex)
                            {
                                ExceptionLogger.GetExceptionLogger().WriteToLog("SPToDataSource", "AppDataFolderRead", ex.Message);
                            }
                        }
                    }

                    DataTable dt = new DataTable("ScheduleProperties");

                    dt.Columns.Add("TaskName");
                    dt.Columns.Add("EnableDefaultScheduleParameter");
                    dt.Columns.Add("ScheduleTaskDescription");
                    dt.Columns.Add("StopTaskIfStillRunning");
                    dt.Columns.Add("RepeatedDuration");
                    dt.Columns.Add("RepeatedCount");
                    dt.Columns.Add("IsRepeated");
                    dt.Columns.Add("HasEndDate");
                    dt.Columns.Add("StartDate");
                    dt.Columns.Add("IdleInterval");
                    dt.Columns.Add("WeeksInterval");
                    dt.Columns.Add("StartTime");
                    dt.Columns.Add("DaysInterval");
                    dt.Columns.Add("DayOfMonth");
                    dt.Columns.Add("UserName");
                    dt.Columns.Add("EnableSchedule");
                    dt.Columns.Add("ScheduleTaskType");
                    dt.Columns.Add("ScheduleParameter");
                    dt.Columns.Add("ScheduleRunType");
                    dt.Columns.Add("SelectedWeekDays");
                    dt.Columns.Add("WeekDays");
                    dt.Columns.Add("WeekPart");
                    dt.Columns.Add("SelectedMonths");
                    dt.Columns.Add("OptDayChecked");
                    dt.Columns.Add("ScheduleType");

                    DataRow dr = dt.NewRow();

                    dr["TaskName"] = ts.ScheduleTaskName;
                    dr["EnableDefaultScheduleParameter"] = ScheduleTaskSettings.EnableDefaultScheduleParameter;
                    dr["ScheduleTaskDescription"] = ts.ScheduleTaskDescription;
                    dr["StopTaskIfStillRunning"] = ts.StopTaskIfStillRunning;
                    dr["RepeatedDuration"] = ts.RepeatedDuration;
                    dr["RepeatedCount"] = ts.RepeatedCount;
                    dr["IsRepeated"] = ts.IsRepeated.ToString();
                    dr["HasEndDate"] = ts.HasEndDate.ToString();
                    dr["StartDate"] = ts.StartDate;
                    dr["IdleInterval"] = ts.IdleInterval.ToString();
                    dr["WeeksInterval"] = ts.WeeksInterval;
                    dr["StartTime"] = ts.StartTime;
                    dr["DaysInterval"] = ts.DaysInterval.ToString();
                    dr["DayOfMonth"] = ts.DayOfMonth;
                    dr["UserName"] = ts.UserName;
                    dr["EnableSchedule"] = ts.EnableSchedule.ToString();
                    dr["ScheduleTaskType"] = ts.ScheduleTaskType.ToString();
                    dr["ScheduleParameter"] = ts.ScheduleParameter;
                    dr["ScheduleRunType"] = ts.ScheduleRunType;
                    dr["SelectedWeekDays"] = ts.SelectedWeekDays;
                    dr["WeekDays"] = ts.WeekDays;
                    dr["WeekPart"] = ts.WeekPart;
                    dr["SelectedMonths"] = ts.SelectedMonths;
                    dr["OptDayChecked"] = optDay.Checked;
                    dr["ScheduleType"] = cmbScheduleType.Text;

                    dt.Rows.Add(dr);

                    dt.WriteXml(tsPath + @"\" + txt_ConnName_Task.Text.Trim() + @"\ScheduleDetails.xml");

                }
                catch (Exception ex)
                {
                    ExceptionLogger.GetExceptionLogger().WriteToLog("frmSPDetails", "ScheduleSettingsXml", ex.Message);
                }
            }

            private void btnSave2_Task_Click(object sender, EventArgs e)
            {

                int count = 0;
                for (int i = 0; i <= dgView_Tab7_Task.Rows.Count - 1; i++)
                {
                    try
                    {
                        DataGridViewCheckBoxCell Chk = dgView_Tab7_Task.Rows[i].Cells[2] as DataGridViewCheckBoxCell;

                        if (Chk.Value != null)
                        {
                            if (Chk.Value.ToString().ToLower() == "true")
                            {
                                count += 1;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        ExceptionLogger.GetExceptionLogger().WriteToLog("MappingColumns", "Tab7_ColumnMappings", ex.Message + " i=" + i);
                    }
                }

                string strError = ValidateMappings();

                if (strError == string.Empty)
                {

                    if (count == 0)
                    {
                        MessageBox.Show("Select at least one reference column", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);

                    }
                    else
                    {
                        bgWorker.RunWorkerAsync();
                    }
                }
                else
                {
                    MessageBox.Show(strError, "Mappings Validation", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
           

            private void bgWorker_DoWork(object sender, DoWorkEventArgs e)
            {
                if (btnSave2_Task.InvokeRequired)
                {
                    btnSave2_Task.Invoke(new MethodInvoker(() => { btnSave2_Task.Enabled = false; }));
                }
                else
                {
                    btnSave2_Task.Enabled = false;
                }
                
                int count = 0;
                try
                {
                    for (int i = 0; i <= dgView_Tab7_Task.Rows.Count - 1; i++)
                    {
                        try
                        {
                            DataGridViewCheckBoxCell Chk = dgView_Tab7_Task.Rows[i].Cells[2] as DataGridViewCheckBoxCell;

                            if (Chk.Value != null)
                            {
                                if (Chk.Value.ToString().ToLower() == "true")
                                {
                                    count += 1;
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            ExceptionLogger.GetExceptionLogger().WriteToLog("MappingColumns", "Tab7_ColumnMappings", ex.Message + " i=" + i);
                        }
                    }

                    if (count == 0)
                    {
                        MessageBox.Show("Select at least one reference column", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);

                    }
                    else
                    {
                        if (pnlPleaseWait_Task.InvokeRequired)
                        {
                            pnlPleaseWait_Task.Invoke(new MethodInvoker(() => { pnlPleaseWait_Task.Visible = true; }));
                        }
                        else
                        {
                            pnlPleaseWait_Task.Visible = true;
                        }
                        StartAndScheduleTask();
                        if (btnSave2_Task.InvokeRequired)
                        {
                            btnSave2_Task.Invoke(new MethodInvoker(() => { btnSave2_Task.Enabled = true; }));
                        }
                        else
                        {
                            btnSave2_Task.Enabled = true;
                        }
                    }
                }
                catch (Exception ex)
                {
                    ExceptionLogger.GetExceptionLogger().WriteToLog("TaskRunnerForm", "bgWorker_ProgressChanged", ex.Message);
                }
            }

            private void bgWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
            {
                
            }
        }
}
