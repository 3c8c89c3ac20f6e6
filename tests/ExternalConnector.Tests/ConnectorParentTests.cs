using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Linq;
using Pelvera.Common.Logger;
using Pelvera.Windows.Application.Schedule;
using Xunit;

namespace ExternalConnector.Tests
{
    /// <summary>
    /// The main window over a data folder of saved tasks: the list and details, New, Copy, Delete,
    /// History, and the licence check of its start.
    /// </summary>
    public class ConnectorParentTests : IDisposable
    {
        private readonly string root = Path.Combine(Path.GetTempPath(), "edc-parent-" + Guid.NewGuid().ToString("N"));
        private readonly string configFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
        private readonly string savedSettings;

        public ConnectorParentTests()
        {
            Directory.CreateDirectory(configFolder);
            foreach (string name in new[] { "Fennodex.cfg", "Fennodex.lic" })
            {
                // the trial's starter files, as the installer lays them down
                string licenceFile = Path.Combine(Path.GetDirectoryName(configFolder), name);
                if (!File.Exists(licenceFile)) File.Copy(Path.Combine(Path.GetDirectoryName(typeof(ConnectorParentTests).Assembly.Location), "LicenseTemplate", name), licenceFile);
            }
            string settings = Path.Combine(configFolder, "settings.xml");
            savedSettings = File.Exists(settings) ? File.ReadAllText(settings) : null;
            new XElement("Settings", new XElement("AppdataFolder", new XElement("Location", Data))).Save(settings);
            Environment.SetEnvironmentVariable("SCHEDULER_STUB_ROOT", Path.Combine(root, "scheduler"));
            Environment.SetEnvironmentVariable("CREDENTIAL_STUB_ROOT", Path.Combine(root, "credentials"));
            SaveTask("TaskSettings", "Customers", "sptodb", "Customers into MariaDB");
            SaveTask("RunnowTasks", "Contracts", "dbtosplibrary", "Contract metadata");
        }

        public void Dispose()
        {
            string settings = Path.Combine(configFolder, "settings.xml");
            if (savedSettings != null) File.WriteAllText(settings, savedSettings); else File.Delete(settings);
            Environment.SetEnvironmentVariable("SCHEDULER_STUB_ROOT", null);
            Environment.SetEnvironmentVariable("CREDENTIAL_STUB_ROOT", null);
            LogManager.GetInstance().ErrorLogPath = null;
            LogManager.GetInstance().ProductName = null;
            LogManager.SetLogFileType(Pelvera.Windows.Application.Logging.LogFileType.TextFile);
            Directory.Delete(root, true);
        }

        private string Data
        {
            get { return Path.Combine(root, "data"); }
        }

        [Fact]
        public void ListShowsSavedTasksAndTheSelectedOnesDetails()
        {
            Ui.Run(() =>
            {
                ConnectorParent parent = Open();
                ListView list = Ui.Get<ListView>(parent, "lvConnections");
                Assert.Equal(new[] { "Customers|SharePoint to Data Source|Customers into MariaDB|http://sp.example.local/sites/hr|localhost|schedule",
                                     "Contracts|Data Source to SharePoint Library|Contract metadata|localhost|http://sp.example.local/sites/hr|interactive" },
                             list.Items.Cast<ListViewItem>().Select(i => string.Join("|", i.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(s => s.Text)) + "|" + i.Tag));
                // the first task is selected: SharePoint is its source, the database its destination
                Assert.Equal(new[] { "Source Details: URL=http://sp.example.local/sites/hr", "Source Details: List Name=Customers",
                                     "Destination Details: ODBC Driver=MySQL ODBC MariaDB Driver", "Mapping Details: name (varchar)=Title (Text)",
                                     "Schedule Details: Schedule Type=Daily", "Schedule Details: Start Date=", "Schedule Details: Start Time=06:30" },
                             Details(parent).Where(d => d.Contains("URL") || d.Contains("List Name") || d.Contains("Driver") || d.StartsWith("Mapping") || d.StartsWith("Schedule")));
                Assert.Equal(Details(parent).Distinct(), Details(parent));
                list.Items[1].Selected = true;
                Assert.Contains("Destination Details: Library Name=Customers", Details(parent));
                Assert.DoesNotContain(Details(parent), d => d.StartsWith("Schedule"));
                parent.Close();
            });
        }

