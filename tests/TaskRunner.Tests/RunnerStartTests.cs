using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Xml.Linq;
using Xunit;

namespace TaskRunner.Tests
{
    /// <summary>What EDCTaskRunner.exe does before a copy starts: the task name from the command line and the licence check.</summary>
    public class RunnerStartTests : RunnerTest
    {
        [Fact]
        public void MissingTaskNameIsReportedAndTheRunStops()
        {
            ProcessStartInfo start = new ProcessStartInfo("mono", "\"" + Path.Combine(Bin, "EDCTaskRunner.exe") + "\"") { UseShellExecute = false };
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            using (Process runner = Process.Start(start))
            {
                // The missing name is reported and the runner closes; no task runs under a made-up name.
                PressReturnOn("Connection");
                Assert.True(runner.WaitForExit(30000));
            }

            Assert.Empty(Runs("test pst schedule"));
        }

        [Fact]
        public void ExpiredTrialStopsTheRunBeforeItCopies()
        {
            string site = SaveCustomersTask();

            // 31 days of use stamped in the machine's trial.
            string usageFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Fennodex.lic");
            string usage = File.ReadAllText(usageFile);
            MethodInfo transform = typeof(Licensing.LicenseManager).Assembly.GetType("Licensing.LicenseUtilities").GetMethod("TransformText");
            try
            {
                string text = string.Join("|", ((string)transform.Invoke(null, new object[] { 1, usage })).Split('|').Where(f => !f.StartsWith("[DATE]")));
                text += string.Concat(Enumerable.Range(-30, 31).Select(d => "|[DATE]=[" + DateTime.Now.AddDays(d).ToString("G", System.Globalization.CultureInfo.InvariantCulture) + "]"));
                File.WriteAllText(usageFile, (string)transform.Invoke(null, new object[] { 0, text }));

                RunRunner("Customers nightly");
            }
            finally
            {
                File.WriteAllText(usageFile, usage);
            }

            Assert.Empty(Items(site, "Customers"));
            string run = Runs("Customers nightly").Single();
            Assert.Contains("External Data Connector license expired", Log(run));
            Assert.False(File.Exists(Path.Combine(run, "TaskHistory.xml")));
        }

        [Fact]
        public void MainWindowRunNowStartsTheRunnerOfTheScheduledTask()
        {
            string site = SaveCustomersTask();
            new XElement("DocumentElement", new XElement("ScheduleProperties", new XElement("TaskName", "Customers nightly"), new XElement("StartTime", "06:30"),
                new XElement("ScheduleRunType", "Daily"), new XElement("ScheduleType", "Daily"))).Save(Path.Combine(TaskFolder("Customers nightly"), "ScheduleDetails.xml"));
            ProcessStartInfo start = new ProcessStartInfo("mono", "\"" + Path.Combine(Bin, "ExternalConnector.exe") + "\"") { UseShellExecute = false };
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            start.EnvironmentVariables["SHAREPOINT_STUB_ROOT"] = Path.Combine(root, "sharepoint");
            using (Process main = Process.Start(start))
            {
                try
                {
                    PressReturnOn("About EDC");
                    // the licence dialog's Start; then the toolbar's Run now (the task is selected) and Yes
                    Window("External Data Connector for SharePoint");
                    Thread.Sleep(1000);
                    ClickOn("External Data Connector for SharePoint", 243, 42);
                    ClickOn("Yes", 10, 10);
                    for (int i = 0; i < 600 && !Runs("Customers nightly").Any(r => File.Exists(Path.Combine(r, "TaskHistory.xml"))); i++)
                        Thread.Sleep(200);
                }
                finally
                {
                    main.Kill();
                }
            }

            Assert.Equal("Copy Complete", History(Runs("Customers nightly").Single())["TaskResult"]);
            Assert.Equal(5, Items(site, "Customers").Length);
        }

        /// <summary>A scheduled dbtosp task "Customers nightly": the names of the MariaDB customers into the list Customers of a site.</summary>
        private string SaveCustomersTask()
        {
            string site = Site("sp.runner.test/sites/ops");
            Directory.CreateDirectory(Path.Combine(site, "Lists", "Customers"));
            File.WriteAllText(Path.Combine(site, "Lists", "Customers", "list.xml"), "<List Title=\"Customers\" BaseTemplate=\"100\"/>");
            SaveTask("Customers nightly", new Dictionary<string, object>
            {
                { "TaskType", "dbtosp" }, { "DestinationUrl", "http://sp.runner.test/sites/ops" }, { "DestList", "Customers" },
                { "DataSourceProvider", 5 }, { "OdbcDriver", "MySQL ODBC MariaDB Driver" }, { "DataSource", "localhost" }, { "DataBaseName", "edcsample" },
                { "DbAuthType", "SqlAuthentication" }, { "DbUserName", "edcuser" }, { "SelectStatement", "SELECT name FROM customers" }, { "OverWriteConditions", "Add" },
            });
            SaveMappings("Customers nightly", "Title (Text)|name (System.String)|false");
            return site;
        }

        /// <summary>Waits for the window with this title (a message box of the runner) and presses Return in it.</summary>
        private static void PressReturnOn(string title)
        {
            Xdotool("windowfocus --sync " + Window(title) + " key Return");
        }

        /// <summary>Waits for a shown window with this title and clicks it at the given point of the window.</summary>
        private static void ClickOn(string title, int x, int y)
        {
            Xdotool("mousemove --window " + Window(title) + " " + x + " " + y + " click 1");
        }

        private static string Window(string title)
        {
            for (int i = 0; i < 150; i++)
            {
                string id = Xdotool("search --onlyvisible --name \"^" + title + "$\"").Split('\n')[0].Trim();
                if (id != string.Empty)
                    return id;
                Thread.Sleep(200);
            }
            throw new TimeoutException("No window " + title);
        }

        private static string Xdotool(string arguments)
        {
            using (Process xdotool = Process.Start(new ProcessStartInfo("xdotool", arguments) { UseShellExecute = false, RedirectStandardOutput = true }))
            {
                string output = xdotool.StandardOutput.ReadToEnd();
                xdotool.WaitForExit();
                return output;
            }
        }
    }
}
