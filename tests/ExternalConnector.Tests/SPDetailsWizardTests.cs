using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Linq;
using Pelvera.Common.Logger;
using Xunit;

namespace ExternalConnector.Tests
{
    /// <summary>
    /// The "Data source to SharePoint list" wizard (frmSPDetails) walked page by page through its own
    /// handlers, against the sample MariaDB database, a CSV file and a site in the SharePoint
    /// stand-in, to the task files it saves; edit mode reads them back.
    /// </summary>
    public class SPDetailsWizardTests : IDisposable
    {
        private const string Site = "http://sp.local/sites/dest";
        private const string BuiltQuery = "SELECT customers.customer_id, customers.name, customers.city FROM customers INNER JOIN orders ON customers.customer_id = orders.customer_id";
        private readonly string root = Path.Combine(Path.GetTempPath(), "edc-spdetails-" + Guid.NewGuid().ToString("N"));
        private readonly string config = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
        private readonly Dictionary<string, string> saved = new Dictionary<string, string>();

        public SPDetailsWizardTests()
        {
            Directory.CreateDirectory(config);
            foreach (string name in new[] { "settings.xml", "eval.xml" })
            {
                string file = Path.Combine(config, name);
                saved[name] = File.Exists(file) ? File.ReadAllText(file) : null;
                if (File.Exists(file)) File.Delete(file);
            }
            // the trial's files as an installer lays them down, and the engine's expired flag clear
            foreach (string name in new[] { "Fennodex.cfg", "Fennodex.lic" })
            {
                string file = Path.Combine(Path.GetDirectoryName(config), name);
                if (!File.Exists(file)) File.Copy(Path.Combine(Path.GetDirectoryName(typeof(SPDetailsWizardTests).Assembly.Location), "LicenseTemplate", name), file);
            }
            Licence.GetField("IsLicenseValid").SetValue(null, false);
            // the program's data folder and the stand-ins' stores, all under one temp folder
            Directory.CreateDirectory(Data);
            File.WriteAllText(Path.Combine(config, "settings.xml"), "<DocumentElement><AppdataFolder><Location>" + Data + "</Location></AppdataFolder></DocumentElement>");
            Environment.SetEnvironmentVariable("SHAREPOINT_STUB_ROOT", Path.Combine(root, "sp"));
            Environment.SetEnvironmentVariable("SCHEDULER_STUB_ROOT", Path.Combine(root, "scheduler"));
            Environment.SetEnvironmentVariable("CREDENTIAL_STUB_ROOT", Path.Combine(root, "credentials"));
            string web = Path.Combine(root, "sp", "sp.local", "sites", "dest");
            Directory.CreateDirectory(Path.Combine(web, "Lists", "Customers"));
            File.WriteAllText(Path.Combine(web, "web.xml"), "<Web Title=\"Destination\"/>");
            File.WriteAllText(Path.Combine(web, "Lists", "Customers", "list.xml"),
                "<List Title=\"Customers\" BaseTemplate=\"100\"><Fields><Field Name=\"Customer_id\" DisplayName=\"Customer_id\" Type=\"Number\"/>" +
                "<Field Name=\"Name\" DisplayName=\"Name\" Type=\"Text\"/><Field Name=\"City\" DisplayName=\"City\" Type=\"Text\"/></Fields><Items/></List>");
            File.WriteAllText(Csv, "person,email\r\nAnn,ann@example.local\r\nBob,bob@example.local\r\n");
        }

        private string Data { get { return Path.Combine(root, "data"); } }
        private static Type Licence { get { return typeof(Licensing.LicenseManager).Assembly.GetType("Licensing.LicenseUtilities"); } }
        private string Csv { get { return Path.Combine(root, "people.csv"); } }

        public void Dispose()
        {
            foreach (KeyValuePair<string, string> file in saved)
            {
                string path = Path.Combine(config, file.Key);
                if (file.Value != null) File.WriteAllText(path, file.Value);
                else if (File.Exists(path)) File.Delete(path);
            }
            foreach (string name in new[] { "SHAREPOINT_STUB_ROOT", "SCHEDULER_STUB_ROOT", "CREDENTIAL_STUB_ROOT" })
            {
                Environment.SetEnvironmentVariable(name, null);
            }
            MainForm.FinalQuery = string.Empty;
            MainForm.tables.Clear();
            MainForm.selectedcolumns.Clear();
            MainForm.joinPreviewDetails.Clear();
            LogManager.GetInstance().ErrorLogPath = null;
            LogManager.GetInstance().ProductName = null;
            Directory.Delete(root, true);
        }

