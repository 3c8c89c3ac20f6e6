using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Data;
using System.IO;
using System.Windows.Forms;
using System.Xml.Linq;

namespace ExternalConnector
{
	public partial class Bidirectional : Form
	{
		[DebuggerNonUserCode]
		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

        private Pelvera.Windows.Application.Schedule.ScheduleTaskSettings CreateSchedule(string taskName, string userName, string password)
        {
            Pelvera.Windows.Application.Schedule.ScheduleTaskSettings schedule_TaskSettings = new Pelvera.Windows.Application.Schedule.ScheduleTaskSettings();
            try
            {
                string selectedWeekDays = null;
                string applicationPath = Application.StartupPath + "\\EDCTaskRunner.exe";
                schedule_TaskSettings.SpecifyTaskExecutable(applicationPath);
                schedule_TaskSettings.SpecifyTaskExecutableArguments("EDCSCHEDULEMGR.JobScheduler", "EDCScheduleMgrLIB_1286");
                schedule_TaskSettings.ScheduleTaskName = taskName;
                schedule_TaskSettings.UserName = userName;
                schedule_TaskSettings.Password = password;
                schedule_TaskSettings.EnableSchedule = true;
                string scheduleType = this.cboScheduleType.Text;
                if (scheduleType != null)
                {
                    if (!(scheduleType == "Daily"))
                    {
                        if (!(scheduleType == "Weekly"))
                        {
                            if (!(scheduleType == "Monthly"))
                            {
                                if (scheduleType == "Once")
                                {
                                    schedule_TaskSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.Once;
                                    schedule_TaskSettings.StartDate = this.dtpStartDate.Value.ToString();
                                }
                                else if (scheduleType == "At System startup")
                                {
                                    schedule_TaskSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.AtSystemStartup;
                                }
                                else if (scheduleType == "At Logon")
                                {
                                    schedule_TaskSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.AtLogon;
                                }
                                else if (scheduleType == "When idle")
                                {
                                    schedule_TaskSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.WhenIdle;
                                    schedule_TaskSettings.IdleInterval = int.Parse(this.numIdleMinutes.Value.ToString());
                                }
                            }
                            else
                            {
                                if (this.rdbDayOfMonth.Checked)
                                {
                                    schedule_TaskSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.OnDayOfMonth;
                                    schedule_TaskSettings.DayOfMonth = int.Parse(this.numDayOfMonth.Value.ToString());
                                }
                                else
                                {
                                    schedule_TaskSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.OnSelectedDayOfMonth;
                                    schedule_TaskSettings.WeekPart = (Pelvera.Windows.Application.Schedule.ScheduleTaskWeekPart)this.cmbWeekPart.SelectedIndex;
                                    schedule_TaskSettings.WeekDays = (Pelvera.Windows.Application.Schedule.ScheduleTaskWeekDays)this.cmbWeekDay.SelectedIndex;
                                }
                                schedule_TaskSettings.SelectedMonths = this.selectedMonths;
                            }
                        }
                        else
                        {
                            schedule_TaskSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.Weekly;
                            schedule_TaskSettings.WeeksInterval = int.Parse(this.numWeeksInterval.Value.ToString());
                            selectedWeekDays = string.Empty;
                            selectedWeekDays += this.chkSunday.Checked ? "Sunday" : "";
                            selectedWeekDays += this.chkMonday.Checked ? ((selectedWeekDays != string.Empty) ? " | " : "") + "Monday" : "";
                            selectedWeekDays += this.chkTuesday.Checked ? ((selectedWeekDays != string.Empty) ? " | " : "") + "Tuesday" : "";
                            selectedWeekDays += this.chkWednesday.Checked ? ((selectedWeekDays != string.Empty) ? " | " : "") + "Wednesday" : "";
                            selectedWeekDays += this.chkThursday.Checked ? ((selectedWeekDays != string.Empty) ? " | " : "") + "Thursday" : "";
                            selectedWeekDays += this.chkFriday.Checked ? ((selectedWeekDays != string.Empty) ? " | " : "") + "Friday" : "";
                            selectedWeekDays += this.chkSaturday.Checked ? ((selectedWeekDays != string.Empty) ? " | " : "") + "Saturday" : "";
                            schedule_TaskSettings.SelectedWeekDays = selectedWeekDays.ToUpper();
                        }
                    }
                    else
                    {
                        schedule_TaskSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.Daily;
                        schedule_TaskSettings.DaysInterval = int.Parse(this.numDaysInterval.Value.ToString());
                    }
                }
                switch (this.cboScheduleType.SelectedIndex)
                {
                    case 0:
                    case 1:
                    case 2:
                    case 3:
                        schedule_TaskSettings.StartTime = this.dtpStartTime.Value.ToString("HH:mm");
                        break;
                }
                if (this.isEditMode)
                {
                    Pelvera.Windows.Application.Schedule.ScheduleTaskSettings.DeleteScheduleTask(schedule_TaskSettings.ScheduleTaskName);
                }
                schedule_TaskSettings.SaveScheduleSettings();
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("ScheduleCreation", "CreateSchedule", ex.Message);
                throw;
            }
            return schedule_TaskSettings;
        }

