using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Linq;
using Pelvera.Common.Logger;
using Xunit;

namespace ExternalConnector.Tests
{
    /// <summary>
    /// The "Data source to SharePoint library" wizard driven through its pages: a MariaDB (ODBC)
    /// source, a library in the SharePoint stand-in, saved as a run-now or a scheduled task.
    /// </summary>
    public class DBtoSPLibraryTests : IDisposable
    {
        private const string SiteUrl = "http://sp.example.local/sites/docs";
        private const string Query = "SELECT customer_id, name, city FROM customers";
        private readonly string root = Path.Combine(Path.GetTempPath(), "edc-library-" + Guid.NewGuid().ToString("N"));
        private readonly string configFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
        private readonly string savedSettings;
        private readonly string savedEval;

        public DBtoSPLibraryTests()
        {
            Directory.CreateDirectory(configFolder);
            foreach (string name in new[] { "Fennodex.cfg", "Fennodex.lic" })
            {
                // the trial's starter files, as the installer lays them down
                string licenceFile = Path.Combine(Path.GetDirectoryName(configFolder), name);
                if (!File.Exists(licenceFile)) File.Copy(Path.Combine(Path.GetDirectoryName(typeof(DBtoSPLibraryTests).Assembly.Location), "LicenseTemplate", name), licenceFile);
            }
            savedSettings = Read(Path.Combine(configFolder, "settings.xml"));
            savedEval = Read(Path.Combine(configFolder, "eval.xml"));
            File.Delete(Path.Combine(configFolder, "eval.xml"));
            new XElement("Settings", new XElement("AppdataFolder", new XElement("Location", Path.Combine(root, "data"))))
                .Save(Path.Combine(configFolder, "settings.xml"));
            Environment.SetEnvironmentVariable("SHAREPOINT_STUB_ROOT", Path.Combine(root, "sharepoint"));
            Environment.SetEnvironmentVariable("SCHEDULER_STUB_ROOT", Path.Combine(root, "scheduler"));
            Environment.SetEnvironmentVariable("CREDENTIAL_STUB_ROOT", Path.Combine(root, "credentials"));
            string site = Path.Combine(root, "sharepoint", "sp.example.local", "sites");
            Directory.CreateDirectory(Path.Combine(site, "docs", "Lists", "Contracts"));
            new XElement("Web", new XAttribute("Title", "Docs")).Save(Path.Combine(site, "docs", "web.xml"));
            XElement.Parse("<List Title='Contracts' BaseTemplate='101'><Fields><Field Name='CustomerId' DisplayName='CustomerId' Type='Number'/></Fields>" +
                "<Items><Item ID='1'><FileLeafRef>alder.pdf</FileLeafRef><CustomerId>1</CustomerId></Item></Items></List>")
                .Save(Path.Combine(site, "docs", "Lists", "Contracts", "list.xml"));
            Directory.CreateDirectory(Path.Combine(site, "docs", "Lists", "Contracts", "Files"));
            File.WriteAllText(Path.Combine(site, "docs", "Lists", "Contracts", "Files", "alder.pdf"), "%PDF-1.4");
            Directory.CreateDirectory(Path.Combine(site, "docs", "Lists", "Archive"));
            XElement.Parse("<List Title='Archive' BaseTemplate='101'/>").Save(Path.Combine(site, "docs", "Lists", "Archive", "list.xml"));
        }

        public void Dispose()
        {
            Restore(Path.Combine(configFolder, "settings.xml"), savedSettings);
            Restore(Path.Combine(configFolder, "eval.xml"), savedEval);
            foreach (string name in new[] { "SHAREPOINT_STUB_ROOT", "SCHEDULER_STUB_ROOT", "CREDENTIAL_STUB_ROOT" })
            {
                Environment.SetEnvironmentVariable(name, null);
            }
            // the wizard named the one logger's file after the product, one file a day
            LogManager.GetInstance().ErrorLogPath = null;
            LogManager.GetInstance().ProductName = null;
            LogManager.SetLogFileType(Pelvera.Windows.Application.Logging.LogFileType.TextFile);
            MainForm.FinalQuery = string.Empty;
            MainForm.tables.Clear();
            MainForm.selectedcolumns.Clear();
            MainForm.joinPreviewDetails.Clear();
            Directory.Delete(root, true);
        }