        private static T Get<T>(Form form, string name)
        {
            MemberInfo member = form.GetType().GetMember(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).First();
            return (T)(member is FieldInfo ? ((FieldInfo)member).GetValue(form) : ((PropertyInfo)member).GetValue(form));
        }


        private static int Page(Form form)
        {
            return Get<TabControl>(form, "wizardTab").SelectedIndex;
        }

        /// <summary>Ticks a check box as a click does: it takes the focus first (a grid being edited lets go).</summary>
        private static void Tick(CheckBox box)
        {
            box.Focus();
            box.Checked = true;
        }

        /// <summary>
        /// "Map the columns of the same name" ticked, unticked and ticked again (the grid fills while its
        /// first cell is current), then a click on the first row's reference cell: the row keeps its mapping.
        /// </summary>
        private static void MapSameNamesAndTickFirstReference(Form form, int referenceColumn)
        {
            DataGridView grid = Get<DataGridView>(form, "gridColumnMapping");
            CheckBox sameNames = Get<CheckBox>(form, "chkMapSameNameColumns");
            Tick(sameNames);
            sameNames.Checked = false;
            sameNames.Checked = true;
            object mapped = grid[0, 0].Value;
            grid.CurrentCell = grid[referenceColumn, 0];
            Assert.Equal(mapped, grid[0, 0].Value);
            grid[referenceColumn, 0].Value = true;
        }

        private static void Next(Form form)
        {
            Ui.Click(form, "btnNext_Click");
        }

        /// <summary>Presses OK on the next message box and hands back its text.</summary>
        private static Func<string> MessageText()
        {
            string text = null;
            Ui.WhenShown(f => f.GetType().Name.Contains("MessageBox"), f =>
            {
                text = (string)f.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(f);
                f.Controls.OfType<Button>().First().PerformClick();
            });
            return () => text;
        }

        /// <summary>Page 1 with the destination site; the trial asks to keep to this site (its first).</summary>
        private void DestinationPage(Form form)
        {
            Assert.Equal(1, Page(form));
            Get<TextBox>(form, "txtSharePointSiteUrl").Text = Site;
            Get<ComboBox>(form, "cmbSharePointAuthentication").SelectedIndex = 0;
            Get<ComboBox>(form, "cmbSharePointUserName").Text = @"CONTOSO\alice";
            Get<TextBox>(form, "txtSharePointPassword").Text = "alice-pw";
            File.Delete(Path.Combine(config, "eval.xml"));
            Ui.AnswerMessageBox("Yes");
            Next(form);
            Assert.Equal(2, Page(form));
        }

