/*
 * Runs a three-page cleanup wizard in which the Next and Back handlers move a HeaderlessTabControl
 * between three pages: a welcome page, an options page with three check boxes and a confirmation
 * page. Finish does the work only when no process named ExternalConnector or EDCTaskRunner exists.
 * The connections option calls CleanupTasks, CleanupRunNowInstances and CleanupTasksHistory in
 * that order, the profiles option removes every name ProfileManager lists, and the uninstall
 * option deletes the shared Config folder and starts MsiExec. All three cleanup methods find the
 * data root the same way: from the Location of AppdataFolder elements in settings.xml under the
 * common application data Config folder, or from a fixed folder under common documents when that
 * file is missing. Almost every step swallows its exceptions, so a failure leaves files behind
 * without any message.
 */
using ExternalConnector;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using TaskCleaner.Controls;
using Pelvera.Windows.Application.Schedule;

namespace TaskCleaner
{
    public class frmUninstaller : Form
    {
        /// <summary>
        /// Builds the three-page layout. Only Back, Next, Finish and Cancel get click handlers, and
        /// Back and Finish start disabled, so the first page offers only Next and Cancel.
        /// </summary>
        void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmUninstaller));
            panel1 = new Panel();
            label3 = new Label();
            label2 = new Label();
            panel2 = new Panel();
            btnBack = new Button();
            btnNext = new Button();
            btnFinish = new Button();
            btnCancel = new Button();
            panel3 = new Panel();
            tabControl1 = new HeaderlessTabControl();
            tabPage1 = new TabPage();
            label7 = new Label();
            label6 = new Label();
            label5 = new Label();
            label4 = new Label();
            label1 = new Label();
            tabPage2 = new TabPage();
            label11 = new Label();
            chkUninstall = new CheckBox();
            label10 = new Label();
            chkUserProfile = new CheckBox();
            label8 = new Label();
            chkAllTasks = new CheckBox();
            tabPage3 = new TabPage();
            label12 = new Label();

            panel1.SuspendLayout();
            panel2.SuspendLayout();
            panel3.SuspendLayout();
            tabControl1.SuspendLayout();
            tabPage1.SuspendLayout();
            tabPage2.SuspendLayout();
            tabPage3.SuspendLayout();
            SuspendLayout();
            //
            // panel1
            //
            panel1.BackColor = System.Drawing.Color.WhiteSmoke;
            panel1.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("panel1.BackgroundImage")));
            panel1.BorderStyle = BorderStyle.FixedSingle;
            panel1.Controls.Add(label3);
            panel1.Controls.Add(label2);
            panel1.Dock = DockStyle.Top;
            panel1.Location = new System.Drawing.Point(0, 0);
            panel1.Name = "panel1";
            panel1.Size = new System.Drawing.Size(651, 72);
            panel1.TabIndex = 0;
            //
            // label3
            //
            label3.AutoSize = true;
            label3.BackColor = System.Drawing.Color.Transparent;
            label3.Location = new System.Drawing.Point(29, 36);
            label3.Name = "label3";
            label3.Size = new System.Drawing.Size(468, 13);
            label3.TabIndex = 1;
            label3.Text = "This wizard helps you to cleanup and uninstall External Data Connector for SharePoint completely.";
            //
            // label2
            //
            label2.AutoSize = true;
            label2.BackColor = System.Drawing.Color.Transparent;
            label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            label2.Location = new System.Drawing.Point(3, 9);
            label2.Name = "label2";
            label2.Size = new System.Drawing.Size(524, 18);
            label2.TabIndex = 0;
            label2.Text = "Welcome to External Data Connector for SharePoint uninstall wizard";
            //
            // panel2
            //
            panel2.BackColor = System.Drawing.SystemColors.Control;
            panel2.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("panel2.BackgroundImage")));
            panel2.BorderStyle = BorderStyle.FixedSingle;
            panel2.Controls.Add(btnBack);
            panel2.Controls.Add(btnNext);
            panel2.Controls.Add(btnFinish);
            panel2.Controls.Add(btnCancel);
            panel2.Dock = DockStyle.Bottom;
            panel2.Location = new System.Drawing.Point(0, 330);
            panel2.Name = "panel2";
            panel2.Size = new System.Drawing.Size(651, 45);
            panel2.TabIndex = 0;
            //
            // btnBack
            //
            btnBack.Enabled = false;
            btnBack.Location = new System.Drawing.Point(321, 10);
            btnBack.Name = "btnBack";
            btnBack.Size = new System.Drawing.Size(75, 23);
            btnBack.TabIndex = 4;
            btnBack.Text = "&Back";
            btnBack.UseVisualStyleBackColor = true;
            btnBack.Click += btnBack_Click;
            //
            // btnNext
            //
            btnNext.Location = new System.Drawing.Point(402, 10);
            btnNext.Name = "btnNext";
            btnNext.Size = new System.Drawing.Size(75, 23);
            btnNext.TabIndex = 3;
            btnNext.Text = "&Next";
            btnNext.UseVisualStyleBackColor = true;
            btnNext.Click += btnNext_Click;
            //
            // btnFinish
            //
            btnFinish.Enabled = false;
            btnFinish.Location = new System.Drawing.Point(483, 10);
            btnFinish.Name = "btnFinish";
            btnFinish.Size = new System.Drawing.Size(75, 23);
            btnFinish.TabIndex = 2;
            btnFinish.Text = "&Finish";
            btnFinish.UseVisualStyleBackColor = true;
            btnFinish.Click += btnFinish_Click;
            //
            // btnCancel
            //
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.Location = new System.Drawing.Point(564, 10);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new System.Drawing.Size(75, 23);
            btnCancel.TabIndex = 1;
            btnCancel.Text = "&Cancel";
            btnCancel.UseVisualStyleBackColor = true;
            btnCancel.Click += btnCancel_Click;
            //
            // panel3
            //
            panel3.BorderStyle = BorderStyle.FixedSingle;
            panel3.Controls.Add(tabControl1);
            panel3.Dock = DockStyle.Fill;
            panel3.Location = new System.Drawing.Point(0, 72);
            panel3.Name = "panel3";
            panel3.Size = new System.Drawing.Size(651, 258);
            panel3.TabIndex = 0;
            //
            // tabControl1
            //
            tabControl1.Controls.Add(tabPage1);
            tabControl1.Controls.Add(tabPage2);
            tabControl1.Controls.Add(tabPage3);
            tabControl1.Dock = DockStyle.Fill;
            tabControl1.Location = new System.Drawing.Point(0, 0);
            tabControl1.Name = "tabControl1";
            tabControl1.SelectedIndex = 0;
            tabControl1.Size = new System.Drawing.Size(649, 256);
            tabControl1.TabIndex = 0;
            //
            // tabPage1
            //
            tabPage1.BackColor = System.Drawing.Color.WhiteSmoke;
            tabPage1.Controls.Add(label7);
            tabPage1.Controls.Add(label6);
            tabPage1.Controls.Add(label5);
            tabPage1.Controls.Add(label4);
            tabPage1.Controls.Add(label1);
            tabPage1.Location = new System.Drawing.Point(4, 22);
            tabPage1.Name = "tabPage1";
            tabPage1.Padding = new Padding(3);
            tabPage1.Size = new System.Drawing.Size(641, 230);
            tabPage1.TabIndex = 0;
            tabPage1.Text = "0";
            //
            // label7
            //
            label7.AutoSize = true;
            label7.Location = new System.Drawing.Point(74, 120);
            label7.Name = "label7";
            label7.Size = new System.Drawing.Size(252, 13);
            label7.TabIndex = 10;
            label7.Text = "* Cleanup Stored Profiles created by profile manager";
            //
            // label6
            //
            label6.AutoSize = true;
            label6.Location = new System.Drawing.Point(74, 97);
            label6.Name = "label6";
            label6.Size = new System.Drawing.Size(91, 13);
            label6.TabIndex = 9;
            label6.Text = "* Cleanup log files";
            //
            // label5
            //
            label5.AutoSize = true;
            label5.Location = new System.Drawing.Point(74, 74);
            label5.Name = "label5";
            label5.Size = new System.Drawing.Size(356, 13);
            label5.TabIndex = 8;
            label5.Text = "* Cleanup scheduled connections, temporary connections and their history";
            //
            // label4
            //
            label4.AutoSize = true;
            label4.Location = new System.Drawing.Point(40, 49);
            label4.Name = "label4";
            label4.Size = new System.Drawing.Size(130, 13);
            label4.TabIndex = 7;
            label4.Text = "Using this wizard you can:";
            //
            // label1
            //
            label1.AutoSize = true;
            label1.Location = new System.Drawing.Point(14, 18);
            label1.Name = "label1";
            label1.Size = new System.Drawing.Size(599, 13);
            label1.TabIndex = 6;
            label1.Text = "This wizard will guide you through the steps to cleanup the files created by External Data Connector for SharePoint application";
            //
            // tabPage2
            //
            tabPage2.BackColor = System.Drawing.Color.WhiteSmoke;
            tabPage2.Controls.Add(label11);
            tabPage2.Controls.Add(chkUninstall);
            tabPage2.Controls.Add(label10);
            tabPage2.Controls.Add(chkUserProfile);
            tabPage2.Controls.Add(label8);
            tabPage2.Controls.Add(chkAllTasks);
            tabPage2.Location = new System.Drawing.Point(4, 22);
            tabPage2.Name = "tabPage2";
            tabPage2.Padding = new Padding(3);
            tabPage2.Size = new System.Drawing.Size(641, 230);
            tabPage2.TabIndex = 1;
            tabPage2.Text = "1";
            //
            // label11
            //
            label11.AutoSize = true;
            label11.Location = new System.Drawing.Point(45, 139);
            label11.Name = "label11";
            label11.Size = new System.Drawing.Size(400, 13);
            label11.TabIndex = 1;
            label11.Text = "Remove all application files and uninstall External Data Connector from the machine";
            //
            // chkUninstall
            //
            chkUninstall.AutoSize = true;
            chkUninstall.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            chkUninstall.Location = new System.Drawing.Point(28, 112);
            chkUninstall.Name = "chkUninstall";
            chkUninstall.Size = new System.Drawing.Size(284, 17);
            chkUninstall.TabIndex = 1;
            chkUninstall.Text = "Uninstall External Data Connector application";
            chkUninstall.UseVisualStyleBackColor = true;
            //
            // label10
            //
            label10.AutoSize = true;
            label10.Location = new System.Drawing.Point(45, 87);
            label10.Name = "label10";
            label10.Size = new System.Drawing.Size(377, 13);
            label10.TabIndex = 5;
            label10.Text = "Remove all stored profiles created by External Data Connector Profile Manager";
            //
            // chkUserProfile
            //
            chkUserProfile.AutoSize = true;
            chkUserProfile.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            chkUserProfile.Location = new System.Drawing.Point(28, 64);
            chkUserProfile.Name = "chkUserProfile";
            chkUserProfile.Size = new System.Drawing.Size(184, 17);
            chkUserProfile.TabIndex = 4;
            chkUserProfile.Text = "Cleanup stored user profiles";
            chkUserProfile.UseVisualStyleBackColor = true;
            //
            // label8
            //
            label8.AutoSize = true;
            label8.Location = new System.Drawing.Point(45, 39);
            label8.Name = "label8";
            label8.Size = new System.Drawing.Size(417, 13);
            label8.TabIndex = 1;
            label8.Text = "Cleanup all connections and History information maintained by External Data Connector";
            //
            // chkAllTasks
            //
            chkAllTasks.AutoSize = true;
            chkAllTasks.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            chkAllTasks.Location = new System.Drawing.Point(28, 12);
            chkAllTasks.Name = "chkAllTasks";
            chkAllTasks.Size = new System.Drawing.Size(315, 17);
            chkAllTasks.TabIndex = 0;
            chkAllTasks.Text = "Cleanup all connections and their history instances";
            chkAllTasks.UseVisualStyleBackColor = true;
            //
            // tabPage3
            //
            tabPage3.BackColor = System.Drawing.Color.WhiteSmoke;
            tabPage3.Controls.Add(label12);
            tabPage3.Location = new System.Drawing.Point(4, 22);
            tabPage3.Name = "tabPage3";
            tabPage3.Size = new System.Drawing.Size(641, 230);
            tabPage3.TabIndex = 2;
            tabPage3.Text = "2";
            //
            // label12
            //
            label12.AutoSize = true;
            label12.Location = new System.Drawing.Point(8, 15);
            label12.Name = "label12";
            label12.Size = new System.Drawing.Size(532, 13);
            label12.TabIndex = 0;
            label12.Text = "Click \'Finish\' button to proceed with the cleanup process or click \'Cancel\' button to terminate the uninstall wizard";
            //
            // frmUninstaller
            //
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            CancelButton = btnCancel;
            ClientSize = new System.Drawing.Size(651, 375);
            Controls.Add(panel3);
            Controls.Add(panel2);
            Controls.Add(panel1);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmUninstaller";
            ShowIcon = false;
            StartPosition = FormStartPosition.CenterScreen;
            Text = "External Data Connector for SharePoint Uninstall Wizard";
            panel1.ResumeLayout(false);
            panel1.PerformLayout();
            panel2.ResumeLayout(false);
            panel3.ResumeLayout(false);
            tabControl1.ResumeLayout(false);
            tabPage1.ResumeLayout(false);
            tabPage1.PerformLayout();
            tabPage2.ResumeLayout(false);
            tabPage2.PerformLayout();
            tabPage3.ResumeLayout(false);
            tabPage3.PerformLayout();
            ResumeLayout(false);

        }

        private Panel panel1;
        private Label label3;
        private Label label2;
        private Panel panel2;
        private Panel panel3;
        private HeaderlessTabControl tabControl1;
        private TabPage tabPage1;
        private TabPage tabPage2;
        private TabPage tabPage3;
        private Label label7;
        private Label label6;
        private Label label5;
        private Label label4;
        private Label label1;
        private Label label11;
        /// <summary>
        /// chkAllTasks, chkUserProfile and chkUninstall are read twice: by btnNext_Click to decide
        /// whether page 1 may be left, and by btnFinish_Click to choose which cleanup steps run.
        /// </summary>
        private CheckBox chkUninstall;
        private Label label10;
        private CheckBox chkUserProfile;
        private Label label8;
        private CheckBox chkAllTasks;
        private Label label12;
        private Button btnCancel;
        private Button btnFinish;
        private Button btnNext;
        private Button btnBack;
        #region Fields

        /// <summary>
        /// InitializeComponent never assigns this, so it stays null and Dispose reaches only the
        /// base call.
        /// </summary>
        private IContainer components = null;
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null) {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion


        /// <summary>
        /// Allows one wizard per Windows session: processes with this process's name are counted
        /// only when their SessionId matches, so copies running in other sessions do not block it.
        /// </summary>
        public frmUninstaller()
        {
            try
            {
                int sessionId = Process.GetCurrentProcess().SessionId;
                var processCollection = from Process proName in
                                        Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName)
                                        where proName.SessionId == Process.GetCurrentProcess().SessionId
                                        select proName;
                // The count includes this process, so more than one means another copy already
                // runs in this session; in that case the controls are never built.
                if (processCollection.ToArray().Length > 1)
                {
                    Close();
                }
                else
                {
                    InitializeComponent();
                }
            }
            catch (Exception ex)
            {
                // The error is shown and not rethrown, so Main still receives the form and runs
                // it.
                MessageBox.Show(ex.Message, "Uninstaller", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        /// <summary>
        /// btnCancel is also the form's CancelButton, so pressing Escape reaches this Close as
        /// well.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            try
            {
                Close();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Sets the buttons for the page being moved to. All three are cleared first, then each
        /// branch enables the ones that page needs, and the index advances only when
        /// isTabIndexChanged is set.
        /// </summary>
        private void btnNext_Click(object sender, EventArgs e)
        {
            try
            {
                bool isTabIndexChanged = false;
                btnBack.Enabled = false;
                btnNext.Enabled = false;
                btnFinish.Enabled = false;

                // Page 0 to page 1: the options page gets both Back and Next.
                if (tabControl1.SelectedIndex == 0)
                {
                    btnNext.Enabled = true;
                    btnBack.Enabled = true;
                    isTabIndexChanged = true;
                }
                else if (tabControl1.SelectedIndex == 1)
                {
                    // Leaving the options page needs at least one checked option. Finish then
                    // replaces Next, so the last page can only go back, finish or cancel.
                    if (chkAllTasks.Checked || chkUninstall.Checked || chkUserProfile.Checked)
                    {
                        btnBack.Enabled = true;
                        btnFinish.Enabled = true;
                        isTabIndexChanged = true;
                    }
                    else
                    {
                        // With nothing checked the page stays where it is, and its Back and Next
                        // buttons are restored before the warning appears.
                        btnNext.Enabled = true;
                        btnBack.Enabled = true;
                        isTabIndexChanged = false;
                        MessageBox.Show("Select at least one cleanup option to proceed", "External Data Connector Uninstall Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }
                if (isTabIndexChanged)
                {
                    tabControl1.SelectedIndex = tabControl1.SelectedIndex + 1;
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Like btnNext_Click, this sets the buttons for the destination page before lowering the
        /// index. From page 2 to page 1 both Back and Next are enabled; from page 1 to page 0 only
        /// Next is.
        /// </summary>
        private void btnBack_Click(object sender, EventArgs e)
        {
            try
            {
                btnBack.Enabled = false;
                btnNext.Enabled = false;
                btnFinish.Enabled = false;
                if (tabControl1.SelectedIndex == 0)
                {
                    btnNext.Enabled = true;
                }
                else if (tabControl1.SelectedIndex == 1)
                {
                    btnBack.Enabled = false;
                    btnNext.Enabled = true;
                }
                else
                {
                    btnNext.Enabled = true;
                    btnBack.Enabled = true;
                }
                tabControl1.SelectedIndex = tabControl1.SelectedIndex - 1;
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// GetProcessesByName sees every session on the machine, so a running ExternalConnector or
        /// EDCTaskRunner in any session blocks the whole cleanup, unlike the constructor's
        /// per-session check.
        /// </summary>
        private void btnFinish_Click(object sender, EventArgs e)
        {
            try
            {
                Process[] connectorProcessCollection = Process.GetProcessesByName("ExternalConnector");
                Process[] connectorProcessCollectionOnSchedule = Process.GetProcessesByName("EDCTaskRunner");
                if (connectorProcessCollection.Length == 0 && connectorProcessCollectionOnSchedule.Length == 0)
                {
                    if (chkAllTasks.Checked)
                    {
                        // Order matters: CleanupTasksHistory deletes the whole data root, so the
                        // two earlier calls must first read the TaskSettings and RunnowTasks
                        // subfolder names. Otherwise the per-connection ScheduleTaskSettings calls
                        // in CleanupTasks would find no folders and never run.
                        CleanupTasks();
                        CleanupRunNowInstances();
                        CleanupTasksHistory();
                    }
                    if (chkUserProfile.Checked)
                    {
                        // Each name GetProfiles returns is passed to Remove in turn, iterating
                        // over a list copy of the array.
                        ProfileManager profileManager = new ProfileManager();
                        string[] profiles = profileManager.GetProfiles();
                        if (profiles.Length > 0)
                        {
                            foreach (string profileName in profiles.ToList())
                            {
                                profileManager.Remove(profileName);
                            }
                        }
                    }
                    if (chkUninstall.Checked)
                    {
                        try
                        {
                            try
                            {
                                // Deletes the Config folder that holds settings.xml, which is why
                                // it comes after the connection cleanup: those methods read that
                                // file to locate the data root.
                                if (Directory.Exists(
                                            string.Format(@"{0}\{1}\{2}\\{3}\\{4}",
                                            Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                                            "Pelvera", "ExternalDataConnector", "2x",
                                            "Config")))
                                {
                                    Directory.Delete(string.Format(@"{0}\{1}\{2}\\{3}\\{4}",
                                        Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                                        "Pelvera", "ExternalDataConnector", "2x",
                                        "Config"), true);
                                }
                                // The form is disposed once MsiExec has started, so a start that
                                // fails is shown over a wizard that stays open. MsiExec's /x removes
                                // the package named by the braced product code and /qr shows a
                                // reduced interface; Close is not called on this path.
                                Process.Start("MsiExec.exe", "/x  {C15582A5-AA3A-4B08-8BDF-DCF1CCCF7E82} /qr");
                                Dispose(true);
                            }
                            catch (Exception exception)
                            {
                                MessageBox.Show(exception.Message, "External Data Connector Uninstall Wizard", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            }
                        }
                        catch (Exception exception1)
                        {
                        }
                    }
                    // Without the uninstall option the wizard closes once cleanup ends. Cleanup
                    // failures do not stop it, so it closes even when files remain.
                    if (!chkUninstall.Checked)
                    {
                        Close();
                    }
                }
                else
                {
                    MessageBox.Show("External Data Connector Uninstall Wizard is unable to proceed as the application is running currently. Close all the application instances and try again.", "External Data Connector Uninstall Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }

            }
            catch (Exception exception)
            {
                MessageBox.Show(exception.Message, "External Data Connector Uninstall Wizard", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        #region Private methods
        /// <summary>
        /// For each connection folder under TaskSettings, makes three ScheduleTaskSettings calls
        /// and then deletes that connection's settings and history folders. Afterwards the
        /// TaskSettings and TaskHistory folders themselves are removed.
        /// </summary>
        private void CleanupTasks()
        {
            try
            {
                string taskFolderPath = string.Empty;
                string taskHistoryFolderPath = string.Empty;
                string taskFolderPathCommon = string.Empty;
                string taskSubFolderPath = string.Empty;
                string systemConfigXmlFolder = string.Format(@"{0}\{1}\{2}\{3}\{4}",
                    Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                    "Pelvera", "ExternalDataConnector", "2x",
                    "Config");
                // Creating the folder here leaves an empty Config folder behind when none existed,
                // even though only settings.xml inside it is read.
                if (!Directory.Exists(systemConfigXmlFolder))
                {
                    Directory.CreateDirectory(systemConfigXmlFolder);
                }
                string systemConfigFilePath = systemConfigXmlFolder + @"\settings.xml";
                // Without settings.xml the defaults lie under common documents:
                // ExternalDataConnector2x\TaskSettings for settings and ExternalDataConnector2x as
                // the root.
                if (!File.Exists(systemConfigFilePath))
                {
                    taskFolderPath = string.Format(@"{0}\{1}\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings");
                    taskFolderPathCommon = string.Format(@"{0}\{1}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x");
                }
                else
                {
                    XDocument xmlDetails = XDocument.Load(systemConfigFilePath);
                    IEnumerable<XElement> nodes = xmlDetails.Descendants("AppdataFolder");
                    // Every AppdataFolder element overwrites both paths, so the last one with a
                    // Location wins. When an element lacks Location, Element returns null, the
                    // Value read throws, and the paths from earlier elements stay. Example:
                    // Location D:\EDC gives D:\EDC\TaskSettings and root D:\EDC.
                    foreach (XElement systemEle in nodes)
                    {
                        try//Location
                        {
                            taskFolderPath = string.Format(@"{0}\{1}", systemEle.Element("Location").Value, "TaskSettings");
                            taskFolderPathCommon = string.Format(@"{0}", systemEle.Element("Location").Value);
                        }
                        catch (Exception exception)
                        {
                        }
                    }
                }

                string[] taskListCollection = null;
                if (Directory.Exists(taskFolderPath))
                {
                    taskListCollection = Directory.GetDirectories(taskFolderPath);
                }
                if (taskListCollection != null)
                {
                    if (taskListCollection.Length > 0)
                    {
                        // Each connection has its own try, so a failure on one does not stop the
                        // rest. Example: folder ...\TaskSettings\Daily gives taskName Daily,
                        // settings folder ...\TaskSettings\Daily and history folder
                        // <root>\TaskHistory\Daily.
                        foreach (string taskFolder in taskListCollection)
                        {
                            try
                            {
                                string taskName = Path.GetFileName(taskFolder);
                                // Passes the path of EDCTaskRunner.exe in the wizard's own startup
                                // folder. This call and the next are repeated for every
                                // connection.
                                ScheduleTaskSettings.SetScheduleTaskSettings(Application.StartupPath + "\\EDCTaskRunner.exe");
                                ScheduleTaskSettings.SetScheduleTaskSettings("EDCSCHEDULEMGR.JobScheduler", "EDCScheduleMgrLIB_1286");
                                // DeleteScheduleTask has its own try, so a failure for one name still lets that
                                // connection's folders be deleted.
                                try
                                {
                                    ScheduleTaskSettings.DeleteScheduleTask(taskName);
                                }
                                catch (Exception exception)
                                {
                                }
                                taskSubFolderPath = string.Format(@"{0}\{1}", taskFolderPath, taskName);
                                taskHistoryFolderPath = string.Format(@"{0}\{1}\{2}", taskFolderPathCommon, "TaskHistory", taskName);
                                if (Directory.Exists(taskSubFolderPath))
                                {
                                    Directory.Delete(taskSubFolderPath, true);
                                }
                                if (Directory.Exists(taskHistoryFolderPath))
                                {
                                    Directory.Delete(taskHistoryFolderPath, true);
                                }
                            }
                            catch (Exception exception)
                            {
                            }
                        }
                    }
                }
                // Removes whatever the loop left, including any files sitting directly in
                // TaskSettings.
                if (Directory.Exists(taskFolderPath))
                {
                    Directory.Delete(taskFolderPath, true);
                }
                if (Directory.Exists(string.Format(@"{0}", taskFolderPath)))
                {
                    Directory.Delete(string.Format(@"{0}", taskFolderPath), true);
                }
                // History folders with no matching settings folder are not visited by the loop;
                // they go here along with the whole TaskHistory folder.
                if (Directory.Exists(string.Format(@"{0}\{1}", taskFolderPathCommon, "TaskHistory")))
                {
                    Directory.Delete(string.Format(@"{0}\{1}", taskFolderPathCommon, "TaskHistory"), true);
                }
            }
            catch (Exception exception)
            {
                MessageBox.Show(exception.Message, "External Data Connector Uninstall Wizard", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        /// <summary>
        /// Deletes the run-now connections under RunnowTasks. Here each connection's history sits
        /// inside its own folder rather than in a shared TaskHistory folder, and no
        /// ScheduleTaskSettings calls are made.
        /// </summary>
        private void CleanupRunNowInstances()
        {
            try
            {
                string taskFolderPath = string.Empty;
                string taskHistoryFolderPath = string.Empty;
                string taskSubFolderPath = string.Empty;
                string systemConfigXmlFolder = string.Format(@"{0}\{1}\{2}\{3}\{4}",
                    Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                    "Pelvera", "ExternalDataConnector", "2x",
                    "Config");
                if (!Directory.Exists(systemConfigXmlFolder))
                {
                    Directory.CreateDirectory(systemConfigXmlFolder);
                }
                string systemConfigFilePath = systemConfigXmlFolder + @"\settings.xml";

                // Without settings.xml the default is ExternalDataConnector2x\RunnowTasks under
                // common documents.
                if (!File.Exists(systemConfigFilePath))
                {
                    taskFolderPath = string.Format(@"{0}\{1}\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks");
                }
                else
                {
                    XDocument xmlDetails = XDocument.Load(systemConfigFilePath);
                    IEnumerable<XElement> nodes = xmlDetails.Descendants("AppdataFolder");
                    // Same rule as CleanupTasks: the last AppdataFolder that has a Location
                    // decides the path.
                    foreach (XElement systemEle in nodes)
                    {
                        try//Location
                        {
                            taskFolderPath = string.Format(@"{0}\{1}", systemEle.Element("Location").Value, "RunnowTasks");
                        }
                        catch (Exception exception)
                        {
                        }
                    }
                }

                string[] taskListCollection = null;
                if (Directory.Exists(taskFolderPath))
                {
                    taskListCollection = Directory.GetDirectories(taskFolderPath);
                }
                if (taskListCollection != null)
                {
                    if (taskListCollection.Length > 0)
                    {
                        foreach (string taskFolder in taskListCollection)
                        {
                            try
                            {
                                string taskName = Path.GetFileName(taskFolder);
                                taskSubFolderPath = string.Format(@"{0}\{1}", taskFolderPath, taskName);
                                // Example: RunnowTasks\Once gives history folder
                                // RunnowTasks\Once\TaskHistory, which is deleted before its parent
                                // folder.
                                taskHistoryFolderPath = string.Format(@"{0}\{1}\{2}", taskFolderPath, taskName, "TaskHistory");
                                if (Directory.Exists(taskHistoryFolderPath))
                                {
                                    Directory.Delete(taskHistoryFolderPath, true);
                                }
                                if (Directory.Exists(taskSubFolderPath))
                                {
                                    Directory.Delete(taskSubFolderPath, true);
                                }
                            }
                            catch (Exception exception)
                            {
                            }
                        }
                    }
                }
                // Removes RunnowTasks itself, together with any files left directly in it.
                if (Directory.Exists(taskFolderPath))
                {
                    Directory.Delete(taskFolderPath, true);
                }
            }
            catch (Exception exception)
            {
            }
        }
        /// <summary>
        /// Deletes the whole data root, which holds TaskSettings, RunnowTasks and TaskHistory. It
        /// also deletes the default ExternalDataConnector2x folder under common documents, even
        /// when settings.xml points elsewhere.
        /// </summary>
        private void CleanupTasksHistory()
        {
            try
            {
                string taskFolderPath = string.Empty;
                string taskFolderPathCommon = string.Empty;
                string systemConfigXmlFolder = string.Format(@"{0}\{1}\{2}\{3}\{4}",
                    Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                    "Pelvera", "ExternalDataConnector", "2x",
                    "Config");
                if (!Directory.Exists(systemConfigXmlFolder))
                {
                    Directory.CreateDirectory(systemConfigXmlFolder);
                }
                string systemConfigFilePath = systemConfigXmlFolder + @"\settings.xml";
                // taskFolderPathCommon is always the default folder, so both locations are cleared
                // when settings.xml names another Location.
                taskFolderPathCommon = string.Format(@"{0}\{1}", Environment.GetFolderPath(
                    Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x");
                // Without settings.xml both paths name the same folder, so the second Exists check
                // finds it already gone.
                if (!File.Exists(systemConfigFilePath))
                {
                    taskFolderPath = string.Format(@"{0}\{1}", Environment.GetFolderPath(
                        Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x");
                }
                else
                {
                    XDocument xmlDetails = XDocument.Load(systemConfigFilePath);
                    IEnumerable<XElement> nodes = xmlDetails.Descendants("AppdataFolder");
                    foreach (XElement systemEle in nodes)
                    {
                        try//Location
                        {
                            taskFolderPath = string.Format(@"{0}", systemEle.Element("Location").Value);
                        }
                        catch (Exception exception)
                        {
                        }
                    }
                }
                if (Directory.Exists(taskFolderPath))
                {
                    Directory.Delete(taskFolderPath, true);
                }
                if (Directory.Exists(taskFolderPathCommon))
                {
                    Directory.Delete(taskFolderPathCommon, true);
                }
            }
            catch (Exception exception)
            {
            }
        }
        #endregion

    }
}
