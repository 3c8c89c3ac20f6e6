using System;
using System.IO;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Net;
using System.Net.Security;
using System.Security;
using System.Xml.Linq;
using Microsoft.SharePoint.Client;
using System.Data;
using Microsoft.VisualBasic;
using Pelvera.Windows.Management;
using Pelvera.Windows.Application;

using Pelvera.Windows.Application.Log;
using Pelvera.Windows.Application.Schedule;


namespace ExternalConnector
{

    public partial class ExchangeConnector : System.Windows.Forms.Form
    {
        public List<TreeNode> GetAllNodes(TreeNode oParentNode)
        {
            List<TreeNode> nodesList = new List<TreeNode>();
            try
            {
                foreach (TreeNode node in oParentNode.Nodes)
                {
                    nodesList.Add(node);
                    nodesList.AddRange(GetAllNodes(node));
                }
            }
            catch(Exception ex) 
            {
                Pelvera.Windows.Application.Log.Log.GetInstance().WriteToLog(classNameExchConnector, "GetAllNodes", ex.Message);
            }
            return nodesList;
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


        private void LstCreate_RunScheduledOperation(string createList)
        {
            var clientContext = new ClientContext(txtSharePointSiteUrl.Text);
            if (cmbAuthenticationType.SelectedIndex == 3)
            {
                clientContext.ExecutingWebRequest += delegate (object sender, WebRequestEventArgs e)
                {
                    e.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                    e.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
                    foreach (System.Net.Cookie cookie in coll)
                    {
                        e.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                    }
                };
            }
            else if (cmbAuthenticationType.SelectedIndex == 2)
            {
                SecureString secPassword = new SecureString();
                string password = this.txtSharePointPassword.Text.Trim();
                for (int i = 0; i < password.Length; i++)
                {
                    char readChar = password[i];
                    secPassword.AppendChar(readChar);
                }
                clientContext.Credentials = new SharePointOnlineCredentials((this.cmbSharePointUserName.Text.Trim()), secPassword);
            }
            else if (cmbAuthenticationType.SelectedIndex == 1)
            {
                clientContext.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                clientContext.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
            }
            else if (cmbAuthenticationType.SelectedIndex == 0)
            {
                if (txtSharePointPassword.Text == "StoredCredentials")
                {
                    clientContext.Credentials = CredentialCache.DefaultCredentials;
                }
                else
                {
                    if (cmbSharePointUserName.Text.Trim().Contains("\\"))
                    {
                        string[] logdet = cmbSharePointUserName.Text.Trim().Split('\\');
                        clientContext.Credentials = new NetworkCredential(logdet[1], txtSharePointPassword.Text.Trim(), logdet[0]);
                    }
                    else
                    {
                        clientContext.Credentials = new NetworkCredential(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                    }
                    ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(ValidateServerCertificate);

                    try
                    {
                        clientContext.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>(delegate (Object objsender, WebRequestEventArgs obje)
                        {
                            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                        });
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Windows.Application.Log.Log.GetInstance().WriteToLog("ExchangeConnector", "loadMappings()", ex.Message);
                    }
                    string[] profiles;
                    var profileManager = new ProfileManager();
                    profiles = profileManager.GetProfiles();
                    if (!profileManager.IsProfileExists(cmbSharePointUserName.Text.Trim()))
                    {
                        try
                        {
                            profileManager.AddProfile(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                        }
                        catch (Exception ex)
                        {
                            Pelvera.Windows.Application.Log.Log.GetInstance().WriteToLog("LoadMappings",
                               "LoadMappings_AddProfile", ex.Message + " User: " + cmbSharePointUserName.Text);
                        }
                    }
                }
            }
            var lists = clientContext.Web.Lists;
            clientContext.Load(lists);
            clientContext.ExecuteQuery();
            IEnumerable<List> existlist = clientContext.LoadQuery(lists.Where(list => list.Title == createList));
            clientContext.ExecuteQuery();
            try
            {
                if (existlist.ToList().Count == 0)
                {
                    try
                    {
                        ListCreationInformation creationInfo = new ListCreationInformation();
                        creationInfo.Title = createList;
                        creationInfo.TemplateType = lstTemplateType(cmbListTemplate.SelectedItem.ToString());
                        var newlist = clientContext.Web.Lists.Add(creationInfo);

                        Pelvera.Windows.Application.Log.Log.GetInstance().WriteToLog("NewList_add", "TempTaskRUnner", "List " + createList + " added");
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Windows.Application.Log.Log.GetInstance().WriteToLog("NewList_add", "TempTaskRUnner", ex.Message);
                    }
                }
            }
            catch (Exception ex2)
            {
                Pelvera.Windows.Application.Log.Log.GetInstance().WriteToLog("ExchangeCOnnector", "LstCreate_RunScheduledOperation", ex2.Message);
            }

            List getList = null;
            getList = lists.GetByTitle(createList);
            clientContext.Load(getList);
            clientContext.ExecuteQuery();
            return;
        }


        private string fieldTypesMapping(string ftype)
        {
            switch (ftype.ToLower())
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

        private void DuplicateSetting(string duplicate)
        {
            switch (duplicate.ToLower())
            {
                case "skip the list item if already exists":
                    cmbOverwriteCondition.SelectedIndex = 0;
                    cmbMultiListOverwriteConditions.SelectedIndex = 0;
                    break;
                case "overwrite the existing list item":
                    cmbOverwriteCondition.SelectedIndex = 1;
                    cmbMultiListOverwriteConditions.SelectedIndex = 1;
                    break;
                case "update the existing list item":
                    cmbOverwriteCondition.SelectedIndex = 2;
                    cmbMultiListOverwriteConditions.SelectedIndex = 2;
                    break;
                case "add as new list item":
                    cmbOverwriteCondition.SelectedIndex = 3;
                    cmbMultiListOverwriteConditions.SelectedIndex = 3;
                    break;
                default:
                    cmbOverwriteCondition.SelectedIndex = 4;
                    cmbMultiListOverwriteConditions.SelectedIndex = 4;
                    break;

            }

        }
        public int lstTemplateType(string selectTemplate)
        {
            int selectedTempId = 0;
            switch (selectTemplate)
            {
                case "GenericList":
                    selectedTempId = 100;
                    break;
                case "Announcements":
                    selectedTempId = 104;
                    break;
                case "Contacts":
                    selectedTempId = 105;
                    break;
                case "Tasks":
                    selectedTempId = 107;
                    break;
                case "DocumentLibrary":
                    selectedTempId = 101;
                    break;
                default:
                    selectedTempId = 100;
                    break;
            }
            return selectedTempId;
        }
        private void ScheduleDetailsEdit(GetScheduleDetails getScheduleDetails)
        {
            int scheduleIndex = drpScheduleType.Items.IndexOf(getScheduleDetails.ScheduleType);
            drpScheduleType.SelectedIndex = scheduleIndex;
            pnlDaily.Visible = false;
            pnlWeekly.Visible = false;
            pnlMonthly.Visible = false;
            pnlOnce.Visible = false;
            idleSettings.Visible = false;
            txtConnectionName.Text = getScheduleDetails.TaskName;
            rdbSchedule.Checked = true;
            pnlScheduleSettings.Enabled = true;
            grpSchedule.Enabled = true;
            this.dtpStartTime.Value = DateTime.Parse(getScheduleDetails.StartTime);
            switch (getScheduleDetails.ScheduleType)
            {
                case "Daily":
                    {
                        pnlDaily.Visible = true;
                        pnlDaily.Dock = DockStyle.Fill;
                        pnlDaily.BringToFront();
                        numDailyInterval.Value = Decimal.Parse(getScheduleDetails.DaysInterval);
                        break;
                    }
                case "Monthly":
                    {
                        pnlMonthly.Visible = true;
                        pnlMonthly.Dock = DockStyle.Fill;
                        pnlMonthly.BringToFront();
                        selectedMonths = getScheduleDetails.SelectedMonths;
                        if (getScheduleDetails.ScheduleRunType.ToLower() == "monthlydayofweek")
                        {
                            rdbMonthlyWeekday.Checked = true;
                            cmbMonthlyWeek.Text = getScheduleDetails.WeekPart;
                            cmbMonthlyWeekday.Text = getScheduleDetails.WeekDays;
                            SelectMonths selmonth = new SelectMonths(getScheduleDetails.SelectedMonths);
                        }
                        else
                        {
                            numMonthlyDay.Value = Decimal.Parse(getScheduleDetails.DayOfMonth);
                        }
                        break;
                    }
                case "Weekly":
                    {

                        chkMonday.Checked = false;
                        chkTuesday.Checked = false;
                        chkWednesday.Checked = false;
                        chkThursday.Checked = false;
                        chkFriday.Checked = false;
                        chkSaturday.Checked = false;
                        chkSunday.Checked = false;

                        string[] SplitDays = null;
                        SplitDays = Strings.Split(getScheduleDetails.SelectedWeekDays, " | ", -1, Microsoft.VisualBasic.CompareMethod.Binary);
                        int jj = 0;
                        for (jj = 0; jj <= Information.UBound(SplitDays, 1); jj++)
                        {
                            switch (SplitDays[jj].ToString())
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
                        pnlWeekly.Visible = true;
                        pnlWeekly.Dock = DockStyle.Fill;
                        pnlWeekly.BringToFront();
                        numWeeklyInterval.Value = Decimal.Parse(getScheduleDetails.WeeksInterval);
                        break;
                    }
                case "Once":
                    {

                        pnlOnce.Visible = true;
                        pnlOnce.Dock = DockStyle.Fill;
                        pnlOnce.BringToFront();
                        this.dtpStartDate.Value = DateTime.Parse(getScheduleDetails.StartDate);
                        break;
                    }
                case "When idle":
                    {

                        idleSettings.Visible = true;
                        idleSettings.Dock = DockStyle.Fill;
                        idleSettings.BringToFront();
                        break;
                    }
                case "At System startup":
                    {
                        break;
                    }
                case "At Logon":
                    {
                        break;
                    }
                default:
                    {
                        pnlDaily.Visible = true;
                        pnlDaily.Dock = DockStyle.Fill;
                        pnlDaily.BringToFront();
                        numDailyInterval.Value = Decimal.Parse(getScheduleDetails.DaysInterval);
                        break;
                    }
            }

        }


        private void ScheduleSettingsXml(ScheduleTaskSettings newSchedule)
        {
            try
            {
                string taskSettingsFolder =string.Empty;
                 string FolderPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                if (!System.IO.Directory.Exists(FolderPath))
                {
                    System.IO.Directory.CreateDirectory(FolderPath);
                }
                string settingsConfigSp365 = string.Format("{0}\\settings.xml", FolderPath);
                if (!System.IO.File.Exists(settingsConfigSp365))
                {
                    taskSettingsFolder = string.Format("{0}\\{1}\\{2}", Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings");
                }
                else {
                    XDocument xmldoc = XDocument.Load(settingsConfigSp365);
                    var candidates = from candidate in xmldoc.Descendants("AppdataFolder")
                                     select candidate;
                    foreach (var candidate in candidates)
                    {
                        try
                        {
                            taskSettingsFolder = string.Format("{0}\\{1}", candidate.Element("Location").Value, "TaskSettings");
                        }
                        catch (Exception ex)
                        {
                            Pelvera.Windows.Application.Log.Log.GetInstance().WriteToLog("ExchangeConnector", "AppDataFolderRead", ex.Message);
                        }

                    }
                }
                DataTable xmlDT = new DataTable("ScheduleProperties");
                xmlDT.Columns.Add("TaskName");
                xmlDT.Columns.Add("EnableDefaultScheduleParameter");
                xmlDT.Columns.Add("ScheduleTaskDescription");
                xmlDT.Columns.Add("StopTaskIfStillRunning");
                xmlDT.Columns.Add("RepeatedDuration");
                xmlDT.Columns.Add("RepeatedCount");
                xmlDT.Columns.Add("IsRepeated");
                xmlDT.Columns.Add("HasEndDate");
                xmlDT.Columns.Add("StartDate");
                xmlDT.Columns.Add("IdleInterval");
                xmlDT.Columns.Add("WeeksInterval");
                xmlDT.Columns.Add("StartTime");
                xmlDT.Columns.Add("DaysInterval");
                xmlDT.Columns.Add("DayOfMonth");
                xmlDT.Columns.Add("UserName");
                xmlDT.Columns.Add("EnableSchedule");
                xmlDT.Columns.Add("ScheduleTaskType");
                xmlDT.Columns.Add("ScheduleParameter");
                xmlDT.Columns.Add("ScheduleRunType");
                xmlDT.Columns.Add("SelectedWeekDays");
                xmlDT.Columns.Add("WeekDays");
                xmlDT.Columns.Add("WeekPart");
                xmlDT.Columns.Add("SelectedMonths");
                xmlDT.Columns.Add("OptDayChecked");
                xmlDT.Columns.Add("ScheduleType");
                DataRow newRow = xmlDT.NewRow();
                newRow["TaskName"] = newSchedule.ScheduleTaskName;
                newRow["EnableDefaultScheduleParameter"] = ScheduleTaskSettings.EnableDefaultScheduleParameter;
                newRow["ScheduleTaskDescription"] = newSchedule.ScheduleTaskDescription;
                newRow["StopTaskIfStillRunning"] = newSchedule.StopTaskIfStillRunning;
                newRow["RepeatedDuration"] = newSchedule.RepeatedDuration;
                newRow["RepeatedCount"] = newSchedule.RepeatedCount;
                newRow["IsRepeated"] = newSchedule.IsRepeated.ToString();
                newRow["HasEndDate"] = newSchedule.HasEndDate.ToString();
                newRow["StartDate"] = newSchedule.StartDate;
                newRow["IdleInterval"] = newSchedule.IdleInterval.ToString();
                newRow["WeeksInterval"] = newSchedule.WeeksInterval;
                newRow["StartTime"] = newSchedule.StartTime;
                newRow["DaysInterval"] = newSchedule.DaysInterval.ToString();
                newRow["DayOfMonth"] = newSchedule.DayOfMonth;
                newRow["UserName"] = newSchedule.UserName;

                newRow["EnableSchedule"] = newSchedule.EnableSchedule.ToString();
                newRow["ScheduleTaskType"] = newSchedule.ScheduleTaskType.ToString();
                newRow["ScheduleParameter"] = newSchedule.ScheduleParameter;
                newRow["ScheduleRunType"] = newSchedule.ScheduleRunType;
                newRow["SelectedWeekDays"] = newSchedule.SelectedWeekDays;
                newRow["WeekDays"] = newSchedule.WeekDays;
                newRow["WeekPart"] = newSchedule.WeekPart;
                newRow["SelectedMonths"] = newSchedule.SelectedMonths;
                newRow["OptDayChecked"] = rdbMonthlyDay.Checked;
                newRow["ScheduleType"] = drpScheduleType.Text;
                foreach (DataColumn unset in xmlDT.Columns) { if (newRow[unset] == DBNull.Value) newRow[unset] = string.Empty; }
                xmlDT.Rows.Add(newRow);
                xmlDT.WriteXml(taskSettingsFolder + "\\" + this.txtConnectionName.Text.Trim() + "\\ScheduleDetails.xml");

            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Log.Log.GetInstance().WriteToLog("ExchangeConnector", "ScheduleSettingsXml", ex.Message);
            }
        }


        private ScheduleTaskSettings CreateSchedule(string scheduleName, string username, string password)
        {
            ScheduleTaskSettings newSchedule = new ScheduleTaskSettings();
            try
            {
                string selectedDays = null;

                ScheduleTaskSettings.SetScheduleTaskSettings(Application.StartupPath + "\\EDCTaskRunner.exe");

                ScheduleTaskSettings.SetScheduleTaskSettings("EDCSCHEDULEMGR.JobScheduler", "EDCScheduleMgrLIB_1286");



                newSchedule.ScheduleTaskName = scheduleName;
                newSchedule.UserName = username;
                newSchedule.Password = password;
                newSchedule.EnableSchedule = true;
                switch (drpScheduleType.Text)
                {
                    case "Daily":
                        newSchedule.ScheduleRunType = ScheduleTaskRunType.Daily;
                        newSchedule.DaysInterval = int.Parse(numDailyInterval.Value.ToString());
                        break;
                    case "Weekly":
                        newSchedule.ScheduleRunType = ScheduleTaskRunType.Weekly;
                        newSchedule.WeeksInterval = int.Parse(numWeeklyInterval.Value.ToString());
                        selectedDays = string.Empty;

                        selectedDays = chkSunday.Checked ? "Sunday" : "";
                        selectedDays += (chkMonday.Checked ? (selectedDays != string.Empty ? " | " : "") + "Monday" : "");
                        selectedDays += (chkTuesday.Checked ? (selectedDays != string.Empty ? " | " : "") + "Tuesday" : "");
                        selectedDays += (chkWednesday.Checked ? (selectedDays != string.Empty ? " | " : "") + "Wednesday" : "");
                        selectedDays += (chkThursday.Checked ? (selectedDays != string.Empty ? " | " : "") + "Thursday" : "");
                        selectedDays += (chkFriday.Checked ? (selectedDays != string.Empty ? " | " : "") + "Friday" : "");
                        selectedDays += (chkSaturday.Checked ? (selectedDays != string.Empty ? " | " : "") + "Saturday" : "");

                       
                        newSchedule.SelectedWeekDays = selectedDays.ToUpper();

                        break;
                    case "Monthly":
                        if (rdbMonthlyDay.Checked)
                        {
                            newSchedule.ScheduleRunType = ScheduleTaskRunType.Monthly;
                            newSchedule.DayOfMonth = int.Parse(numMonthlyDay.Value.ToString());
                        }
                        else
                        {
                            newSchedule.ScheduleRunType = ScheduleTaskRunType.MonthlyDayOfWeek;
                            newSchedule.WeekPart = (ScheduleTaskWeekPart)cmbMonthlyWeek.SelectedIndex;
                            newSchedule.WeekDays = (ScheduleTaskWeekDays)cmbMonthlyWeekday.SelectedIndex;
                        }
                        newSchedule.SelectedMonths = selectedMonths;
                        break;
                    case "Once":
                        newSchedule.ScheduleRunType = ScheduleTaskRunType.Once;
                        newSchedule.StartDate = this.dtpStartDate.Value.ToString();
                        newSchedule.StartTime = this.dtpStartTime.Value.ToString("HH:mm");
                        break;
                    case "At System startup":
                        newSchedule.ScheduleRunType = ScheduleTaskRunType.AtSystemStartup;
                        break;
                    case "At Logon":
                        newSchedule.ScheduleRunType = ScheduleTaskRunType.AtLogon;
                        break;
                    case "When idle":
                        newSchedule.ScheduleRunType = ScheduleTaskRunType.WhenIdle;
                        newSchedule.IdleInterval = int.Parse(numIdleMinutes.Value.ToString());
                        break;
                    default:
                        break;
                }
                switch (drpScheduleType.SelectedIndex)
                {
                    case 0:
                        newSchedule.StartTime = this.dtpStartTime.Value.ToString("HH:mm");
                        break;
                    case 1:
                        newSchedule.StartTime = this.dtpStartTime.Value.ToString("HH:mm");
                        break;
                    case 2:
                        newSchedule.StartTime = this.dtpStartTime.Value.ToString("HH:mm");
                        break;
                    case 3:
                        newSchedule.StartTime = this.dtpStartTime.Value.ToString("HH:mm");
                        break;
                }
                if (isEditMode)
                {
                    ScheduleTaskSettings.DeleteScheduleTask(newSchedule.ScheduleTaskName);
                }
                newSchedule.SaveScheduleSettings();
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Log.Log.GetInstance().WriteToLog("ScheduleCreation", "CreateSchedule", ex.Message);
                throw;
            }
            return newSchedule;
        }

    }
}