        /// <summary>MariaDB over ODBC into the existing list "Customers", scheduled weekly; the query typed or from the query builder.</summary>
        private void SaveMariaDbTask(bool queryBuilder = false)
        {
            Ui.Run(() =>
            {
                frmSPDetails form = new frmSPDetails("", false, 0);
                form.Show();
                Assert.Equal(Product.EvalTypeEnum.Eval, Product.EvalType);
                Get<ComboBox>(form, "cboSourceType").SelectedIndex = 5;
                Get<ComboBox>(form, "cboODBCDriver").SelectedItem = "MySQL ODBC MariaDB Driver";
                Get<TextBox>(form, "txtServerName").Text = "localhost";
                Get<RadioButton>(form, "rdbSqlAuthentication").Checked = true;
                Get<ComboBox>(form, "cmbDatabaseUserName").Text = "edcuser";
                Get<TextBox>(form, "txtDatabasePassword").Text = "edcpass";
                Get<ComboBox>(form, "cmbDatabaseName").Text = "edcsample";
                Next(form);
                DestinationPage(form);

                Assert.Contains("Customers", Get<ComboBox>(form, "cmbExistingList").Items.Cast<string>());
                Get<ComboBox>(form, "cmbExistingList").SelectedItem = "Customers";
                Get<ComboBox>(form, "cmbOverwriteCondition").SelectedIndex = 2;
                Next(form);
                Assert.Equal(3, Page(form));
                Assert.Equal("Driver=MySQL ODBC MariaDB Driver; Server=localhost; Database=edcsample; User=edcuser; Option=3", Get<Label>(form, "lbl_Conn_string").Text);

                if (queryBuilder)
                {
                    // the builder (MainForm) opens on the source; its results are its statics when it closes
                    Ui.WhenShown(f => f is MainForm, f =>
                    {
                        MainForm.tables.AddRange(new[] { "customers", "orders" });
                        MainForm.selectedcolumns.AddRange(new[] { "customers.customer_id", "customers.name", "customers.city" });
                        MainForm.joinPreviewDetails.Add(new JoinMapping { leftTable = "customers", rightTable = "orders", leftColumn = "customer_id", rightCOlumn = "customer_id", joinType = "INNER JOIN", joinOperator = "=" });
                        MainForm.FinalQuery = BuiltQuery;
                        f.Close();
                    });
                    Ui.Click(form, "btnQueryBuilder_Click");
                    Assert.True(Get<RadioButton>(form, "optstoreproc").Checked);
                    Assert.Equal(BuiltQuery, Get<TextBox>(form, "txt_stp").Text);
                }
                else
                {
                    Get<TextBox>(form, "txt_query").Text = "select customer_id, name, city from customers";
                }
                Next(form);
                Assert.Equal(5, Page(form));
                MapSameNamesAndTickFirstReference(form, 2);
                Next(form);
                Assert.Equal(6, Page(form));

                Get<TextBox>(form, "txtTaskName").Text = "MariaCustomers";
                Get<TextBox>(form, "txtDescription").Text = "customers from MariaDB";
                Get<RadioButton>(form, "ScheduleRadioButton").Checked = true;
                Get<ComboBox>(form, "cboScheduleType").SelectedItem = "Weekly";
                Get<NumericUpDown>(form, "numWeeksInterval").Value = 2;
                Get<CheckBox>(form, "chkMonday").Checked = true;
                Get<CheckBox>(form, "chkFriday").Checked = true;
                Ui.WhenShown(f => f is ScheduleTaskCredentials, f =>
                {
                    Ui.Get<TextBox>(f, "txtUserName").Text = @"CONTOSO\runner";
                    Ui.Get<TextBox>(f, "txtPassword").Text = "runner-pw";
                    Ui.Get<Button>(f, "btnOk").PerformClick();
                });
                Ui.Click(form, "btnFinish_Click");
                Assert.True(form.IsDisposed);
            });
        }