        [Fact]
        public void DeleteRemovesTheTaskItsHistoryAndItsSchedule()
        {
            ScheduleTaskSettings registration = new ScheduleTaskSettings { ScheduleTaskName = "Customers", ScheduleRunType = ScheduleTaskRunType.Daily };
            registration.SaveScheduleSettings();
            Directory.CreateDirectory(Path.Combine(Data, "TaskHistory", "Customers", "20240506093000"));
            Ui.Run(() =>
            {
                ConnectorParent parent = Open();
                Ui.AnswerMessageBox("Yes");
                Ui.Click(parent, "toolStripButton4_Click");
                Assert.Equal(new[] { "Contracts" }, Ui.Get<ListView>(parent, "lvConnections").Items.Cast<ListViewItem>().Select(i => i.Text));
                parent.Close();
            });
            Assert.False(Directory.Exists(Path.Combine(Data, "TaskSettings", "Customers")));
            Assert.False(Directory.Exists(Path.Combine(Data, "TaskHistory", "Customers")));
            Assert.False(File.Exists(Path.Combine(root, "scheduler", "Customers.task")));
            Assert.True(Directory.Exists(Path.Combine(Data, "RunnowTasks", "Contracts")));
        }

        [Fact]
        public void CopyMakesASecondScheduledTaskWithItsOwnRegistration()
        {
            Ui.Run(() =>
            {
                ConnectorParent parent = Open();
                Ui.WhenShown(f => f is CopyTask, copy =>
                {
                    Ui.WhenShown(f => f is ScheduleTaskCredentials, f =>
                    {
                        Ui.Get<TextBox>(f, "txtUserName").Text = @"EXAMPLE\runner";
                        Ui.Get<Button>(f, "btnOk").PerformClick();
                    });
                    Ui.Get<TextBox>(copy, "txtTaskName").Text = "Customers weekly";
                    Ui.Get<Button>(copy, "btnOk").PerformClick();
                });
                Ui.Click(parent, "toolStripButton2_Click");
                Assert.Equal(new[] { "Contracts", "Customers", "Customers weekly" }, Ui.Get<ListView>(parent, "lvConnections").Items.Cast<ListViewItem>().Select(i => i.Text).OrderBy(n => n));
                parent.Close();
            });
            string copy = Path.Combine(Data, "TaskSettings", "Customers weekly");
            Assert.Equal("sptodb", (string)XDocument.Load(Path.Combine(copy, "Customers weekly.xml")).Root.Element("TaskProperties").Element("TaskType"));
            Assert.True(File.Exists(Path.Combine(copy, "Mappings.xml")));
            Assert.Equal("Customers weekly", (string)XDocument.Load(Path.Combine(copy, "ScheduleDetails.xml")).Root.Element("ScheduleProperties").Element("TaskName"));
            string registration = File.ReadAllText(Path.Combine(root, "scheduler", "Customers weekly.task"));
            Assert.Contains("EDCTaskRunner.exe\" \"Customers weekly\"", registration);
            Assert.Contains("ScheduleRunType=Daily", registration);
            Assert.Contains("StartTime=06:30", registration);
            Assert.Contains(@"UserName=EXAMPLE\runner", registration);
        }