        [Fact]
        public void MariaDbSourceIsSavedAsRunNowTaskWithMappingAndNewColumns()
        {
            Ui.Run(() =>
            {
                DBtoSPLibrary wizard = Open("LibraryNow");
                Assert.Equal("Driver=MySQL ODBC MariaDB Driver; Server=localhost; Database=edcsample; User=edcuser; Option=3", Get<TextBox>(wizard, "txtConnectionString").Text);
                FinishAndRun(wizard);
                Assert.Equal(DialogResult.OK, wizard.DialogResult);
                Assert.True(wizard.IsDisposed);
            });

            string task = Path.Combine(root, "data", "RunnowTasks", "LibraryNow");
            XElement properties = XDocument.Load(Path.Combine(task, "LibraryNow.xml")).Root.Element("TaskProperties");
            Assert.Equal("dbtosplibrary", (string)properties.Element("TaskType"));
            Assert.Equal("4", (string)properties.Element("DataSourceProvider"));
            Assert.Equal("MySQL ODBC MariaDB Driver", (string)properties.Element("OdbcDriver"));
            Assert.Equal("edcsample", (string)properties.Element("DataBaseName"));
            Assert.Equal("Contracts", (string)properties.Element("DestList"));
            Assert.Equal(Query, (string)properties.Element("SelectStatement"));
            AssertMappings(Path.Combine(task, "Mappings.xml"));
            // the runner matched the document on CustomerId, filled Title and the new column Region
            XElement item = XDocument.Load(Path.Combine(root, "sharepoint", "sp.example.local", "sites", "docs", "Lists", "Contracts", "list.xml")).Descendants("Item").Single();
            Assert.Equal("Alder Trading", (string)item.Element("Title"));
            Assert.Equal("Leeds", (string)item.Element("Region"));
        }

        [Fact]
        public void ScheduledTaskIsRegisteredAndReloadedInEditMode()
        {
            Ui.Run(() =>
            {
                DBtoSPLibrary wizard = Open("LibraryDaily");
                Get<RadioButton>(wizard, "radioButtonRunLater").Checked = true;
                Get<ComboBox>(wizard, "comboBoxScheduleType").SelectedItem = "Daily";
                Get<NumericUpDown>(wizard, "numericUpDownDailyInterval").Value = 2;
                Ui.WhenShown(f => f is ScheduleTaskCredentials, f =>
                {
                    f.Controls.OfType<TextBox>().First().Text = @"EXAMPLE\runner";
                    ((Button)f.AcceptButton).PerformClick();
                });
                Get<Button>(wizard, "buttonFinish").PerformClick();
                Assert.Equal(DialogResult.OK, wizard.DialogResult);
            });

            string task = Path.Combine(root, "data", "TaskSettings", "LibraryDaily");
            Assert.Equal("dbtosplibrary", (string)XDocument.Load(Path.Combine(task, "LibraryDaily.xml")).Root.Element("TaskProperties").Element("TaskType"));
            AssertMappings(Path.Combine(task, "Mappings.xml"));
            XElement schedule = XDocument.Load(Path.Combine(task, "ScheduleDetails.xml")).Root.Element("ScheduleProperties");
            Assert.Equal("Daily", (string)schedule.Element("ScheduleType"));
            Assert.Equal("2", (string)schedule.Element("DaysInterval"));
            string registration = File.ReadAllText(Path.Combine(root, "scheduler", "LibraryDaily.task"));
            Assert.Contains("EDCTaskRunner.exe\" \"LibraryDaily\"", registration);
            Assert.Contains("ScheduleRunType=Daily", registration);
            Assert.Contains(@"UserName=EXAMPLE\runner", registration);

            Ui.Run(() =>
            {
                DBtoSPLibrary wizard = new DBtoSPLibrary("LibraryDaily", true, 0);
                wizard.Show();
                Assert.Equal(SiteUrl, Get<TextBox>(wizard, "textBoxSiteUrl").Text);
                Assert.Equal(4, Get<ComboBox>(wizard, "comboBoxDatabaseType").SelectedIndex);
                Assert.Equal("MySQL ODBC MariaDB Driver", Get<ComboBox>(wizard, "comboBoxOdbcDriver").Text);
                Assert.Equal("edcsample", Get<ComboBox>(wizard, "comboBoxDatabase").Text);
                Assert.Equal("edcpass", Get<TextBox>(wizard, "textBoxSourcePassword").Text);
                // the connection summary shows the saved connection, not what the page held before
                Assert.Equal("Driver=MySQL ODBC MariaDB Driver; Server=localhost; Database=edcsample; User=edcuser; Option=3", Get<TextBox>(wizard, "txtConnectionString").Text);
                Assert.Equal(Query, Get<TextBox>(wizard, "textBoxQuery").Text);
                Assert.True(Get<RadioButton>(wizard, "radioButtonRunLater").Checked);
                Assert.Equal(2, Get<NumericUpDown>(wizard, "numericUpDownDailyInterval").Value);
                Assert.Equal("LibraryDaily", Get<TextBox>(wizard, "textBoxTaskName").Text);
                Next(wizard, 1);
                Next(wizard, 2);
                Assert.Equal("Contracts", Get<ComboBox>(wizard, "comboBoxLibrary").Text);
                Next(wizard, 4);
                DataGridView grid = Get<DataGridView>(wizard, "gridColumnMapping");
                grid.CurrentCell = grid[2, 1];
                Assert.Equal("Title (Text)", grid.Rows[0].Cells[0].Value);
                Assert.Equal("CustomerId (Number)", grid.Rows[1].Cells[0].Value);
                Assert.Equal(true, grid.Rows[1].Cells[2].Value);
                wizard.Close();
            });
        }