        [Fact]
        public void MariaDbSourceIsSavedAsAScheduledTaskIntoAnExistingList()
        {
            SaveMariaDbTask();

            string folder = Path.Combine(Data, "TaskSettings", "MariaCustomers");
            XElement task = XDocument.Load(Path.Combine(folder, "MariaCustomers.xml")).Root.Element("TaskProperties");
            Assert.Equal("dbtosp", (string)task.Element("TaskType"));
            Assert.Equal("5", (string)task.Element("DataSourceProvider"));
            Assert.Equal("MySQL ODBC MariaDB Driver", (string)task.Element("OdbcDriver"));
            Assert.Equal("localhost", (string)task.Element("DataSource"));
            Assert.Equal("SqlAuthentication", (string)task.Element("DbAuthType"));
            Assert.Equal("edcuser", (string)task.Element("DbUserName"));
            Assert.Equal("edcsample", (string)task.Element("DataBaseName"));
            Assert.Equal(Site, (string)task.Element("DestinationUrl"));
            Assert.Equal("WindowsAuthentication", (string)task.Element("DestSpAuthenticationType"));
            Assert.Equal(@"CONTOSO\alice", (string)task.Element("DestWndUserName"));
            Assert.Equal("Customers", (string)task.Element("DestList"));
            Assert.Equal("false", (string)task.Element("ListCreated"));
            Assert.Equal("Manual", (string)task.Element("QueryType"));
            Assert.Equal("select customer_id, name, city from customers", (string)task.Element("SelectStatement"));
            Assert.Equal("Update the existing list item", (string)task.Element("OverWriteConditions"));
            Assert.Equal("True", (string)task.Element("RdbDestination"));
            Assert.Equal("customers from MariaDB", (string)task.Element("Description"));

            var mappings = XDocument.Load(Path.Combine(folder, "Mappings.xml")).Descendants("Column")
                .Select(c => (string)c.Element("listColumn") + " = " + ((string)c.Element("dbColumn")).Split(' ')[0] + " " + (string)c.Element("refColumn"));
            Assert.Equal(new[] { "Customer_id (Number) = customer_id True", "Name (Text) = name false", "City (Text) = city false" }, mappings);

            XElement schedule = XDocument.Load(Path.Combine(folder, "ScheduleDetails.xml")).Root.Element("ScheduleProperties");
            Assert.Equal("Weekly", (string)schedule.Element("ScheduleType"));
            Assert.Equal("2", (string)schedule.Element("WeeksInterval"));
            Assert.Equal("MONDAY | FRIDAY", (string)schedule.Element("SelectedWeekDays"));
            Assert.Equal(@"CONTOSO\runner", (string)schedule.Element("UserName"));
            string registration = File.ReadAllText(Path.Combine(root, "scheduler", "MariaCustomers.task"));
            Assert.Contains("EDCTaskRunner.exe\" \"MariaCustomers\"", registration);
            Assert.Contains("SelectedWeekDays=MONDAY | FRIDAY", registration);

            // the destination's password is stored under the destination user, the database's under its user
            ProfileManager profiles = new ProfileManager();
            Assert.Equal("alice-pw", ((NetworkCredential)profiles.GetNetworkCredential(@"CONTOSO\alice")).Password);
            Assert.Equal("edcpass", ((NetworkCredential)profiles.GetNetworkCredential("edcuser")).Password);
        }

        [Fact]
        public void QueryBuilderChoiceOpensMainFormAndItsJoinIsSaved()
        {
            SaveMariaDbTask(true);

            string folder = Path.Combine(Data, "TaskSettings", "MariaCustomers");
            XElement task = XDocument.Load(Path.Combine(folder, "MariaCustomers.xml")).Root.Element("TaskProperties");
            Assert.Equal("QueryBuilder", (string)task.Element("QueryType"));
            Assert.Equal(BuiltQuery, (string)task.Element("SelectStatement"));
            XElement join = XDocument.Load(Path.Combine(folder, "JoinMappings.xml")).Root.Element("Mappings").Element("Join");
            Assert.Equal("customers orders customer_id customer_id INNER JOIN", string.Join(" ", new[] { "leftTable", "rightTable", "leftColumn", "rightCOlumn", "joinType" }.Select(n => (string)join.Element(n))));
            XElement properties = XDocument.Load(Path.Combine(folder, "JoinProperties.xml")).Root.Element("JoinMappings");
            Assert.Equal("customers,orders", (string)properties.Element("SelectedTables"));
            Assert.Equal("customers.customer_id,customers.name,customers.city", (string)properties.Element("SelectedColumns"));
            Assert.Equal(BuiltQuery, (string)properties.Element("FinalQuery"));
        }

