using System;
using System.Collections.Generic;
using System.Data;
using System.Net;
using System.Windows.Forms;
using Pelvera.Windows.Application.Schedule;
using Microsoft.VisualBasic;
using Pelvera.Windows.Management;
using System.IO;
using System.Xml.Linq;


namespace ExternalConnector
{
    public partial class frmSPDetails : Form
    {
        private void RadioOnDay_CheckedChanged(object sender, EventArgs e)
        {
            cmbWeekPart.Enabled = rdbDayOfWeek.Checked;
            cmbWeekDay.Enabled = rdbDayOfWeek.Checked;
            lblOfTheMonth.Enabled = rdbDayOfWeek.Checked;
        }

        private void nodays_KeyPress(object sender, KeyPressEventArgs e)
        {
            {
                if (!char.IsNumber(e.KeyChar) && Strings.Asc(e.KeyChar) != 8)
                {
                    e.Handled = true;
                }

                if (Strings.Len(numWeeksInterval.Text) == 4 && char.IsNumber(e.KeyChar))
                {
                    e.Handled = true;
                }
            }
        }

        private void idle_txt_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (!char.IsNumber(e.KeyChar) && Strings.Asc(e.KeyChar) != 8)
            {
                e.Handled = true;
            }

            if (Strings.Len(numIdleMinutes.Text) == 3 && char.IsNumber(e.KeyChar))
            {
                e.Handled = true;
            }
        }

        private ScheduleTaskSettings ScheduleCreation(string TaskName, String UserName, string Password)
        {
            ScheduleTaskSettings ScheduleSettingObj = new ScheduleTaskSettings();
            try
            {
                ScheduleTaskSettings.SetScheduleTaskSettings(System.Windows.Forms.Application.StartupPath + "\\EDCTaskRunner.exe");
                ScheduleTaskSettings.EnableDefaultScheduleParameter = @"EDCSCHEDULEMGR.JobScheduler".Equals(StartupSettings.CommandLineOption.Value, StringComparison.OrdinalIgnoreCase) ? false : true;
                ScheduleSettingObj.ScheduleTaskName = TaskName;

                ScheduleSettingObj.UserName = UserName;
                ScheduleSettingObj.Password = Password;
                ScheduleSettingObj.EnableSchedule = true;

                switch (cboScheduleType.Text)
                {
                    case "Daily":
                        ScheduleSettingObj.ScheduleRunType = ScheduleTaskRunType.Daily;
                        ScheduleSettingObj.DaysInterval = int.Parse(numDaysInterval.Value.ToString());
                        break;
                    case "Weekly":
                        ScheduleSettingObj.ScheduleRunType = ScheduleTaskRunType.Weekly;
                        ScheduleSettingObj.WeeksInterval = int.Parse(numWeeksInterval.Value.ToString());
                        string Sel_Days = string.Empty;

                        Sel_Days = chkSunday.Checked ? "Sunday" : "";
                        Sel_Days += chkMonday.Checked ? (Sel_Days != string.Empty ? " | " : "") + "Monday" : "";
                        Sel_Days += chkTuesday.Checked ? (Sel_Days != string.Empty ? " | " : "") + "Tuesday" : "";
                        Sel_Days += chkWednesday.Checked ? (Sel_Days != string.Empty ? " | " : "") + "Wednesday" : "";
                        Sel_Days += chkThursday.Checked ? (Sel_Days != string.Empty ? " | " : "") + "Thursday" : "";
                        Sel_Days += chkFriday.Checked ? (Sel_Days != string.Empty ? " | " : "") + "Friday" : "";
                        Sel_Days += chkSaturday.Checked ? (Sel_Days != string.Empty ? " | " : "") + "Saturday" : "";
                        ScheduleSettingObj.SelectedWeekDays = Sel_Days.ToUpper();
                        break;
                    case "Monthly":
                        if (rdbDayOfMonth.Checked)
                        {
                            ScheduleSettingObj.ScheduleRunType = ScheduleTaskRunType.Monthly;
                            ScheduleSettingObj.DayOfMonth = int.Parse(numDayOfMonth.Value.ToString());
                        }
                        else
                        {
                            ScheduleSettingObj.ScheduleRunType = ScheduleTaskRunType.MonthlyDayOfWeek;
                            ScheduleSettingObj.WeekPart = (ScheduleTaskWeekPart)cmbWeekPart.SelectedIndex;
                            ScheduleSettingObj.WeekDays = (ScheduleTaskWeekDays)cmbWeekDay.SelectedIndex;
                        }
                        ScheduleSettingObj.SelectedMonths = SelectedSchedulerMonths;
                        break;
                    case "Once":
                        ScheduleSettingObj.ScheduleRunType = ScheduleTaskRunType.Once;
                        ScheduleSettingObj.StartDate = DateTextBox.Value.ToString();
                        ScheduleSettingObj.StartTime = TimeTextBox.Value.ToString("HH:mm");
                        break;
                    case "At System startup":
                        ScheduleSettingObj.ScheduleRunType = ScheduleTaskRunType.AtSystemStartup;
                        break;
                    case "At Logon":
                        ScheduleSettingObj.ScheduleRunType = ScheduleTaskRunType.AtLogon;
                        break;
                    case "When idle":
                        ScheduleSettingObj.ScheduleRunType = ScheduleTaskRunType.WhenIdle;
                        ScheduleSettingObj.IdleInterval = int.Parse(numIdleMinutes.Value.ToString());
                        break;

                }

                switch (cboScheduleType.SelectedIndex)
                {
                    case 0:
                    case 1:
                    case 2:
                        ScheduleSettingObj.StartTime = TimeTextBox.Value.ToString("HH:mm");
                        break;
                    case 3:

                        ScheduleSettingObj.StartTime = TimeTextBox.Value.ToString("HH:mm");
                        break;
                }

                if (isEditMode)
                {
                    ScheduleTaskSettings.DeleteScheduleTask(ScheduleSettingObj.ScheduleTaskName);
                }

                ScheduleSettingObj.SaveScheduleSettings();
              

            }
            catch (Exception ex)
            {
              ConnectorException.Logger().WriteToLog("ScheduleCreation", "CreateSchedule", ex.Message);
              throw;
            }
            return ScheduleSettingObj;
        }


