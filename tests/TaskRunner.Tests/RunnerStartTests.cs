using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using Xunit;

namespace TaskRunner.Tests
{
    /// <summary>What EDCTaskRunner.exe does before a copy starts: the task name from the command line and the licence check.</summary>
    public class RunnerStartTests : RunnerTest
    {
        [Fact]
        public void MissingTaskNameIsReportedAndTheDefaultTaskIsNotFound()
        {
            ProcessStartInfo start = new ProcessStartInfo("mono", "\"" + Path.Combine(Bin, "EDCTaskRunner.exe") + "\"") { UseShellExecute = false };
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            using (Process runner = Process.Start(start))
            {
                // Two message boxes: the missing name, then the leftover default task that is not there.
                PressReturnOn("Connection");
                PressReturnOn("Synchronizer");
                Assert.True(runner.WaitForExit(30000));
            }

            string run = Runs("test pst schedule").Single();
            Assert.Contains("TaskRunner\tFormLoad\t", Log(run));
            Assert.False(File.Exists(Path.Combine(run, "TaskHistory.xml")));
        }

        [Fact]
        public void ExpiredTrialStopsTheRunBeforeItCopies()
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

        /// <summary>Waits for the window with this title (a message box of the runner) and presses Return in it.</summary>
        private static void PressReturnOn(string title)
        {
            for (int i = 0; i < 150; i++)
            {
                string id = Xdotool("search --name \"^" + title + "$\"").Split('\n')[0].Trim();
                if (id != string.Empty)
                {
                    Xdotool("windowfocus --sync " + id + " key Return");
                    return;
                }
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