        [Fact]
        public void CsvSourceIsSavedAsARunNowTaskIntoANewListAndRuns()
        {
            Ui.Run(() =>
            {
                frmSPDetails form = new frmSPDetails("", false, 0);
                form.Show();
                Get<ComboBox>(form, "cboSourceType").SelectedIndex = 2;
                Get<TextBox>(form, "txtServerName").Text = Csv;
                Next(form);
                DestinationPage(form);

                Get<RadioButton>(form, "rdbNewList").Checked = true;
                Get<TextBox>(form, "txtNewListName").Text = "People";
                Get<ComboBox>(form, "cmbListTemplate").SelectedItem = "Contacts";
                Next(form);
                Assert.Equal(4, Page(form));
                Assert.Equal(2, Get<DataGridView>(form, "dataGridView1").Rows.Count);
                Next(form);
                Assert.Equal(5, Page(form));
                MapSameNamesAndTickFirstReference(form, 3);
                Next(form);

                Get<TextBox>(form, "txtTaskName").Text = "CsvPeople";
                Ui.PostToThisThread();
                Ui.AnswerMessageBox("No");
                Ui.Click(form, "btnFinish_Click");
                Assert.True(form.IsDisposed);

                // Run now: the runner copies the rows into the new list, asks whether to show it and closes
                DateTime end = DateTime.Now.AddSeconds(60);
                while (Application.OpenForms.Cast<Form>().Any(f => f.GetType().Name == "TempTaskRunner") && DateTime.Now < end)
                {
                    Application.DoEvents();
                    System.Threading.Thread.Sleep(20);
                }
                Assert.DoesNotContain(Application.OpenForms.Cast<Form>(), f => f.GetType().Name == "TempTaskRunner");
            });

            // the list made with the grid's columns, the file's rows in it
            XElement list = XDocument.Load(Path.Combine(root, "sp", "sp.local", "sites", "dest", "Lists", "People", "list.xml")).Root;
            Assert.Equal("105", (string)list.Attribute("BaseTemplate"));
            Assert.Equal(new[] { "person Text", "email Text" }, list.Descendants("Field").Select(f => (string)f.Attribute("DisplayName") + " " + (string)f.Attribute("Type")));

            Assert.Equal(new[] { "Ann ann@example.local", "Bob bob@example.local" }, list.Element("Items").Elements("Item").Select(i => (string)i.Element("person") + " " + (string)i.Element("email")));
            string folder = Path.Combine(Data, "RunnowTasks", "CsvPeople");
            XElement task = XDocument.Load(Path.Combine(folder, "CsvPeople.xml")).Root.Element("TaskProperties");
            Assert.Equal("2", (string)task.Element("DataSourceProvider"));
            Assert.Equal(Csv, (string)task.Element("DataSource"));
            Assert.Equal("People", (string)task.Element("DestList"));
            Assert.Equal("true", (string)task.Element("ListCreated"));
            Assert.Equal("Contacts", (string)task.Element("ListTemplateType"));
            var mappings = XDocument.Load(Path.Combine(folder, "Mappings.xml")).Descendants("Column")
                .Select(c => (string)c.Element("listColumn") + " = " + (string)c.Element("dbColumn") + " " + (string)c.Element("refColumn"));
            Assert.Equal(new[] { "person (Text) = person (System.String) True", "email (Text) = email (System.String) false" }, mappings);
        }

        [Fact]
        public void NextStopsOnAMissingRequiredFieldWithTheWizardsMessage()
        {
            Ui.Run(() =>
            {
                frmSPDetails form = new frmSPDetails("", false, 0);
                form.Show();
                Get<ComboBox>(form, "cboSourceType").SelectedIndex = 5;
                Get<ComboBox>(form, "cboODBCDriver").SelectedItem = "MySQL ODBC MariaDB Driver";
                Func<string> text = MessageText();
                Next(form);
                Assert.Equal("Database server name cannot be null", text());
                Assert.Equal(0, Page(form));

                Get<TextBox>(form, "txtServerName").Text = "localhost";
                Get<RadioButton>(form, "rdbSqlAuthentication").Checked = true;
                text = MessageText();
                Next(form);
                Assert.Equal("User name cannot be null", text());
                Assert.Equal(0, Page(form));

                Get<ComboBox>(form, "cboSourceType").SelectedIndex = 2;
                Get<TextBox>(form, "txtServerName").Text = Path.Combine(root, "missing.csv");
                text = MessageText();
                Next(form);
                Assert.Equal("Select a valid .csv file", text());

                Get<TextBox>(form, "txtServerName").Text = Csv;
                Next(form);
                text = MessageText();
                Next(form);
                Assert.Equal("Enter a valid site URL", text());
                Assert.Equal(1, Page(form));
                form.Close();
            });
        }