        [Theory]
        [InlineData("rdbDbtoSP", "frmSPDetails", null)]
        [InlineData("rdbSptoDb", "SPToDataSource", null)]
        [InlineData("rdbDbtoSplibrary", "DBtoSPLibrary", null)]
        [InlineData("rdbExchgtoSP", "ExchangeConnector", "Public Folders to SharePoint")]
        [InlineData("rdbMsgtoSP", "ExchangeConnector", "Message Folders to SharePoint")]
        public void NewOpensTheWizardOfTheChosenType(string choice, string wizard, string title)
        {
            Ui.Run(() =>
            {
                ConnectorParent parent = Open();
                Form opened = null;
                Ui.WhenShown(f => f is TaskOptions, f =>
                {
                    Ui.Get<RadioButton>(f, choice).Checked = true;
                    Ui.Get<Button>(f, "btnOk").PerformClick();
                });
                Ui.WhenShown(f => f.GetType().Name == wizard, f =>
                {
                    opened = f;
                    f.Close();
                });
                Ui.Click(parent, "newToolStripMenuItem_Click");
                Assert.NotNull(opened);
                if (title != null) Assert.Equal(title, opened.Text);
                parent.Close();
            });
        }

        [Fact]
        public void HistoryListsTheTasksRuns()
        {
            foreach (string run in new[] { "20240506093000", "20240507093000" })
            {
                string folder = Path.Combine(Data, "TaskHistory", "Customers", run);
                Directory.CreateDirectory(folder);
                new XElement("DocumentElement", new XElement("TaskHistory", new XElement("TaskName", "Customers"), new XElement("StartTime", run),
                    new XElement("TaskResult", "Completed"), new XElement("AddedRecords", "5"))).Save(Path.Combine(folder, "TaskHistory.xml"));
            }
            Ui.Run(() =>
            {
                ConnectorParent parent = Open();
                Ui.WhenShown(f => f is TaskHistory, f =>
                {
                    DataGridView grid = Ui.Get<DataGridView>(f, "dgHistory");
                    Assert.Equal(new[] { "20240506093000", "20240507093000" }, grid.Rows.Cast<DataGridViewRow>().Select(r => (string)r.Cells["StartTime"].Value));
                    f.Close();
                });
                Ui.Click(parent, "historyToolStripMenuItem_Click");
                parent.Close();
            });
        }

        [Fact]
        public void ExpiredTrialClosesTheWindowBeforeTheListLoads()
        {
            string usageFile = Path.Combine(Path.GetDirectoryName(configFolder), "Fennodex.lic");
            Type utilities = typeof(Licensing.LicenseManager).Assembly.GetType("Licensing.LicenseUtilities");
            MethodInfo transform = utilities.GetMethod("TransformText");
            Licensing.LicenseManager manager = new Licensing.LicenseManager();
            manager.SetLicensePath(Path.GetDirectoryName(configFolder));
            manager.ProductTitle = Product.FullName;
            manager.ProductVersionKey = Product.Version;
            manager.Evaluate("EDC", Product.Version, 1);
            string savedUsage = File.ReadAllText(usageFile);
            try
            {
                // a usage stamp on each of the last 31 days
                string usage = (string)transform.Invoke(null, new object[] { 1, savedUsage });
                usage = string.Join("|", usage.Split('|').Where(field => !field.StartsWith("[DATE]"))
                    .Concat(Enumerable.Range(-30, 31).Select(day => "[DATE]=[" + DateTime.Now.AddDays(day).ToString("G", CultureInfo.InvariantCulture) + "]")));
                File.WriteAllText(usageFile, (string)transform.Invoke(null, new object[] { 0, usage }));
                Ui.Run(() =>
                {
                    // as Program.Main runs it: the message loop ends with the window
                    ConnectorParent parent = new ConnectorParent();
                    bool stillOpen = false;
                    Ui.WhenShown(f => f.GetType().Name == "LicenseForm", f => ((Button)f.AcceptButton).PerformClick());
                    Timer guard = new Timer { Interval = 20000 };
                    guard.Tick += (s, e) => { stillOpen = true; parent.Close(); };
                    guard.Start();
                    Application.Run(parent);
                    guard.Dispose();
                    Assert.False(stillOpen);
                    Assert.Empty(Ui.Get<ListView>(parent, "lvConnections").Items);
                });
                Assert.True(Product.isEvalPeriodExpired);
            }
            finally
            {
                File.WriteAllText(usageFile, savedUsage);
                utilities.GetField("IsLicenseValid").SetValue(null, false);
                Product.isEvalPeriodExpired = false;
            }
        }

