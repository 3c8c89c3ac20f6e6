using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Odbc;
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
    /// The wizard "SharePoint list to data source" walked through its pages: a list of the SharePoint
    /// stand-in mapped to a MariaDB table (ODBC), saved to run now or on a schedule, and edited.
    /// </summary>
    public class SPToDataSourceTests : IDisposable
    {
        private const string SiteUrl = "http://sp.sptodb.test/sites/hr";
        private const string Odbc = "Driver=MySQL ODBC MariaDB Driver; Server=localhost; Database=edcsample; User=edcuser; PWD=edcpass; Option=3";
        private static readonly string ConfigFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
        private readonly string root = Path.Combine(Path.GetTempPath(), "edc-sptodb-" + Guid.NewGuid().ToString("N"));
        private readonly Dictionary<string, byte[]> savedConfig = new Dictionary<string, byte[]>();
        private readonly List<string> messages = new List<string>();
        private readonly string logPath = LogManager.GetInstance().ErrorLogPath, logProduct = LogManager.GetInstance().ProductName;

        public SPToDataSourceTests()
        {
            // The trial as an installer lays it down in the licence folder the wizard checks; the engine's expired flag starts clear.
            string licence = Path.GetDirectoryName(ConfigFolder);
            Directory.CreateDirectory(ConfigFolder);
            foreach (string name in new[] { "Fennodex.cfg", "Fennodex.lic" })
                if (!File.Exists(Path.Combine(licence, name)))
                    File.Copy(Path.Combine(Path.GetDirectoryName(typeof(SPToDataSourceTests).Assembly.Location), "LicenseTemplate", name), Path.Combine(licence, name));
            typeof(Licensing.LicenseManager).Assembly.GetType("Licensing.LicenseUtilities").GetField("IsLicenseValid").SetValue(null, false);
            Environment.SetEnvironmentVariable("SHAREPOINT_STUB_ROOT", Path.Combine(root, "sharepoint"));
            Environment.SetEnvironmentVariable("SCHEDULER_STUB_ROOT", Path.Combine(root, "scheduler"));
            Environment.SetEnvironmentVariable("CREDENTIAL_STUB_ROOT", Path.Combine(root, "credentials"));
            string site = Path.Combine(root, "sharepoint", "sp.sptodb.test", "sites", "hr");
            Directory.CreateDirectory(Path.Combine(site, "Lists", "Staff"));
            File.WriteAllText(Path.Combine(site, "web.xml"), "<Web Title=\"HR\"/>");
            File.WriteAllText(Path.Combine(site, "Lists", "Staff", "list.xml"),
                "<List Title=\"Staff\" BaseTemplate=\"100\"><Fields><Field Name=\"EmpCode\" DisplayName=\"EmpCode\" Type=\"Text\"/><Field Name=\"City\" DisplayName=\"City\" Type=\"Text\"/></Fields>" +
                "<Items><Item ID=\"1\"><Title>Ann</Title><EmpCode>E1</EmpCode><City>Oslo</City></Item><Item ID=\"2\"><Title>Bob</Title><EmpCode>E2</EmpCode><City>Rome</City></Item></Items></List>");

            // The data root and the evaluation site lock live in the program's fixed config folder: keep what is there.
            foreach (string name in new[] { "settings.xml", "eval.xml" })
            {
                string path = Path.Combine(ConfigFolder, name);
                if (File.Exists(path)) { savedConfig[name] = File.ReadAllBytes(path); File.Delete(path); }
            }
            DataTable settings = new DataTable("AppdataFolder");
            settings.Columns.Add("Location");
            settings.Rows.Add(Path.Combine(root, "data"));
            settings.WriteXml(Path.Combine(ConfigFolder, "settings.xml"));

            Sql("DROP TABLE IF EXISTS sptodb_staff", "CREATE TABLE sptodb_staff (Title VARCHAR(50), EmpCode VARCHAR(10), City VARCHAR(50))");
        }

        public void Dispose()
        {
            LogManager.GetInstance().ErrorLogPath = logPath;
            LogManager.GetInstance().ProductName = logProduct;
            Sql("DROP TABLE IF EXISTS sptodb_staff");
            foreach (string name in new[] { "settings.xml", "eval.xml" })
            {
                string path = Path.Combine(ConfigFolder, name);
                File.Delete(path);
                if (savedConfig.ContainsKey(name)) File.WriteAllBytes(path, savedConfig[name]);
            }
            foreach (string variable in new[] { "SHAREPOINT_STUB_ROOT", "SCHEDULER_STUB_ROOT", "CREDENTIAL_STUB_ROOT" })
                Environment.SetEnvironmentVariable(variable, null);
            Directory.Delete(root, true);
        }

        [Fact]
        public void ListMappedToMariaDbTableIsSavedAsRunNowTask()
        {
            Ui.Run(() =>
            {
                Timer answers = AnswerDialogs();
                SPToDataSource form = new SPToDataSource("", false, 0);
                WalkToMapping(form);
                Ui.Get<DataGridView>(form, "dgvDataMappings").Rows[1].Cells[2].Value = true;
                Next(form, 3);
                Ui.Get<CheckBox>(form, "chkPerformUpdate").Checked = true;
                Ui.Get<CheckBox>(form, "chkPerformDelete").Checked = true;
                Next(form, 4);
                Ui.Get<TextBox>(form, "txt_ConnName_Task").Text = "StaffNow";
                Ui.PostToThisThread();
                Ui.Click(form, "FinishButton_Click");
                DateTime end = DateTime.Now.AddSeconds(60);
                while (Rows().Count < 2 && DateTime.Now < end)
                {
                    Application.DoEvents();
                    System.Threading.Thread.Sleep(20);
                }
                answers.Stop();
                foreach (Form runner in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "TempTaskRunner").ToList()) runner.Close();

                Assert.Equal(DialogResult.OK, form.DialogResult);
                Assert.Contains("Are you sure you want to perform the selected operations?", messages);
                string folder = Path.Combine(root, "data", "RunnowTasks", "StaffNow");
                XElement task = XDocument.Load(Path.Combine(folder, "StaffNow.xml")).Root.Element("TaskProperties");
                Assert.Equal("sptodb", (string)task.Element("TaskType"));
                Assert.Equal(SiteUrl, (string)task.Element("DestinationUrl"));
                Assert.Equal("Staff", (string)task.Element("DestList"));
                Assert.Equal("4", (string)task.Element("DataSourceProvider"));
                Assert.Equal("MySQL ODBC MariaDB Driver", (string)task.Element("OdbcDriver"));
                Assert.Equal("edcsample", (string)task.Element("DataBaseName"));
                Assert.Equal("sptodb_staff", (string)task.Element("TableName"));
                Assert.Equal("SqlAuthentication", (string)task.Element("DbAuthType"));
                Assert.Equal(new[] { "True", "True", "True" }, new[] { "PerformAdd", "PerformUpdate", "PerformDelete" }.Select(n => (string)task.Element(n)));
                Assert.Equal(new[] { "Title (Text)|Title (System.String)|false", "EmpCode (Text)|EmpCode (System.String)|True", "City (Text)|City (System.String)|false" },
                    XDocument.Load(Path.Combine(folder, "Mappings.xml")).Descendants("Column")
                        .Select(c => c.Element("listColumn").Value + "|" + c.Element("dbColumn").Value + "|" + c.Element("refColumn").Value));
                Assert.False(File.Exists(Path.Combine(folder, "ScheduleDetails.xml")));
                Assert.False(Directory.Exists(Path.Combine(root, "scheduler")));
                // the run-now runner the wizard opens copies the list into the table
                Assert.Equal(new[] { "Ann|E1|Oslo", "Bob|E2|Rome" }, Rows());
            });
        }

        [Fact]
        public void ScheduledTaskIsRegisteredAndEditModeReloadsIt()
        {
            Ui.Run(() =>
            {
                Timer answers = AnswerDialogs();
                SPToDataSource form = new SPToDataSource("", false, 0);
                WalkToMapping(form);
                Ui.Get<DataGridView>(form, "dgvDataMappings").Rows[1].Cells[2].Value = true;
                Next(form, 3);
                Ui.Get<CheckBox>(form, "chkPerformUpdate").Checked = true;
                Next(form, 4);
                Ui.Get<TextBox>(form, "txt_ConnName_Task").Text = "StaffWeekly";
                Ui.Get<TextBox>(form, "txtDescription").Text = "staff list to MariaDB";
                Ui.Get<RadioButton>(form, "optEnableTask").Checked = true;
                Ui.Get<ComboBox>(form, "cmbScheduleType").Text = "Weekly";
                Ui.Get<CheckBox>(form, "chkmon").Checked = true;
                Ui.Get<CheckBox>(form, "chkfri").Checked = true;
                Ui.Get<NumericUpDown>(form, "txtwkday").Value = 2;
                Ui.Click(form, "FinishButton_Click");
                Assert.Equal(DialogResult.OK, form.DialogResult);

                string folder = Path.Combine(root, "data", "TaskSettings", "StaffWeekly");
                XElement schedule = XDocument.Load(Path.Combine(folder, "ScheduleDetails.xml")).Root.Element("ScheduleProperties");
                Assert.Equal("Weekly", (string)schedule.Element("ScheduleType"));
                Assert.Equal("MONDAY | FRIDAY", (string)schedule.Element("SelectedWeekDays"));
                Assert.Equal("2", (string)schedule.Element("WeeksInterval"));
                Assert.True(File.Exists(Path.Combine(folder, "Mappings.xml")));
                string registration = File.ReadAllText(Path.Combine(root, "scheduler", "StaffWeekly.task"));
                Assert.Contains("EDCTaskRunner.exe\" \"StaffWeekly\"", registration);
                Assert.Contains("ScheduleRunType=Weekly", registration);
                Assert.Contains("UserName=" + Environment.UserDomainName + "\\" + Environment.UserName, registration);

                SPToDataSource edit = new SPToDataSource("StaffWeekly", true, 0);
                Assert.Equal(SiteUrl, Ui.Get<TextBox>(edit, "txtSharePointSiteUrl").Text);
                Assert.Equal(4, Ui.Get<ComboBox>(edit, "cmbDatabaseType").SelectedIndex);
                Assert.Equal("MySQL ODBC MariaDB Driver", Ui.Get<ComboBox>(edit, "cmbOdbcDriver").Text);
                Assert.Equal("edcsample", Ui.Get<ComboBox>(edit, "cmbDatabaseName").Text);
                Assert.Equal("sptodb_staff", Ui.Get<ComboBox>(edit, "cmbTableName").Text);
                Assert.Equal("edcpass", Ui.Get<TextBox>(edit, "txtDatabasePassword").Text);
                Assert.Equal("staff list to MariaDB", Ui.Get<TextBox>(edit, "txtDescription").Text);
                Assert.Equal(new[] { true, true, false }, new[] { "chkPerformAdd", "chkPerformUpdate", "chkPerformDelete" }.Select(n => Ui.Get<CheckBox>(edit, n).Checked));
                Assert.True(Ui.Get<RadioButton>(edit, "optEnableTask").Checked);
                Assert.Equal("Weekly", Ui.Get<ComboBox>(edit, "cmbScheduleType").Text);
                Assert.Equal(2, Ui.Get<NumericUpDown>(edit, "txtwkday").Value);
                Assert.Equal(new[] { false, true, false, false, false, true, false },
                    new[] { "chksun", "chkmon", "chktue", "chkwed", "chkthur", "chkfri", "chksat" }.Select(n => Ui.Get<CheckBox>(edit, n).Checked));
                Next(edit, 0); // the first Next signs in to the site and lists its lists again
                Next(edit, 1);
                Next(edit, 2);
                answers.Stop();
                Assert.Equal(new[] { "Title (Text)|Title (System.String)|False", "EmpCode (Text)|EmpCode (System.String)|True", "City (Text)|City (System.String)|False" },
                    Ui.Get<DataGridView>(edit, "dgvDataMappings").Rows.Cast<DataGridViewRow>().Where(r => !r.IsNewRow)
                        .Select(r => r.Cells[0].Value + "|" + r.Cells[1].Value + "|" + r.Cells[2].Value));
            });
        }

        [Fact]
        public void SettingsWithoutADataFolderOpenTheWizardOnTheDefaultFolder()
        {
            new XElement("Settings", new XElement("AppdataFolder")).Save(Path.Combine(ConfigFolder, "settings.xml"));
            Ui.Run(() =>
            {
                SPToDataSource form = new SPToDataSource("", false, 0);
                Assert.Equal(ConnectorParent.AppDataPath() + @"\ErrorLog", LogManager.GetInstance().ErrorLogPath);
                form.Dispose();
            });
        }

        [Fact]
        public void MappingWithoutReferenceColumnIsRefused()
        {
            Ui.Run(() =>
            {
                Timer answers = AnswerDialogs();
                SPToDataSource form = new SPToDataSource("", false, 0);
                WalkToMapping(form);
                Ui.Click(form, "BtnNext_Click");
                answers.Stop();
                Assert.Equal("Select at least one reference column", messages.Last());
                Assert.Equal(2, Ui.Get<TabControl>(form, "tabControlWizard").SelectedIndex);
            });
        }

        [Fact]
        public void SourceTableThatCannotBeReadIsShownWhenTheMappingLoads()
        {
            Ui.Run(() =>
            {
                Timer answers = AnswerDialogs();
                SPToDataSource form = new SPToDataSource("", false, 0);
                form.Show();
                ConnectToList(form);
                Ui.Get<ComboBox>(form, "cmbDatabaseType").SelectedIndex = 4;
                Ui.Get<ComboBox>(form, "cmbOdbcDriver").SelectedItem = "MySQL ODBC MariaDB Driver";
                Ui.Get<TextBox>(form, "txtDataSource").Text = "localhost";
                Ui.Get<RadioButton>(form, "rdbSqlAuthentication").Checked = true;
                Ui.Get<ComboBox>(form, "cmbDatabaseUserName").Text = "edcuser";
                Ui.Get<TextBox>(form, "txtDatabasePassword").Text = "edcpass";
                Ui.Get<ComboBox>(form, "cmbDatabaseName").Text = "edcsample";
                Ui.Get<ComboBox>(form, "cmbTableName").Text = "sptodb_staf";
                Ui.Click(form, "BtnNext_Click");
                answers.Stop();
                Assert.Contains(messages, m => m.Contains("sptodb_staf"));
            });
        }

        [Fact]
        public void ScheduleThatCannotBeRegisteredLeavesTheWizardOpenAndTheTaskUnsaved()
        {
            Ui.Run(() =>
            {
                Timer answers = AnswerDialogs();
                SPToDataSource form = new SPToDataSource("", false, 0);
                WalkToDailySchedule(form);
                File.WriteAllText(Path.Combine(root, "scheduler"), ""); // the scheduler cannot register the task
                Ui.Click(form, "FinishButton_Click");
                answers.Stop();
                Assert.NotEqual(DialogResult.OK, form.DialogResult);
                Assert.False(File.Exists(Path.Combine(root, "data", "TaskSettings", "StaffDaily", "StaffDaily.xml")));
            });
        }

        [Fact]
        public void TaskThatCannotBeWrittenIsShownAndLeavesTheWizardOpen()
        {
            Ui.Run(() =>
            {
                Timer answers = AnswerDialogs();
                SPToDataSource form = new SPToDataSource("", false, 0);
                WalkToDailySchedule(form);
                File.WriteAllText(Path.Combine(root, "data", "TaskSettings"), ""); // the task folder cannot be made
                Ui.Click(form, "FinishButton_Click");
                answers.Stop();
                Assert.NotEqual(DialogResult.OK, form.DialogResult);
                Assert.Contains(messages, m => m.Contains("TaskSettings"));
            });
        }

        [Fact]
        public void CsvExportSkipsMappingAndOperations()
        {
            Ui.Run(() =>
            {
                Timer answers = AnswerDialogs();
                SPToDataSource form = new SPToDataSource("", false, 0);
                ConnectToList(form);
                Ui.Get<ComboBox>(form, "cmbDatabaseType").SelectedIndex = 2;
                Ui.Get<TextBox>(form, "txtDataSource").Text = Path.Combine(root, "staff.csv");
                Next(form, 4);
                answers.Stop();
                Ui.Click(form, "btn_Back_Click");
                Assert.Equal(1, Ui.Get<TabControl>(form, "tabControlWizard").SelectedIndex);
            });
        }

        private void ConnectToList(SPToDataSource form)
        {
            Ui.Get<TextBox>(form, "txtSharePointSiteUrl").Text = SiteUrl;
            Ui.Get<TextBox>(form, "txtSharePointPassword").Text = "secret";
            Ui.Click(form, "Connect_Click");
            Ui.Get<ComboBox>(form, "cmbSharePointList").SelectedItem = "Staff";
            Next(form, 1);
        }

        /// <summary>Walked to the last page with EmpCode as the reference column, named StaffDaily and scheduled daily.</summary>
        private void WalkToDailySchedule(SPToDataSource form)
        {
            WalkToMapping(form);
            Ui.Get<DataGridView>(form, "dgvDataMappings").Rows[1].Cells[2].Value = true;
            Next(form, 3);
            Next(form, 4);
            Ui.Get<TextBox>(form, "txt_ConnName_Task").Text = "StaffDaily";
            Ui.Get<RadioButton>(form, "optEnableTask").Checked = true;
            Ui.Get<ComboBox>(form, "cmbScheduleType").Text = "Daily";
        }

        /// <summary>Shown, pages 0 and 1 filled (the MariaDB table over ODBC), Next to the mapping, columns matched by name.</summary>
        private void WalkToMapping(SPToDataSource form)
        {
            form.Show();
            ConnectToList(form);
            Ui.Get<ComboBox>(form, "cmbDatabaseType").SelectedIndex = 4;
            Ui.Get<ComboBox>(form, "cmbOdbcDriver").SelectedItem = "MySQL ODBC MariaDB Driver";
            Ui.Get<TextBox>(form, "txtDataSource").Text = "localhost";
            Ui.Get<RadioButton>(form, "rdbSqlAuthentication").Checked = true;
            Ui.Get<ComboBox>(form, "cmbDatabaseUserName").Text = "edcuser";
            Ui.Get<TextBox>(form, "txtDatabasePassword").Text = "edcpass";
            Ui.Get<ComboBox>(form, "cmbDatabaseName").Text = "edcsample";
            ComboBox tables = Ui.Get<ComboBox>(form, "cmbTableName");
            Ui.Click(form, "Tables_DropDown");
            Assert.Contains("sptodb_staff", tables.Items.Cast<string>());
            tables.SelectedItem = "sptodb_staff";
            Next(form, 2);
            // ticked, unticked and ticked again (the grid fills while its first cell is current), then a click on another cell
            CheckBox sameNames = Ui.Get<CheckBox>(form, "chkAutoSrcMappings");
            sameNames.Checked = true;
            sameNames.Checked = false;
            sameNames.Checked = true;
            DataGridView grid = Ui.Get<DataGridView>(form, "dgvDataMappings");
            grid.CurrentCell = grid[2, 1];
        }

        private static void Next(SPToDataSource form, int expectedPage)
        {
            Ui.Click(form, "BtnNext_Click");
            Assert.Equal(expectedPage, Ui.Get<TabControl>(form, "tabControlWizard").SelectedIndex);
        }

        /// <summary>Answers every message box (Yes where offered, else its first button), keeping its text, and the run-as dialog.</summary>
        private Timer AnswerDialogs()
        {
            Timer timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToList())
                {
                    if (f.GetType().Name.Contains("MessageBox"))
                    {
                        messages.Add((string)f.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(f));
                        List<Button> buttons = f.Controls.OfType<Button>().ToList();
                        (buttons.FirstOrDefault(b => b.Text.Replace("&", "") == "Yes") ?? buttons.First()).PerformClick();
                    }
                    else if (f is ScheduleTaskCredentials)
                    {
                        Ui.Get<TextBox>(f, "txtPassword").Text = "runas";
                        Ui.Get<Button>(f, "btnOk").PerformClick();
                    }
                }
            };
            timer.Start();
            return timer;
        }


        private static List<string> Rows()
        {
            List<string> rows = new List<string>();
            using (OdbcConnection connection = new OdbcConnection(Odbc))
            {
                connection.Open();
                using (OdbcDataReader reader = new OdbcCommand("SELECT Title, EmpCode, City FROM sptodb_staff ORDER BY EmpCode", connection).ExecuteReader())
                    while (reader.Read()) rows.Add(reader.GetString(0) + "|" + reader.GetString(1) + "|" + reader.GetString(2));
            }
            return rows;
        }

        private static void Sql(params string[] statements)
        {
            using (OdbcConnection connection = new OdbcConnection(Odbc))
            {
                connection.Open();
                foreach (string statement in statements)
                    new OdbcCommand(statement, connection).ExecuteNonQuery();
            }
        }
    }
}