        [Fact]
        public void LibraryRemovedSinceTheSaveStopsNextInEditMode()
        {
            Ui.Run(() =>
            {
                DBtoSPLibrary wizard = Open("LibraryGone");
                FinishAndRun(wizard);
            });
            Directory.Delete(Path.Combine(root, "sharepoint", "sp.example.local", "sites", "docs", "Lists", "Contracts"), true);

            Ui.Run(() =>
            {
                DBtoSPLibrary wizard = new DBtoSPLibrary("LibraryGone", true, 1);
                wizard.Show();
                Assert.True(Get<RadioButton>(wizard, "radioButtonRunNow").Checked);
                Next(wizard, 1);
                using (MessageBoxes boxes = new MessageBoxes())
                {
                    Next(wizard, 1);
                    Assert.Equal(new[] { "Select a valid list" }, boxes.Texts);
                }
                Assert.Equal(new object[] { "Archive" }, Get<ComboBox>(wizard, "comboBoxLibrary").Items.Cast<object>());
                wizard.Close();
            });
        }

        [Fact]
        public void QueryBuilderResultIsSavedWithItsJoin()
        {
            const string joined = "SELECT customers.customer_id, customers.name, customers.city FROM customers INNER JOIN orders ON customers.customer_id = orders.customer_id";
            MainForm.@where = string.Empty;
            MainForm.columnconditionlist.Clear();
            MainForm.tables.Clear();
            MainForm.tables.AddRange(new[] { "customers", "orders" });
            MainForm.selectedcolumns.Clear();
            MainForm.selectedcolumns.AddRange(new[] { "customers.customer_id", "customers.name", "customers.city" });
            MainForm.joinPreviewDetails.Clear();
            MainForm.joinPreviewDetails.Add(new JoinMapping { leftTable = "customers", rightTable = "orders", leftColumn = "customer_id", rightCOlumn = "customer_id", joinType = "INNER JOIN", joinOperator = "=" });
            MainForm.FinalQuery = joined;
            Ui.Run(() =>
            {
                DBtoSPLibrary wizard = Open("LibraryJoined", w =>
                {
                    Get<RadioButton>(w, "radioButtonQueryBuilder").Checked = true;
                    Ui.WhenShown(f => f is MainForm, f => f.Close());
                    Get<Button>(w, "buttonQueryBuilder").PerformClick();
                    Assert.Equal(joined, Get<TextBox>(w, "txtBuiltQuery").Text);
                });
                FinishAndRun(wizard);
            });

            string task = Path.Combine(root, "data", "RunnowTasks", "LibraryJoined");
            XElement properties = XDocument.Load(Path.Combine(task, "LibraryJoined.xml")).Root.Element("TaskProperties");
            Assert.Equal("QueryBuilder", (string)properties.Element("QueryType"));
            Assert.Equal(joined, (string)properties.Element("SelectStatement"));
            XElement join = XDocument.Load(Path.Combine(task, "JoinMappings.xml")).Descendants("Join").Single();
            Assert.Equal("orders", (string)join.Element("rightTable"));
            XElement joinProperties = XDocument.Load(Path.Combine(task, "JoinProperties.xml")).Root.Element("JoinMappings");
            Assert.Equal("customers,orders", (string)joinProperties.Element("SelectedTables"));
            Assert.Equal(joined, (string)joinProperties.Element("FinalQuery"));
        }