        /// <summary>Shows the main window; its start shows the licence dialog, which is closed.</summary>
        private static ConnectorParent Open()
        {
            ConnectorParent parent = new ConnectorParent();
            Ui.WhenShown(f => f.GetType().Name == "LicenseForm", f => ((Button)f.AcceptButton).PerformClick());
            parent.Show();
            return parent;
        }

        private static string[] Details(ConnectorParent parent)
        {
            return Ui.Get<ListView>(parent, "lvDetails").Items.Cast<ListViewItem>().Select(i => i.Group.Header + ": " + i.Text + "=" + i.SubItems[1].Text).ToArray();
        }

        /// <summary>A task as the wizards save it: its TaskProperties, Mappings.xml and, for a scheduled task, ScheduleDetails.xml.</summary>
        private void SaveTask(string tree, string name, string type, string description)
        {
            string folder = Path.Combine(Data, tree, name);
            Directory.CreateDirectory(folder);
            string[] empty = { "OdbcDriver", "DbAuthType", "ListCreated", "ListTemplateType", "SrcList", "DestSpAuthenticationType", "DestWndUserName", "WndCredType",
                "OverWriteConditions", "SelectStatement", "SrcSpAuthType", "SrcSPUrl", "SrcWndUserName", "SrcWndCredType", "PublishUrl", "PublishListName", "PublishFileName",
                "PublishFileFormat", "PublishOverwriteConditions", "PublishAuthType", "PublishUsername", "PublishWndCredType", "TableName", "ExportPath", "CompleteAction", "TemplateName" };
            XElement properties = new XElement("TaskProperties", empty.Select(e => new XElement(e, "")));
            properties.SetElementValue("Description", description);
            properties.SetElementValue("TaskType", type);
            properties.SetElementValue("DataSourceProvider", "4");
            properties.SetElementValue("OdbcDriver", "MySQL ODBC MariaDB Driver");
            properties.SetElementValue("DataSource", "localhost");
            properties.SetElementValue("DataBaseName", "edcsample");
            properties.SetElementValue("DbUserName", "edcuser");
            properties.SetElementValue("DestinationUrl", "http://sp.example.local/sites/hr");
            properties.SetElementValue("DestList", "Customers");
            properties.SetElementValue("RdbDestination", "True");
            properties.SetElementValue("RdbPublish", "False");
            properties.SetElementValue("AutoSync", "False");
            properties.SetElementValue("ExportChecked", "False");
            properties.SetElementValue("MultipleList", "False");
            new XElement("DocumentElement", properties).Save(Path.Combine(folder, name + ".xml"));
            new XElement("ColumnMappings", new XElement("Mappings", new XElement("Column", new XElement("listColumn", "Title (Text)"),
                new XElement("dbColumn", "name (varchar)"), new XElement("refColumn", "True")))).Save(Path.Combine(folder, "Mappings.xml"));
            if (tree == "TaskSettings")
            {
                new XElement("DocumentElement", new XElement("ScheduleProperties", new XElement("TaskName", name), new XElement("StartDate", ""),
                    new XElement("StartTime", "06:30"), new XElement("DaysInterval", "1"), new XElement("UserName", @"EXAMPLE\someone"),
                    new XElement("ScheduleRunType", "Daily"), new XElement("ScheduleType", "Daily"))).Save(Path.Combine(folder, "ScheduleDetails.xml"));
            }
        }
    }
}