        [Fact]
        public void EditModeReloadsTheSavedTaskOnEveryPage()
        {
            SaveMariaDbTask();
            Ui.Run(() =>
            {
                frmSPDetails form = new frmSPDetails("MariaCustomers", true, 0);
                form.Show();
                Assert.Equal(5, Get<ComboBox>(form, "cboSourceType").SelectedIndex);
                Assert.Equal("MySQL ODBC MariaDB Driver", Get<ComboBox>(form, "cboODBCDriver").SelectedItem);
                Assert.Equal("localhost", Get<TextBox>(form, "txtServerName").Text);
                Assert.True(Get<RadioButton>(form, "rdbSqlAuthentication").Checked);
                Assert.Equal("edcuser", Get<ComboBox>(form, "cmbDatabaseUserName").Text);
                Assert.Equal("edcpass", Get<TextBox>(form, "txtDatabasePassword").Text);
                Assert.Equal("edcsample", Get<ComboBox>(form, "cmbDatabaseName").Text);
                Assert.Equal("Driver=MySQL ODBC MariaDB Driver; Server=localhost; Database=edcsample; User=edcuser; Option=3", Get<Label>(form, "lbl_Conn_string").Text);
                Assert.Equal(Site, Get<TextBox>(form, "txtSharePointSiteUrl").Text);
                Assert.Equal("alice-pw", Get<TextBox>(form, "txtSharePointPassword").Text);
                Assert.Equal("select customer_id, name, city from customers", Get<TextBox>(form, "txt_query").Text);
                Assert.Equal("Update the existing list item", Get<ComboBox>(form, "cmbOverwriteCondition").Text);
                Assert.Equal("MariaCustomers", Get<TextBox>(form, "txtTaskName").Text);
                Assert.Equal("customers from MariaDB", Get<TextBox>(form, "txtDescription").Text);
                Assert.True(Get<RadioButton>(form, "ScheduleRadioButton").Checked);
                Assert.Equal("Weekly", Get<ComboBox>(form, "cboScheduleType").Text);
                Assert.Equal(2, Get<NumericUpDown>(form, "numWeeksInterval").Value);
                Assert.True(Get<CheckBox>(form, "chkMonday").Checked && Get<CheckBox>(form, "chkFriday").Checked && !Get<CheckBox>(form, "chkSunday").Checked);

                Next(form);
                Next(form);
                Assert.Equal("Customers", Get<ComboBox>(form, "cmbExistingList").Text);
                Next(form);
                Next(form);
                Assert.Equal(5, Page(form));
                DataGridView grid = Get<DataGridView>(form, "gridColumnMapping");
                Assert.Equal("Customer_id (Number)", grid[0, 0].Value);
                Assert.Equal(true, grid[2, 0].Value);
                Assert.Equal("City (Text)", grid[0, 2].Value);
                form.Close();
            });
        }
    
        [Fact]
        public void ExpiredTrialStopsTheWizard()
        {
            string usage = Path.Combine(Path.GetDirectoryName(config), "Fennodex.lic");
            string kept = File.ReadAllText(usage);
            try
            {
                // 31 days of use stamped in the trial's usage file, in the engine's own cipher
                MethodInfo transform = Licence.GetMethod("TransformText", BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic);
                string text = (string)transform.Invoke(null, new object[] { 1, kept });
                text = string.Join("|", text.Split('|').Where(f => !f.StartsWith("[DATE]")).Concat(Enumerable.Range(-30, 31)
                    .Select(d => "[DATE]=[" + DateTime.Now.AddDays(d).ToString("G", System.Globalization.CultureInfo.InvariantCulture) + "]")));
                File.WriteAllText(usage, (string)transform.Invoke(null, new object[] { 0, text }));
                Ui.Run(() =>
                {
                    Func<string> message = MessageText();
                    frmSPDetails form = new frmSPDetails("", false, 0);
                    Assert.StartsWith("You have reached Day 30 in this 30-day evaluation version", message());
                    Assert.Equal(Product.EvalTypeEnum.Expired, Product.EvalType);
                    // it closes as it loads; were it to stay open, this closes it and the test fails.
                    // Mono paints the form once even when Load closes it, so only a form not closing counts.
                    bool shown = false, closing = false;
                    form.FormClosing += (s, e) => closing = true;
                    Ui.WhenShown(f => f == form && !closing, f => { shown = true; f.Close(); });
                    form.ShowDialog();
                    Assert.False(shown);
                });
            }
            finally
            {
                File.WriteAllText(usage, kept);
                Licence.GetField("IsLicenseValid").SetValue(null, false);
            }
        }
    }
}