        [Fact]
        public void CsvSourceSkipsTheSummaryShowsTheFileAndMapsItsColumns()
        {
            string csv = Path.Combine(root, "regions.csv");
            File.WriteAllText(csv, "CustomerId,Region\r\n1,North\r\n2,South\r\n");
            Ui.Run(() =>
            {
                DBtoSPLibrary wizard = new DBtoSPLibrary("", false, 0);
                wizard.Show();
                Get<ComboBox>(wizard, "comboBoxDatabaseType").SelectedIndex = 2;
                Get<ComboBox>(wizard, "comboBoxServer").Text = csv;
                Next(wizard, 1);
                Get<TextBox>(wizard, "textBoxSiteUrl").Text = SiteUrl;
                Ui.AnswerMessageBox("Yes");
                Next(wizard, 3);
                Assert.Equal(2, Get<DataGridView>(wizard, "dataGridViewPreview").Rows.Count);
                Next(wizard, 4);
                Assert.Equal(new object[] { "CustomerId (System.String)", "Region (System.String)" }, ((DataGridViewComboBoxColumn)Get<DataGridView>(wizard, "gridColumnMapping").Columns[1]).Items.Cast<object>());
                Get<Button>(wizard, "buttonBack").PerformClick();
                Get<Button>(wizard, "buttonBack").PerformClick();
                Assert.Equal(1, Get<TabControl>(wizard, "tabControlWizard").SelectedIndex);
                wizard.Close();
            });
        }

