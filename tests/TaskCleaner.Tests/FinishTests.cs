using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using ExternalConnector;
using Pelvera.Windows.Application.Schedule;
using Xunit;

namespace TaskCleaner.Tests
{
    /// <summary>
    /// A data folder with a scheduled connection (TaskSettings + its registration + TaskHistory), a
    /// run-now connection (RunnowTasks) and an error log, and a stored profile, all in temp folders
    /// named by settings.xml and the stand-ins' variables.
    /// </summary>
    public class FinishTests : IDisposable
    {
        private readonly string temp = Path.Combine(Path.GetTempPath(), "edc-cleaner-" + Guid.NewGuid().ToString("N"));
        private readonly string configFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
        private readonly byte[] settingsBefore;
        private readonly string root, scheduler;

        public FinishTests()
        {
            root = Path.Combine(temp, "data");
            scheduler = Path.Combine(temp, "scheduler");
            Environment.SetEnvironmentVariable("SCHEDULER_STUB_ROOT", scheduler);
            Environment.SetEnvironmentVariable("CREDENTIAL_STUB_ROOT", Path.Combine(temp, "credentials"));
            string settingsFile = Path.Combine(configFolder, "settings.xml");
            settingsBefore = File.Exists(settingsFile) ? File.ReadAllBytes(settingsFile) : null;

            // settings.xml as 006's AppDataFolderChange writes it.
            Directory.CreateDirectory(configFolder);
            DataTable table = new DataTable("AppdataFolder");
            table.Columns.Add("Location");
            table.Rows.Add(root);
            table.WriteXml(settingsFile);

            Write("TaskSettings/Daily/Daily.xml");
            Write("TaskHistory/Daily/20240101_0100/Log.txt");
            Write("RunnowTasks/Once/Once.xml");
            Write("RunnowTasks/Once/TaskHistory/20240102_0900/Log.txt");
            Write("ErrorLog/ExternalDataConnectorErrorLog.txt");
            foreach (string task in new[] { "Daily", "Elsewhere" })
            {
                new ScheduleTaskSettings { ScheduleTaskName = task, ScheduleRunType = ScheduleTaskRunType.Daily, DaysInterval = 1 }.SaveScheduleSettings();
            }
            Assert.True(new ProfileManager().AddProfile(@"CONTOSO\alice", "s3cret!"));
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable("SCHEDULER_STUB_ROOT", null);
            Environment.SetEnvironmentVariable("CREDENTIAL_STUB_ROOT", null);
            string settingsFile = Path.Combine(configFolder, "settings.xml");
            if (settingsBefore != null)
            {
                Directory.CreateDirectory(configFolder);
                File.WriteAllBytes(settingsFile, settingsBefore);
            }
            else if (File.Exists(settingsFile))
            {
                File.Delete(settingsFile);
            }
            if (Directory.Exists(temp)) Directory.Delete(temp, true);
        }

        private void Write(string relative)
        {
            string file = Path.Combine(root, relative);
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            File.WriteAllText(file, relative);
        }

        private string[] Left()
        {
            string[] data = Directory.Exists(root) ? Directory.GetFiles(root, "*", SearchOption.AllDirectories).Select(f => f.Substring(root.Length + 1)).ToArray() : new string[0];
            string[] tasks = Directory.Exists(scheduler) ? Directory.GetFiles(scheduler).Select(Path.GetFileName).ToArray() : new string[0];
            return data.Concat(tasks).Concat(new ProfileManager().GetProfiles().Select(p => "profile " + p))
                .Concat(File.Exists(Path.Combine(configFolder, "settings.xml")) ? new[] { "settings.xml" } : new string[0])
                .OrderBy(s => s, StringComparer.Ordinal).ToArray();
        }

        private static readonly string[] Seeded =
        {
            "Daily.task", "Elsewhere.task", "ErrorLog/ExternalDataConnectorErrorLog.txt", "RunnowTasks/Once/Once.xml",
            "RunnowTasks/Once/TaskHistory/20240102_0900/Log.txt", "TaskHistory/Daily/20240101_0100/Log.txt",
            "TaskSettings/Daily/Daily.xml", @"profile CONTOSO\alice", "settings.xml"
        };

