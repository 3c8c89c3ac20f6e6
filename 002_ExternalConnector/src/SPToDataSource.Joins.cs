/*
 * SPToDataSource: the names its pieces call that stand in the class under other names, the state
 * they share, and what existed nowhere: the Finish step, the schedule-type panels, the table list
 * of an edited task.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Security;
using System.Windows.Forms;
using Pelvera.Common.Logger;
using Pelvera.Windows.Application.Logging;

namespace ExternalConnector
{
    public partial class SPToDataSource
    {
        private string _fldTypeAsString, _commonDocumentsFolder, _logFolder, _logPath, _historyPath, _treeSelectedNode, _queryStatement, _connectionString, _evalUrl, _dataBaseName;
        private PublishAuthTypes _authSettings;
        private bool _isEditMode, _isSiteValid;
        private int _nodeIndex;
        private GetXmlDetails _taskDetails;
        private static CookieCollection claimsCookies;
        private static string cookieString;
        private string _selectedMonths;
        private string months { get { return _selectedMonths; } }
        private bool runNowTask;
        private string TaskFolder { get { return runNowTask ? "RunnowTasks" : "TaskSettings"; } }
        private LogManager LogHandler { get { return LogManager.GetInstance(); } }

        private bool PreviousTabExit(int tab) { return fldsValidation(tab); }
        private string getdatabasename(string driver) { return getConnectionString(driver); }
        private string GetODBCConnStr(string driver) { return getConnectionString(driver); }
        private string odbcConnectionString(string driver) { return getConnectionString(driver); }
        private string ValidateMappings() { return Tab7_ValidateColumnMappings(); }
        private GetXmlDetails GetTaskDetails(string taskname) { return DisplaySelected(taskname); }
        private void DisplayScheduleDetails(GetScheduleDetails e) { LoadScheduleDetails(e); }
        private List<ColumnMapping> LoadSavedMappings(string tId) { return LoadMappingDetails(tId); }
        private string FrmSelectTaskLocation() { return PathQuery(); }
        private void ConnectionWizard() { UnAuthenticated(); }

        /// <summary>Finish: after the last page's question, saves the connection as the trigger chosen.</summary>
        private void FinishButton_Click(object sender, EventArgs e)
        {
            if (PreviousTabExit(tabControlWizard.SelectedIndex))
            {
                StartAndScheduleTask();
            }
        }

        /// <summary>
        /// Run now: the connection goes to RunnowTasks\name\ and the run-now runner copies the list;
        /// schedule: it goes to TaskSettings\name\ with its schedule, registered for EDCTaskRunner.
        /// </summary>
        private void StartAndScheduleTask()
        {
            runNowTask = rdbRunNow.Checked;
            TaskScheduler();
        }

        /// <summary>
        /// The copy of the list into the data source: the run-now runner (TempTaskRunner, task type sptodb)
        /// copies it as the task just saved under RunnowTasks describes.
        /// </summary>
        private void CopyListToDataSource(string url, string authType, string userName, string lstName, OneClickDataGrid mappings, string tableName, string password)
        {
            new TempTaskRunner(txt_ConnName_Task.Text.Trim()).Show();
        }

        /// <summary>Edit mode: lists the tables of the saved database and keeps the saved table chosen.</summary>
        private void getselectedtableentities()
        {
            string savedTable = cmbTableName.Text;
            if ((cmbDatabaseType.SelectedIndex == 0 || cmbDatabaseType.SelectedIndex == 4) && cmbDatabaseName.Text != "" && txtDataSource.Text != "")
            {
                Tables_DropDown(cmbTableName, EventArgs.Empty);
            }
            cmbTableName.Text = savedTable;
        }

        private void ScheduleType_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                pnldaily.Visible = cmbScheduleType.Text == "Daily";
                pnlweekly.Visible = cmbScheduleType.Text == "Weekly";
                pnlmonthly.Visible = cmbScheduleType.Text == "Monthly";
                pnlonce.Visible = cmbScheduleType.Text == "Once";
                pnlwhenidle.Visible = cmbScheduleType.Text == "When idle";
                dtpStartTime.Enabled = cmbScheduleType.SelectedIndex <= 3;
            }
            catch (Exception ex)
            {
                LogHandler.WriteToLog("SPToDataSource", "ScheduleType_SelectedIndexChanged", ex.Message);
            }
        }
    }

    /// <summary>Names under which SPToDataSource's pieces reach the one logger.</summary>
    public class Util
    {
        private static readonly Util instance = new Util();
        public static Util getInstance() { return instance; }
        public void WriteToLog(string module, string method, string message) { LogManager.GetInstance().WriteToLog(module, method, message); }
    }

    public class AppLogger
    {
        public void WriteToLog(string module, string method, string message) { LogManager.GetInstance().WriteToLog(module, method, message); }
    }

    public static class ManagingLogs { public static LogManager GetInstance() { return LogManager.GetInstance(); } }

    public static class Utilities
    {
        public static LogManager LogService() { return LogManager.GetInstance(); }
        public static void SetLogFileType(LogFileType fileType) { LogManager.SetLogFileType(fileType); }
    }
}