        [Fact]
        public void ExpiredTrialStopsTheWizardBeforeItOpens()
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
                    using (MessageBoxes boxes = new MessageBoxes())
                    {
                        DBtoSPLibrary wizard = new DBtoSPLibrary("", false, 0);
                        Assert.Equal(DialogResult.Cancel, wizard.ShowDialog());
                        Assert.StartsWith("You have reached Day 30 in this 30-day evaluation version.", boxes.Texts.Single());
                    }
                });
                Assert.Equal(Product.EvalTypeEnum.Expired, Product.EvalType);
            }
            finally
            {
                File.WriteAllText(usageFile, savedUsage);
                utilities.GetField("IsLicenseValid").SetValue(null, false);
            }
        }

        /// <summary>Walks a new task through the pages up to the name and trigger page.</summary>
        private DBtoSPLibrary Open(string taskName, Action<DBtoSPLibrary> query = null)
        {
            DBtoSPLibrary wizard = new DBtoSPLibrary("", false, 0);
            wizard.Show();
            FillSource(wizard);
            if (query != null) query(wizard);
            Next(wizard, 1);
            Get<TextBox>(wizard, "textBoxSiteUrl").Text = SiteUrl;
            using (MessageBoxes boxes = new MessageBoxes())
            {
                Get<Button>(wizard, "buttonConnect").PerformClick();
                Assert.StartsWith("You have selected " + SiteUrl + " for evaluation.", boxes.Texts.Single());
            }
            Get<ComboBox>(wizard, "comboBoxLibrary").SelectedItem = "Contracts";
            Next(wizard, 2);
            Next(wizard, 4);
            DataGridView grid = Get<DataGridView>(wizard, "gridColumnMapping");
            Assert.Equal(3, grid.Columns.Count);
            grid.Rows.Add(Item(grid, 0, "Title ("), Item(grid, 1, "name ("), false);
            grid.Rows.Add(Item(grid, 0, "CustomerId ("), Item(grid, 1, "customer_id ("), true);
            Next(wizard, 5);
            DataGridView newColumns = Get<DataGridView>(wizard, "gridMetadata");
            newColumns.Rows.Add("Region", "Single line of text", Item(newColumns, 2, "city ("));
            Next(wizard, 6);
            Get<TextBox>(wizard, "textBoxTaskName").Text = taskName;
            return wizard;
        }

        /// <summary>Finish on a run-now task opens TempTaskRunner, which closes when the run ends.</summary>
        private static void FinishAndRun(DBtoSPLibrary wizard)
        {
            Ui.PostToThisThread();
            Get<Button>(wizard, "buttonFinish").PerformClick();
            DateTime end = DateTime.Now.AddSeconds(60);
            while (Application.OpenForms.Cast<Form>().Any(f => f.GetType().Name == "TempTaskRunner") && DateTime.Now < end)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
            Assert.DoesNotContain(Application.OpenForms.Cast<Form>(), f => f.GetType().Name == "TempTaskRunner");
        }


        private static void FillSource(DBtoSPLibrary wizard)
        {
            Get<ComboBox>(wizard, "comboBoxDatabaseType").SelectedIndex = 4;
            Get<ComboBox>(wizard, "comboBoxOdbcDriver").SelectedItem = "MySQL ODBC MariaDB Driver";
            Get<ComboBox>(wizard, "comboBoxServer").Text = "localhost";
            Get<RadioButton>(wizard, "radioButtonSqlAuthentication").Checked = true;
            Get<ComboBox>(wizard, "cmbDatabaseUserName").Text = "edcuser";
            Get<TextBox>(wizard, "textBoxSourcePassword").Text = "edcpass";
            Get<ComboBox>(wizard, "comboBoxDatabase").Text = "edcsample";
            Get<TextBox>(wizard, "textBoxQuery").Text = Query;
        }

        private static void AssertMappings(string file)
        {
            var columns = XDocument.Load(file).Descendants("Column")
                .Select(c => (string)c.Element("listColumn") + "|" + ((string)c.Element("dbColumn")).Split(' ')[0] + "|" + (string)c.Element("refColumn")).ToArray();
            Assert.Equal(new[] { "Title (Text)|name|False", "CustomerId (Number)|customer_id|True", "Region (Text)|city|false" }, columns);
        }

        private static void Next(DBtoSPLibrary wizard, int expectedPage)
        {
            Get<Button>(wizard, "buttonNext").PerformClick();
            Assert.Equal(expectedPage, Get<TabControl>(wizard, "tabControlWizard").SelectedIndex);
        }

        private static object Item(DataGridView grid, int column, string prefix)
        {
            return ((DataGridViewComboBoxColumn)grid.Columns[column]).Items.Cast<object>().First(i => i.ToString().StartsWith(prefix));
        }

        private static T Get<T>(object owner, string name)
        {
            const BindingFlags flags = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
            FieldInfo field = owner.GetType().GetField(name, flags);
            return (T)(field != null ? field.GetValue(owner) : owner.GetType().GetProperty(name, flags).GetValue(owner));
        }

        /// <summary>Answers every message box shown meanwhile with Yes (else OK) and keeps its text.</summary>
        private sealed class MessageBoxes : IDisposable
        {
            public readonly List<string> Texts = new List<string>();
            private readonly List<Form> answered = new List<Form>();
            private readonly Timer timer = new Timer { Interval = 100 };

            public MessageBoxes()
            {
                timer.Tick += (sender, e) =>
                {
                    foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.GetType().Name == "MessageBoxForm" && !answered.Contains(f)).ToList())
                    {
                        answered.Add(box);
                        Texts.Add((string)box.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(box));
                        Button[] buttons = box.Controls.OfType<Button>().ToArray();
                        (buttons.FirstOrDefault(b => b.Text.Replace("&", "") == "Yes") ?? buttons.First(b => b.Text.Replace("&", "") == "OK")).PerformClick();
                    }
                };
                timer.Start();
            }

            public void Dispose()
            {
                timer.Dispose();
            }
        }

        private static string Read(string file)
        {
            return File.Exists(file) ? File.ReadAllText(file) : null;
        }

        private static void Restore(string file, string content)
        {
            if (content == null) File.Delete(file);
            else File.WriteAllText(file, content);
        }
    }
}