        private void WriteScheduleSettingsXml(Pelvera.Windows.Application.Schedule.ScheduleTaskSettings settings)
        {
            try
            {
                string taskSettingsFolder = string.Empty;
                string configFolder = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", new object[]
                {
                    Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                    "SampleVendor",
                    "ExternalDataConnector",
                    "2x",
                    "Config"
                });
                if (!Directory.Exists(configFolder))
                {
                    Directory.CreateDirectory(configFolder);
                }
                string settingsFile = string.Format("{0}\\settings.xml", configFolder);
                if (!File.Exists(settingsFile))
                {
                    taskSettingsFolder = string.Format("{0}\\{1}\\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings");
                }
                else
                {
                    XDocument xdocument = XDocument.Load(settingsFile);
                    IEnumerable<XElement> enumerable = xdocument.Descendants("AppdataFolder");
                    using (IEnumerator<XElement> enumerator = enumerable.GetEnumerator())
                    {
                        while (enumerator.MoveNext())
                        {
                            XElement xelement = enumerator.Current;
                            try
                            {
                                taskSettingsFolder = string.Format("{0}\\{1}", xelement.Element("Location").Value, "TaskSettings");
                            }
                            catch (Exception ex2)
                            {
                                LogWriter.GetInstance().WriteToLog("frmSPDetails", "AppDataFolderRead", ex2.Message);
                            }
                        }
                    }
                }
                DataTable dataTable = new DataTable("ScheduleProperties");
                dataTable.Columns.Add("TaskName");
                dataTable.Columns.Add("EnableDefaultScheduleParameter");
                dataTable.Columns.Add("ScheduleTaskDescription");
                dataTable.Columns.Add("StopTaskIfStillRunning");
                dataTable.Columns.Add("RepeatedDuration");
                dataTable.Columns.Add("RepeatedCount");
                dataTable.Columns.Add("IsRepeated");
                dataTable.Columns.Add("HasEndDate");
                dataTable.Columns.Add("StartDate");
                dataTable.Columns.Add("IdleInterval");
                dataTable.Columns.Add("WeeksInterval");
                dataTable.Columns.Add("StartTime");
                dataTable.Columns.Add("DaysInterval");
                dataTable.Columns.Add("DayOfMonth");
                dataTable.Columns.Add("UserName");
                dataTable.Columns.Add("EnableSchedule");
                dataTable.Columns.Add("ScheduleTaskType");
                dataTable.Columns.Add("ScheduleParameter");
                dataTable.Columns.Add("ScheduleRunType");
                dataTable.Columns.Add("SelectedWeekDays");
                dataTable.Columns.Add("WeekDays");
                dataTable.Columns.Add("WeekPart");
                dataTable.Columns.Add("SelectedMonths");
                dataTable.Columns.Add("OptDayChecked");
                dataTable.Columns.Add("ScheduleType");
                DataRow dataRow = dataTable.NewRow();
                dataRow["TaskName"] = settings.ScheduleTaskName;
                dataRow["EnableDefaultScheduleParameter"] = settings.GetEnableDefaultScheduleParameter();
                dataRow["ScheduleTaskDescription"] = settings.ScheduleTaskDescription;
                dataRow["StopTaskIfStillRunning"] = settings.StopTaskIfStillRunning;
                dataRow["RepeatedDuration"] = settings.RepeatedDuration;
                dataRow["RepeatedCount"] = settings.RepeatedCount;
                dataRow["IsRepeated"] = settings.IsRepeated.ToString();
                dataRow["HasEndDate"] = settings.HasEndDate.ToString();
                dataRow["StartDate"] = settings.StartDate;
                dataRow["IdleInterval"] = settings.IdleInterval.ToString();
                dataRow["WeeksInterval"] = settings.WeeksInterval;
                dataRow["StartTime"] = settings.StartTime;
                dataRow["DaysInterval"] = settings.DaysInterval.ToString();
                dataRow["DayOfMonth"] = settings.DayOfMonth;
                dataRow["UserName"] = settings.UserName;
                dataRow["EnableSchedule"] = settings.EnableSchedule.ToString();
                dataRow["ScheduleTaskType"] = settings.ScheduleTaskType.ToString();
                dataRow["ScheduleParameter"] = settings.ScheduleParameter;
                dataRow["ScheduleRunType"] = settings.ScheduleRunType;
                dataRow["SelectedWeekDays"] = settings.SelectedWeekDays;
                dataRow["WeekDays"] = settings.WeekDays;
                dataRow["WeekPart"] = settings.WeekPart;
                dataRow["SelectedMonths"] = settings.SelectedMonths;
                dataRow["OptDayChecked"] = this.rdbDayOfMonth.Checked;
                dataRow["ScheduleType"] = this.cboScheduleType.Text;
                dataTable.Rows.Add(dataRow);
                dataTable.WriteXml(taskSettingsFolder + "\\" + this.txtConnectionName.Text.Trim() + "\\ScheduleDetails.xml");
            }
            catch (Exception ex3)
            {
                LogWriter.GetInstance().WriteToLog("frmSPDetails", "ScheduleSettingsXml", ex3.Message);
            }
        }
	}
}