        /// <summary>Welcome, Next, the option, Next, Finish: as a user goes through the wizard.</summary>
        private static void Finish(frmUninstaller form, string option)
        {
            Ui.Click(form, "btnNext_Click");
            Ui.Get<CheckBox>(form, option).Checked = true;
            Ui.Click(form, "btnNext_Click");
            Assert.True(Ui.Get<Button>(form, "btnFinish").Enabled);
            Ui.Click(form, "btnFinish_Click");
        }

        [Theory]
        [InlineData("chkAllTasks", new[] { "Elsewhere.task", @"profile CONTOSO\alice", "settings.xml" })]
        [InlineData("chkUserProfile", new[] { "Daily.task", "Elsewhere.task", "ErrorLog/ExternalDataConnectorErrorLog.txt", "RunnowTasks/Once/Once.xml", "RunnowTasks/Once/TaskHistory/20240102_0900/Log.txt", "TaskHistory/Daily/20240101_0100/Log.txt", "TaskSettings/Daily/Daily.xml", "settings.xml" })]
        [InlineData("chkUninstall", new[] { "Daily.task", "Elsewhere.task", "ErrorLog/ExternalDataConnectorErrorLog.txt", "RunnowTasks/Once/Once.xml", "RunnowTasks/Once/TaskHistory/20240102_0900/Log.txt", "TaskHistory/Daily/20240101_0100/Log.txt", "TaskSettings/Daily/Daily.xml", @"profile CONTOSO\alice" })]
        public void FinishRemovesExactlyWhatTheOptionNames(string option, string[] left)
        {
            Assert.Equal(Seeded, Left());
            string shown = null;
            Ui.Run(() =>
            {
                // there is no Windows Installer here, so MsiExec.exe cannot be started and the user is told
                if (option == "chkUninstall") Ui.AnswerMessageBox(caption => shown = caption);
                Finish(new frmUninstaller(), option);
            });
            Assert.Equal(left, Left());
            if (option == "chkAllTasks") Assert.False(Directory.Exists(root));
            if (option == "chkUninstall") Assert.False(Directory.Exists(configFolder));
            Assert.Equal(option == "chkUninstall" ? "External Data Connector Uninstall Wizard" : null, shown);
        }

        [Fact]
        public void UnreadableSettingsFileIsReportedAndNothingIsRemoved()
        {
            File.WriteAllText(Path.Combine(configFolder, "settings.xml"), "not xml");
            string shown = null;
            Ui.Run(() =>
            {
                Ui.AnswerMessageBox(caption => shown = caption);
                Finish(new frmUninstaller(), "chkAllTasks");
            });
            Assert.Equal("External Data Connector Uninstall Wizard", shown);
            Assert.Equal(Seeded, Left());
        }

        [Theory]
        [InlineData("ExternalConnector")]
        [InlineData("EDCTaskRunner")]
        public void FinishIsRefusedWhileTheConnectorOrTheRunnerRuns(string processName)
        {
            // A copy of a small native program under that name: Mono's Process lookup names a
            // process after its executable file.
            string exe = Path.Combine(temp, processName);
            File.Copy("/bin/sleep", exe);
            Process.Start("chmod", "+x \"" + exe + "\"").WaitForExit();
            Process running = Process.Start(exe, "60");
            try
            {
                for (int i = 0; i < 50 && Process.GetProcessesByName(processName).Length == 0; i++) Thread.Sleep(100);
                string shown = null;
                Ui.Run(() =>
                {
                    Ui.AnswerMessageBox(caption => shown = caption);
                    Finish(new frmUninstaller(), "chkAllTasks");
                });
                Assert.Equal("External Data Connector Uninstall Wizard", shown);
                Assert.Equal(Seeded, Left());
            }
            finally
            {
                running.Kill();
                running.WaitForExit();
            }
        }

        [Fact]
        public void OptionsPageIsNotLeftWithNothingChecked()
        {
            Ui.Run(() =>
            {
                frmUninstaller form = new frmUninstaller();
                TabControl pages = Ui.Get<TabControl>(form, "tabControl1");
                Ui.Click(form, "btnNext_Click");
                string shown = null;
                Ui.AnswerMessageBox(caption => shown = caption);
                Ui.Click(form, "btnNext_Click");
                Assert.Equal("External Data Connector Uninstall Wizard", shown);
                Assert.Equal(1, pages.SelectedIndex);
                Assert.False(Ui.Get<Button>(form, "btnFinish").Enabled);
            });
        }
    }
}