        private void btnSourceBrowse_Click(object sender, EventArgs e)
        {
            try
            {
                ManagedProfiles frm = new ManagedProfiles();
                frm.ShowDialog();
                cmbSharePointUserName.Items.Clear();
                cmbDatabaseUserName.Items.Clear();
                cmbSourceUserName.Items.Clear();
                ProfileManager ObjProfile = new ProfileManager();
                string[] Profiles = ObjProfile.GetProfiles();
                cmbSharePointUserName.Items.AddRange(Profiles);
                cmbDatabaseUserName.Items.AddRange(Profiles);
                cmbSourceUserName.Items.AddRange(Profiles);
                this.Refresh();
            }
            catch (Exception ex)
            {
                ConnectorException.Logger().WriteToLog("frmSPDetails", "btnDestSrcBrowse_Click", ex.Message);
            }
        }

        private void drpUserName_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {

                ProfileManager ObjProfile = new ProfileManager();
                if (!string.IsNullOrEmpty(cmbSharePointUserName.Text))
                {
                    NetworkCredential objCredential = (NetworkCredential)ObjProfile.GetNetworkCredential(cmbSharePointUserName.Text);
                    cmbSharePointUserName.Text = objCredential.UserName;
                    txtSharePointPassword.Text = objCredential.Password;
                }
            }
            catch (Exception ex)
            {
                ConnectorException.Logger().WriteToLog("frmSPDetails", "drpUserName_SelectedIndexChanged", ex.Message);
            }   
        }

        private void btnProfmanager_Click(object sender, EventArgs e)
        {
            try
            {
                ManagedProfiles frm = new ManagedProfiles();
                frm.ShowDialog();
                cmbSharePointUserName.Items.Clear();
                cmbDatabaseUserName.Items.Clear();
                cmbSourceUserName.Items.Clear();
                ProfileManager ObjProfile = new ProfileManager();
                string[] Profiles = ObjProfile.GetProfiles();
                cmbSharePointUserName.Items.AddRange(Profiles);
                cmbDatabaseUserName.Items.AddRange(Profiles);
                cmbSourceUserName.Items.AddRange(Profiles);
            }
            catch (Exception ex)
            {
                ConnectorException.Logger().WriteToLog("frmSPDetails", "button1_click", ex.Message);
            }
        }

        private void drpSqlUserName_SelectedIndexChanged_1(object sender, EventArgs e)
        {  
             try
             {
                 ProfileManager ObjProfile = new ProfileManager();
                 if (!string.IsNullOrEmpty(cmbDatabaseUserName.Text))
                 {
                     NetworkCredential objCredential = (NetworkCredential)ObjProfile.GetNetworkCredential(cmbDatabaseUserName.Text);
                     cmbDatabaseUserName.Text = objCredential.UserName;
                     txtDatabasePassword.Text = objCredential.Password;
                 }
            }
            catch (Exception ex)
            {
                 ConnectorException.Logger().WriteToLog("frmSPDetails", "drpSqlUserName_SelectedIndexChanged_1", ex.ToString());
            }
        }

        private void drpOracleUserName_SelectedIndexChanged(object sender, EventArgs e)
        {
            ProfileManager ObjProfile = new ProfileManager();
            if (!string.IsNullOrEmpty(cmbSourceUserName.Text))
            {
                NetworkCredential objCredential = (NetworkCredential)ObjProfile.GetNetworkCredential(cmbSourceUserName.Text);
                cmbSourceUserName.Text = objCredential.UserName;
                txtSourcePassword.Text = objCredential.Password;
            }
        }

        private void btnManageProfile_Click(object sender, EventArgs e)
        {
            try
            {
                ManagedProfiles frm = new ManagedProfiles();
                frm.ShowDialog();
                cmbSharePointUserName.Items.Clear();
                cmbDatabaseUserName.Items.Clear();
                cmbSourceUserName.Items.Clear();
                ProfileManager ObjProfile = new ProfileManager();
                string[] Profiles = ObjProfile.GetProfiles();
                cmbSharePointUserName.Items.AddRange(Profiles);
                cmbDatabaseUserName.Items.AddRange(Profiles);
                cmbSourceUserName.Items.AddRange(Profiles);
            }
            catch (Exception ex)
            {
                ConnectorException.Logger().WriteToLog("frmSPDetails", "button2_Click", ex.Message);
            }
    
        }

        private void ScheduleSettingsXml(ScheduleTaskSettings ObjSchule)
        {
            try
            {
                string InstalledFolder = "";
                string LogFolderPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                if (!Directory.Exists(LogFolderPath)) Directory.CreateDirectory(LogFolderPath);

                string FileName = string.Format("{0}\\settings.xml", LogFolderPath);
                if (!File.Exists(FileName))
                {
                    InstalledFolder = string.Format("{0}\\{1}\\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings");
                }
                else
                {
                    XDocument xdoc = XDocument.Load(FileName);
                    var result = xdoc.Descendants("AppdataFolder");

                    foreach (var item in result)
                    {
                        try
                        {
                            InstalledFolder = string.Format("{0}\\{1}", item.Element("Location").Value, "TaskSettings");
                        }
                        catch (Exception ex)
                        {

                            ConnectorException.Logger().WriteToLog("frmSPDetails", "AppDataFolderRead", ex.Message);
                        }
                    }
                        
                    
                    
                }

                DataTable dtSchedueProps = new DataTable("ScheduleProperties");
                dtSchedueProps.Columns.Add("TaskName");
                dtSchedueProps.Columns.Add("EnableDefaultScheduleParameter");
                dtSchedueProps.Columns.Add("ScheduleTaskDescription");
                dtSchedueProps.Columns.Add("StopTaskIfStillRunning");
                dtSchedueProps.Columns.Add("RepeatedDuration");
                dtSchedueProps.Columns.Add("RepeatedCount");
                dtSchedueProps.Columns.Add("IsRepeated");
                dtSchedueProps.Columns.Add("HasEndDate");
                dtSchedueProps.Columns.Add("StartDate");
                dtSchedueProps.Columns.Add("IdleInterval");
                dtSchedueProps.Columns.Add("WeeksInterval");
                dtSchedueProps.Columns.Add("StartTime");
                dtSchedueProps.Columns.Add("DaysInterval");
                dtSchedueProps.Columns.Add("DayOfMonth");
                dtSchedueProps.Columns.Add("UserName");
                dtSchedueProps.Columns.Add("EnableSchedule");
                dtSchedueProps.Columns.Add("ScheduleTaskType");
                dtSchedueProps.Columns.Add("ScheduleParameter");
                dtSchedueProps.Columns.Add("ScheduleRunType");
                dtSchedueProps.Columns.Add("SelectedWeekDays");
                dtSchedueProps.Columns.Add("WeekDays");
                dtSchedueProps.Columns.Add("WeekPart");
                dtSchedueProps.Columns.Add("SelectedMonths");
                dtSchedueProps.Columns.Add("OptDayChecked");
                dtSchedueProps.Columns.Add("ScheduleType");

                DataRow dr = dtSchedueProps.NewRow();
                dr["TaskName"] = ObjSchule.ScheduleTaskName;
                dr["EnableDefaultScheduleParameter"] = ScheduleTaskSettings.EnableDefaultScheduleParameter;
                dr["ScheduleTaskDescription"] = ObjSchule.ScheduleTaskDescription;
                dr["StopTaskIfStillRunning"] = ObjSchule.StopTaskIfStillRunning;
                dr["RepeatedDuration"] = ObjSchule.RepeatedDuration;
                dr["RepeatedCount"] = ObjSchule.RepeatedCount;
                dr["IsRepeated"] = ObjSchule.IsRepeated;
                dr["HasEndDate"] = ObjSchule.HasEndDate;
                dr["StartDate"] = ObjSchule.StartDate;
                dr["IdleInterval"] = ObjSchule.IdleInterval;
                dr["WeeksInterval"] = ObjSchule.WeeksInterval;
                dr["StartTime"] = ObjSchule.StartTime;
                dr["DaysInterval"] = ObjSchule.DaysInterval;
                dr["DayOfMonth"] = ObjSchule.DayOfMonth;
                dr["UserName"] = ObjSchule.UserName; 
                dr["EnableSchedule"] = ObjSchule.EnableSchedule;
                dr["ScheduleTaskType"] = ObjSchule.ScheduleTaskType.ToString();
                dr["ScheduleParameter"] = ObjSchule.ScheduleParameter;
                dr["ScheduleRunType"] = ObjSchule.ScheduleRunType;
                dr["SelectedWeekDays"] = ObjSchule.SelectedWeekDays;
                dr["WeekDays"] = ObjSchule.WeekDays;
                dr["WeekPart"] = ObjSchule.WeekPart;
                dr["SelectedMonths"] = ObjSchule.SelectedMonths;
                dr["OptDayChecked"] = rdbDayOfMonth.Checked;
                dr["ScheduleType"] = cboScheduleType.Text;

                dtSchedueProps.Rows.Add(dr);

                dtSchedueProps.WriteXml(InstalledFolder + "\\" + txtTaskName.Text.Trim() + "\\ScheduleDetails.xml");
            }
            catch (Exception ex)
            {

                ConnectorException.Logger().WriteToLog("frmSPDetails", "ScheduleSettingsXml", ex.Message);
            }
        }

        private void SPDetails_Load(object sender, EventArgs e)
        {
            pnlScheduleSettings.Enabled = false;
        }

        private void RadioButton2_CheckedChanged(object sender, EventArgs e)
        {
            pnlScheduleSettings.Enabled = true;
        }
    }
}
