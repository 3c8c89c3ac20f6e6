/*
 * The runs of one connection (opened by the main window's History): each run folder the runners
 * write, TaskHistory\<task>\<run>\TaskHistory.xml for a scheduled task or
 * RunnowTasks\<task>\TaskHistory\<run>\TaskHistory.xml for a run-now task, is one row (start,
 * end, result and the record counts).
 */
using System;
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace ExternalConnector
{
    public class TaskHistory : Form
    {
        private DataGridView dgHistory;
        private Button btnClose;

        public TaskHistory(string taskName, string taskType, string scheduleType)
        {
            InitializeComponent();
            this.Text = string.Format("Task History - {0}", taskName);
            try
            {
                string historyPath = scheduleType == "schedule"
                    ? string.Format(@"{0}\{1}\{2}", ConnectorParent.AppDataPath(), "TaskHistory", taskName)
                    : string.Format(@"{0}\{1}\{2}\{3}", ConnectorParent.AppDataPath(), "RunnowTasks", taskName, "TaskHistory");
                DataTable runs = new DataTable("TaskHistory");
                if (Directory.Exists(historyPath))
                {
                    string[] dirs = Directory.GetDirectories(historyPath);
                    Array.Sort(dirs);
                    foreach (string dir in dirs)
                    {
                        string file = string.Format(@"{0}\{1}.xml", dir, "TaskHistory");
                        if (File.Exists(file))
                        {
                            DataSet run = new DataSet();
                            run.ReadXml(file);
                            if (run.Tables.Count > 0)
                                runs.Merge(run.Tables[0]);
                        }
                    }
                }
                dgHistory.DataSource = runs;
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("TaskHistory", "TaskHistory()", ex.Message);
            }
        }

        private void InitializeComponent()
        {
            this.dgHistory = new DataGridView();
            this.btnClose = new Button();
            this.dgHistory.Dock = DockStyle.Top;
            this.dgHistory.Size = new Size(760, 330);
            this.dgHistory.ReadOnly = true;
            this.dgHistory.AllowUserToAddRows = false;
            this.dgHistory.AllowUserToDeleteRows = false;
            this.dgHistory.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells;
            this.btnClose.DialogResult = DialogResult.Cancel;
            this.btnClose.Location = new Point(675, 340);
            this.btnClose.Size = new Size(75, 23);
            this.btnClose.Text = "Close";
            this.CancelButton = this.btnClose;
            this.ClientSize = new Size(760, 375);
            this.Controls.Add(this.dgHistory);
            this.Controls.Add(this.btnClose);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
        }
    }
}
