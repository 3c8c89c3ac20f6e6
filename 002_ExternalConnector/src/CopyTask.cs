/*
 * Copy of a saved connection (opened by the main window's Copy): asks the new name, copies the
 * task's files into a folder of that name beside it (TaskSettings or RunnowTasks; the run history
 * stays behind), renames <task>.xml and, for a scheduled task, registers the copy's schedule as
 * its ScheduleDetails.xml describes it, run as the account the user gives.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Xml.Linq;
using Pelvera.Windows.Application.Schedule;

namespace ExternalConnector
{
    public class CopyTask : Form
    {
        private Label label1;
        private TextBox txtTaskName;
        private Button btnOk;
        private Button btnCancel;
        private string taskName;
        private int isInteractive;

        public CopyTask(string taskName, int isInteractive)
        {
            InitializeComponent();
            this.taskName = taskName;
            this.isInteractive = isInteractive;
            txtTaskName.Text = "Copy of " + taskName;
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            try
            {
                string name = txtTaskName.Text.Trim();
                if (name == string.Empty)
                {
                    MessageBox.Show("Connection name cannot be empty", "Copy Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return;
                }
                string root = string.Format(@"{0}\{1}", ConnectorParent.AppDataPath(), isInteractive == 1 ? "RunnowTasks" : "TaskSettings");
                string target = string.Format(@"{0}\{1}", root, name);
                if (Directory.Exists(target))
                {
                    MessageBox.Show("Connection with the same name already exists. Create a connection with an unique name", "Copy Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return;
                }
                ScheduleTaskCredentials credentials = null;
                if (isInteractive == 0)
                {
                    credentials = new ScheduleTaskCredentials();
                    if (credentials.ShowDialog() != DialogResult.OK)
                        return;
                }
                Directory.CreateDirectory(target);
                foreach (string file in Directory.GetFiles(string.Format(@"{0}\{1}", root, taskName)))
                {
                    string fileName = Path.GetFileName(file);
                    File.Copy(file, string.Format(@"{0}\{1}", target, fileName == taskName + ".xml" ? name + ".xml" : fileName));
                }
                if (isInteractive == 0)
                {
                    CreateSchedule(target, name, credentials.taskUser, credentials.taskPass);
                }
                DialogResult = DialogResult.OK;
                Close();
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("CopyTask", "btnOk_Click()", ex.Message);
            }
        }

        /// <summary>The copy's ScheduleDetails.xml renamed to it, and its schedule registered under the new name.</summary>
        private void CreateSchedule(string taskFolder, string name, string userName, string password)
        {
            try
            {
                GetScheduleDetails GetScheduleValues = new GetScheduleDetails();
                string description = string.Empty;
                string file = string.Format(@"{0}\{1}.xml", taskFolder, "ScheduleDetails");
                XDocument schedulexdoc = XDocument.Load(file);
                foreach (XElement element in schedulexdoc.Descendants("ScheduleProperties"))
                {
                    element.SetElementValue("TaskName", name);
                    element.SetElementValue("ScheduleParameter", name);
                    element.SetElementValue("UserName", userName);
                    description = (string)element.Element("ScheduleTaskDescription") ?? string.Empty;
                    GetScheduleValues.ScheduleRunType = (string)element.Element("ScheduleRunType");
                    GetScheduleValues.StartDate = (string)element.Element("StartDate");
                    GetScheduleValues.StartTime = (string)element.Element("StartTime");
                    GetScheduleValues.DaysInterval = (string)element.Element("DaysInterval");
                    GetScheduleValues.WeeksInterval = (string)element.Element("WeeksInterval");
                    GetScheduleValues.SelectedWeekDays = (string)element.Element("SelectedWeekDays");
                    GetScheduleValues.DayOfMonth = (string)element.Element("DayOfMonth");
                    GetScheduleValues.WeekPart = (string)element.Element("WeekPart");
                    GetScheduleValues.WeekDays = (string)element.Element("WeekDays");
                    GetScheduleValues.SelectedMonths = (string)element.Element("SelectedMonths");
                    GetScheduleValues.IdleInterval = (string)element.Element("IdleInterval");
                    GetScheduleValues.StopTaskIfStillRunning = (string)element.Element("StopTaskIfStillRunning");
                }
                schedulexdoc.Save(file);

                ScheduleTaskSettings.SetScheduleTaskSettings(Application.StartupPath + "\\EDCTaskRunner.exe");
                ScheduleTaskSettings.SetScheduleTaskSettings("EDCSCHEDULEMGR.JobScheduler", "EDCScheduleMgrLIB_1286");
                ScheduleTaskSettings ScheduleSettings = new ScheduleTaskSettings();
                ScheduleSettings.ScheduleTaskName = name;
                ScheduleSettings.ScheduleTaskDescription = description;
                ScheduleSettings.UserName = userName;
                ScheduleSettings.Password = password;
                ScheduleSettings.EnableSchedule = true;
                ScheduleSettings.ScheduleRunType = (ScheduleTaskRunType)Enum.Parse(typeof(ScheduleTaskRunType), GetScheduleValues.ScheduleRunType);
                ScheduleSettings.StartDate = GetScheduleValues.StartDate ?? string.Empty;
                ScheduleSettings.StartTime = GetScheduleValues.StartTime ?? string.Empty;
                ScheduleSettings.DaysInterval = Number(GetScheduleValues.DaysInterval);
                ScheduleSettings.WeeksInterval = Number(GetScheduleValues.WeeksInterval);
                ScheduleSettings.SelectedWeekDays = GetScheduleValues.SelectedWeekDays ?? string.Empty;
                ScheduleSettings.DayOfMonth = Number(GetScheduleValues.DayOfMonth);
                if (!string.IsNullOrEmpty(GetScheduleValues.WeekPart))
                    ScheduleSettings.WeekPart = (ScheduleTaskWeekPart)Enum.Parse(typeof(ScheduleTaskWeekPart), GetScheduleValues.WeekPart);
                if (!string.IsNullOrEmpty(GetScheduleValues.WeekDays))
                    ScheduleSettings.WeekDays = (ScheduleTaskWeekDays)Enum.Parse(typeof(ScheduleTaskWeekDays), GetScheduleValues.WeekDays);
                ScheduleSettings.SelectedMonths = GetScheduleValues.SelectedMonths ?? string.Empty;
                ScheduleSettings.IdleInterval = Number(GetScheduleValues.IdleInterval);
                ScheduleSettings.StopTaskIfStillRunning = string.Equals(GetScheduleValues.StopTaskIfStillRunning, "true", StringComparison.OrdinalIgnoreCase);
                ScheduleSettings.SaveScheduleSettings();
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("CopyTask", "CreateSchedule()", ex.Message);
            }
        }

        private static int Number(string text)
        {
            int number;
            int.TryParse(text, out number);
            return number;
        }

        private void InitializeComponent()
        {
            this.label1 = new Label();
            this.txtTaskName = new TextBox();
            this.btnOk = new Button();
            this.btnCancel = new Button();
            this.label1.AutoSize = true;
            this.label1.Location = new Point(12, 15);
            this.label1.Text = "New connection name:";
            this.txtTaskName.Location = new Point(140, 12);
            this.txtTaskName.Size = new Size(220, 20);
            this.btnOk.Location = new Point(204, 44);
            this.btnOk.Size = new Size(75, 23);
            this.btnOk.Text = "&OK";
            this.btnOk.Click += new EventHandler(this.btnOk_Click);
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(285, 44);
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.Text = "&Cancel";
            this.AcceptButton = this.btnOk;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(384, 80);
            this.Controls.AddRange(new Control[] { this.label1, this.txtTaskName, this.btnOk, this.btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Copy Connection";
        }
    }
}
