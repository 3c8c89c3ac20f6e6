using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Linq;
using Xunit;

namespace ExternalConnector.Tests
{
    /// <summary>
    /// The Exchange to SharePoint wizard driven tab by tab: public folders and a recipient's mail
    /// folders from the Exchange stand-in, mapped to lists of the SharePoint stand-in, saved as
    /// run-now and scheduled tasks.
    /// </summary>
    public class ExchangeConnectorTests : IDisposable
    {
        private const string Site = "http://sp.example.local/sites/mail";
        private static readonly string ConfigFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
        private static readonly string[] ConfigFiles = { "settings.xml", "eval.xml" };
        private static readonly string LicenceFolder = Path.GetDirectoryName(ConfigFolder);
        private readonly string root = Path.Combine(Path.GetTempPath(), "edc-exchconn-" + Guid.NewGuid().ToString("N"));
        private readonly string data;
        private readonly string[] savedConfig;
        private readonly string[] savedLog;

        public ExchangeConnectorTests()
        {
            data = Path.Combine(root, "data");
            Pelvera.Common.Logger.LogManager log = Pelvera.Common.Logger.LogManager.GetInstance();
            savedLog = new[] { log.ErrorLogPath, log.ProductName, log.ProductLongName, log.GatewaySignalName, log.ProductVersion };
            Directory.CreateDirectory(data);
            foreach (string name in new[] { "EXCHANGE_STUB_ROOT", "SHAREPOINT_STUB_ROOT", "SCHEDULER_STUB_ROOT", "CREDENTIAL_STUB_ROOT" })
            {
                Environment.SetEnvironmentVariable(name, Path.Combine(root, name));
            }
            string exchange = Path.Combine(root, "EXCHANGE_STUB_ROOT");
            Mailbox(exchange, "admin@example.local", "Administrator", "admin", "Inbox", "Junk E-mail");
            Mailbox(exchange, "ann@example.local", "Ann Smith", "ann", "Inbox", "Inbox/Projects", "Sent Items"); // no "Junk E-mail": the wizard's impersonation check binds it
            Directory.CreateDirectory(Path.Combine(exchange, "PublicFolders", "Sales", "2024"));
            Directory.CreateDirectory(Path.Combine(exchange, "PublicFolders", "Support"));
            string site = Path.Combine(root, "SHAREPOINT_STUB_ROOT", "sp.example.local", "sites", "mail");
            Directory.CreateDirectory(Path.Combine(site, "Lists", "Mails"));
            File.WriteAllText(Path.Combine(site, "web.xml"), "<Web Title=\"Mail\"/>");
            File.WriteAllText(Path.Combine(site, "Lists", "Mails", "list.xml"),
                "<List Title=\"Mails\" BaseTemplate=\"100\"><Fields><Field Name=\"Sender\" DisplayName=\"Sender\" Type=\"Text\"/></Fields>" +
                "<Items><Item ID=\"1\"><FSObjType>1</FSObjType><FileLeafRef>Archive</FileLeafRef><Title>Archive</Title></Item></Items></List>");

            Directory.CreateDirectory(ConfigFolder);
            foreach (string name in new[] { "Fennodex.cfg", "Fennodex.lic" })
            {
                if (!File.Exists(Path.Combine(LicenceFolder, name)))
                {
                    File.Copy(Path.Combine(Path.GetDirectoryName(typeof(ExchangeConnectorTests).Assembly.Location), "LicenseTemplate", name), Path.Combine(LicenceFolder, name));
                }
            }
            savedConfig = ConfigFiles.Select(f => File.Exists(Path.Combine(ConfigFolder, f)) ? File.ReadAllText(Path.Combine(ConfigFolder, f)) : null).ToArray();
            File.Delete(Path.Combine(ConfigFolder, "eval.xml"));
            new XDocument(new XElement("DocumentElement", new XElement("AppdataFolder", new XElement("Location", data)))).Save(Path.Combine(ConfigFolder, "settings.xml"));
        }

        public void Dispose()
        {
            Pelvera.Common.Logger.LogManager log = Pelvera.Common.Logger.LogManager.GetInstance();
            log.ErrorLogPath = savedLog[0];
            log.ProductName = savedLog[1];
            log.ProductLongName = savedLog[2];
            log.GatewaySignalName = savedLog[3];
            log.ProductVersion = savedLog[4];
            for (int i = 0; i < ConfigFiles.Length; i++)
            {
                string file = Path.Combine(ConfigFolder, ConfigFiles[i]);
                if (savedConfig[i] == null) File.Delete(file); else File.WriteAllText(file, savedConfig[i]);
            }
            foreach (string name in new[] { "EXCHANGE_STUB_ROOT", "SHAREPOINT_STUB_ROOT", "SCHEDULER_STUB_ROOT", "CREDENTIAL_STUB_ROOT" })
            {
                Environment.SetEnvironmentVariable(name, null);
            }
            if (Directory.Exists(root) && Environment.GetEnvironmentVariable("EXCHCONN_KEEP") == null) Directory.Delete(root, true);
        }

        private static void Mailbox(string store, string smtp, string name, string alias, params string[] folders)
        {
            string box = Path.Combine(store, "Mailboxes", smtp);
            Directory.CreateDirectory(box);
            File.WriteAllText(Path.Combine(box, "mailbox.xml"), string.Format("<Mailbox DisplayName=\"{0}\" Alias=\"{1}\" Password=\"P@ss1\" Domain=\"CONTOSO\"/>", name, alias));
            foreach (string folder in folders)
            {
                Directory.CreateDirectory(Path.Combine(box, folder));
            }
        }

        [Fact]
        public void PublicFolderChosenFilteredAndMappedIsSavedAsRunNowTask()
        {
            Ui.Run(() =>
            {
                ExchangeConnector form = Open("publicfolders");
                SignInOnline(form);
                Assert.Equal(2, Tab(form));
                WaitWhile(() => Get<System.ComponentModel.BackgroundWorker>(form, "bwLoadData").IsBusy);
                TreeNode publicFolders = Get<TreeView>(form, "tvExchangeStructure").Nodes[0];
                Assert.Equal(new[] { "Sales", "Support" }, publicFolders.Nodes.Cast<TreeNode>().Select(n => n.Text));
                Get<RadioButton>(form, "rdbAvailableFolders").Checked = true;
                publicFolders.Nodes["Sales"].Nodes["2024"].Checked = true;
                Next(form);

                Assert.Equal(3, Tab(form));
                TreeNode attributes = Get<TreeView>(form, "tvwFolderAttributes").Nodes[0];
                attributes.Nodes.Cast<TreeNode>().Single(n => n.Text == "From (System.String)").Checked = true;
                attributes.Nodes.Cast<TreeNode>().Single(n => n.Text == "Subject (System.String)").Checked = true;
                Next(form);

                Ui.WhenShown(f => f is ContentFilter, f =>
                {
                    Get<TextBox>(f, "txtWords").Text = "Report; Offer";
                    Get<Button>(f, "btnOk").PerformClick();
                });
                Ui.Click(form, "btncontentfilter_Click");
                Get<RadioButton>(form, "rdItm_Or").Checked = true;
                Next(form);
                Get<RadioButton>(form, "rdbAttachments").Checked = true;
                Next(form);

                SignInSharePoint(form);
                ComboBox lists = Get<ComboBox>(form, "Cmb_LName");
                Assert.Equal(new object[] { "Mails" }, lists.Items.Cast<object>());
                Get<RadioButton>(form, "rdoSpecificFolder").Checked = true;
                Next(form);

                Assert.Equal(8, Tab(form));
                TreeView target = Get<TreeView>(form, "tvTargetFolders");
                target.SelectedNode = target.Nodes["root"].Nodes["/sites/mail/Lists/Mails/Archive"];
                Next(form);

                Assert.Equal(10, Tab(form));
                DataGridView mapping = Get<DataGridView>(form, "gridColumnMapping");
                mapping.Rows.Add("Sender (Text)", "From (System.String)", true);
                mapping.Rows.Add("Title (Text)", "Subject (System.String)", false);
                Next(form);

                Assert.Equal(11, Tab(form));
                Get<TextBox>(form, "txtConnectionName").Text = "Sales2024";
                Ui.AnswerMessageBox("No");
                Ui.Click(form, "lnkFinish_Click");
                Assert.True(form.IsDisposed);
                WaitWhile(() => Application.OpenForms.Cast<Form>().Any(f => f.GetType().Name == "TempTaskRunner" && !f.IsDisposed));
                Assert.DoesNotContain(Application.OpenForms.Cast<Form>(), f => f.GetType().Name == "TempTaskRunner" && !f.IsDisposed);
            });

            string task = Path.Combine(data, "RunnowTasks", "Sales2024");
            XElement properties = XElement.Load(Path.Combine(task, "Sales2024.xml")).Element("TaskProperties");
            Assert.Equal("extosp", (string)properties.Element("TaskType"));
            Assert.Equal("Exchange Online", (string)properties.Element("DataBaseName"));
            Assert.Equal("admin@example.local", (string)properties.Element("DbUserName"));
            Assert.Equal(Site, (string)properties.Element("DestinationUrl"));
            Assert.Equal("Mails", (string)properties.Element("DestList"));
            Assert.Equal("availablefolders", (string)properties.Element("SelectedFolderOption"));
            Assert.Equal("attachments", (string)properties.Element("MailItemSettings"));
            Assert.Equal("or", (string)properties.Element("ItemFilterSettings"));
            Assert.Equal("/sites/mail/Lists/Mails/Archive", (string)properties.Element("TargetFolderPath"));
            Assert.Equal("true", (string)properties.Element("TargetSpecificFolder"), ignoreCase: true);

            string folderId = (string)XElement.Load(Path.Combine(task, "SelectedFolders.xml")).Element("FolderIds").Element("FolderId");
            Assert.Equal("PublicFolders/Sales/2024", System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(folderId)));
            Assert.Equal(new[] { "Subject|Contains|Report | Offer|false" }, Conditions(task));
            Assert.Equal(new[] { "Sender (Text)|From (System.String)|True", "Title (Text)|Subject (System.String)|False" },
                XElement.Load(Path.Combine(task, "Mappings.xml")).Descendants("Column").Select(c => string.Join("|", (string)c.Element("listColumn"), (string)c.Element("dbColumn"), (string)c.Element("refColumn"))));
            Assert.Equal(new[] { "Public Folders|From (System.String)", "Public Folders|Subject (System.String)" },
                XElement.Load(Path.Combine(task, "AttributeMapping.xml")).Descendants("Join").Select(j => (string)j.Element("folderName") + "|" + (string)j.Element("folderColumnName")));

            // edited, the saved mapping fills the grid; a click on another cell keeps its first row
            Ui.Run(() =>
            {
                Ui.PostToThisThread();
                ExchangeConnector edit = new ExchangeConnector("Sales2024", true, 1, "publicfolders");
                edit.Show();
                foreach (int tab in new[] { 2, 3, 4, 5, 6, 7, 8, 10 })
                {
                    Next(edit);
                    Assert.Equal(tab, Tab(edit));
                }
                DataGridView mapping = Get<DataGridView>(edit, "gridColumnMapping");
                mapping.CurrentCell = mapping[2, 1];
                Assert.Equal(new object[] { "Sender (Text)", "From (System.String)", true }, mapping.Rows[0].Cells.Cast<DataGridViewCell>().Select(c => c.Value));
                edit.Dispose();
            });
        }

        [Fact]
        public void RecipientMailFolderMappedToNewListIsSavedAsScheduledTask()
        {
            Ui.Run(() =>
            {
                ExchangeConnector form = Open("messagefolders");
                SignInOnline(form);
                Assert.Equal(1, Tab(form));
                Ui.WhenShown(f => f is RecipientPicker, f =>
                {
                    ListView users = Get<ListView>(f, "lvUsers");
                    users.Items.Cast<ListViewItem>().Single(i => i.SubItems[1].Text == "ann@example.local").Selected = true;
                    Get<Button>(f, "btnOk").PerformClick();
                });
                Ui.Click(form, "btnRecAdd_Click");
                Next(form);

                Assert.Equal(2, Tab(form));
                WaitWhile(() => Get<System.ComponentModel.BackgroundWorker>(form, "bwLoadData").IsBusy);
                TreeNode ann = Get<TreeView>(form, "tvExchangeStructure").Nodes[0].Nodes.Cast<TreeNode>().Single();
                Assert.Equal("Ann Smith", ann.Text);
                Assert.Equal(new[] { "Inbox", "Junk E-mail", "Sent Items" }, ann.Nodes.Cast<TreeNode>().Select(n => n.Text));
                Get<RadioButton>(form, "rdbAvailableFolders").Checked = true;
                ann.Nodes["Inbox"].Nodes["Projects"].Checked = true;
                Next(form);
                Next(form);

                Ui.WhenShown(f => f is DateRangeFilter, f =>
                {
                    Get<ComboBox>(f, "drpDateRangeConditions").SelectedIndex = 3;
                    Get<Button>(f, "btnOk").PerformClick();
                });
                Ui.Click(form, "btndaterange_Click");
                Next(form);
                Get<RadioButton>(form, "rdbDataAndAttachments").Checked = true;
                Next(form);

                SignInSharePoint(form);
                Get<RadioButton>(form, "rdbNewList").Checked = true;
                Get<TextBox>(form, "Txt_thDstName").Text = "Ann Mail";
                Next(form);

                Assert.Equal(10, Tab(form));
                DataGridView mapping = Get<DataGridView>(form, "gridColumnMapping");
                Assert.Equal(4, mapping.Columns.Count);
                mapping.Rows.Add("Topic", "Single line of text", "Subject (System.String)", true);
                Next(form);

                Get<TextBox>(form, "txtConnectionName").Text = "AnnProjects";
                Get<RadioButton>(form, "rdbSchedule").Checked = true;
                Get<ComboBox>(form, "drpScheduleType").SelectedIndex = 2;
                Get<NumericUpDown>(form, "numMonthlyDay").Value = 15;
                Ui.WhenShown(f => f is SelectMonths, f =>
                {
                    foreach (CheckBox month in new[] { "chkJan", "chkFeb", "chkMar", "chkApril", "chkMay", "chkJune", "chkJuly", "chkAug", "chkSep", "chkOct", "chkNov", "chkDec" }.Select(n => Get<CheckBox>(f, n)))
                    {
                        month.Checked = month.Name == "chkJan" || month.Name == "chkJuly";
                    }
                    Get<Button>(f, "cmdOk").PerformClick();
                });
                Ui.Click(form, "cmdMonths_Click");
                Ui.WhenShown(f => f is ScheduleTaskCredentials, f =>
                {
                    Get<TextBox>(f, "txtPassword").Text = "run-as";
                    Get<Button>(f, "btnOk").PerformClick();
                });
                Ui.Click(form, "lnkFinish_Click");
                Assert.True(form.IsDisposed);
            });

            string task = Path.Combine(data, "TaskSettings", "AnnProjects");
            XElement properties = XElement.Load(Path.Combine(task, "AnnProjects.xml")).Element("TaskProperties");
            Assert.Equal("msgtosp", (string)properties.Element("TaskType"));
            Assert.Equal("specific", (string)properties.Element("MailBoxType"));
            Assert.Equal("Ann Mail", (string)properties.Element("DestList"));
            Assert.Equal("true", (string)properties.Element("ListCreated"));
            Assert.Equal("data and attachments", (string)properties.Element("MailItemSettings"));
            Assert.True(File.Exists(Path.Combine(root, "SHAREPOINT_STUB_ROOT", "sp.example.local", "sites", "mail", "Lists", "Ann Mail", "list.xml")));

            string folder = (string)XElement.Load(Path.Combine(task, "SelectedFolders.xml")).Element("FolderIds").Element("FolderId");
            Assert.EndsWith("|ann@example.local", folder);
            Assert.Equal("Mailboxes/ann@example.local/Inbox/Projects", System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(folder.Split('|')[0])));
            Assert.Equal(new[] { "ann@example.local" }, XElement.Load(Path.Combine(task, "Recipients.xml")).Descendants("smtpAddress").Select(e => e.Value));
            Assert.Equal(new[] { "Received|Last Week||false" }, Conditions(task));
            Assert.Equal("Topic (Text)", XElement.Load(Path.Combine(task, "Mappings.xml")).Descendants("listColumn").Single().Value);

            XElement schedule = XElement.Load(Path.Combine(task, "ScheduleDetails.xml")).Element("ScheduleProperties");
            Assert.Equal("AnnProjects", (string)schedule.Element("TaskName"));
            Assert.Equal("Monthly", (string)schedule.Element("ScheduleType"));
            Assert.Equal("15", (string)schedule.Element("DayOfMonth"));
            Assert.Equal("JANUARY | JULY", (string)schedule.Element("SelectedMonths"));
            string registration = File.ReadAllText(Path.Combine(root, "SCHEDULER_STUB_ROOT", "AnnProjects.task"));
            Assert.Contains("EDCTaskRunner.exe\" \"AnnProjects\"", registration);
            Assert.Contains("SelectedMonths=JANUARY | JULY", registration);
            Assert.False(Directory.Exists(Path.Combine(data, "RunnowTasks", "AnnProjects")));

            Ui.Run(() =>
            {
                ExchangeConnector edit = new ExchangeConnector("AnnProjects", true, 0, "messagefolders");
                Assert.Equal("Ann Smith", Get<ListView>(edit, "lvRecipient").Items.Cast<ListViewItem>().Single().Text);
                Assert.True(Get<RadioButton>(edit, "rdbSchedule").Checked);
                Assert.Equal("Monthly", Get<ComboBox>(edit, "drpScheduleType").Text);
                Assert.Equal(15, Get<NumericUpDown>(edit, "numMonthlyDay").Value);
                Assert.Equal("JANUARY | JULY", Get<string>(edit, "selectedMonths"));
                edit.Dispose();
            });
        }

        [Fact]
        public void ScheduleThatCannotBeRegisteredIsNotSavedAsScheduled()
        {
            File.WriteAllText(Path.Combine(root, "SCHEDULER_STUB_ROOT"), "a file where the registrations folder should be");
            Ui.Run(() =>
            {
                ExchangeConnector form = Open("messagefolders");
                Get<TextBox>(form, "txtConnectionName").Text = "AnnProjects";
                Get<RadioButton>(form, "rdbSchedule").Checked = true;
                typeof(ExchangeConnector).GetField("scheduleCredentials", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(form, new ScheduleTaskCredentials());
                MethodInfo register = typeof(ExchangeConnector).GetMethod("RegisterScheduledTask", BindingFlags.NonPublic | BindingFlags.Instance);
                Assert.IsType<IOException>(Assert.Throws<TargetInvocationException>(() => register.Invoke(form, new object[] { "AnnProjects" })).InnerException);
                Assert.False(form.IsDisposed);
                form.Dispose();
            });
            Assert.False(File.Exists(Path.Combine(data, "TaskSettings", "AnnProjects", "ScheduleDetails.xml")));
        }

        [Fact]
        public void PublicFolderTypeMappedToItsOwnListIsSavedWithTheListColumnsOfTheMappingDialog()
        {
            Ui.Run(() =>
            {
                ExchangeConnector form = Open("publicfolders");
                SignInOnline(form);
                WaitWhile(() => Get<System.ComponentModel.BackgroundWorker>(form, "bwLoadData").IsBusy);
                Next(form);
                Next(form);
                Next(form);
                Get<RadioButton>(form, "rdDifferentMappingForFolderOption").Checked = true;
                Next(form);
                Get<TextBox>(form, "txtSharePointSiteUrl").Text = Site;
                Get<ComboBox>(form, "cmbSharePointUserName").Text = "CONTOSO\\admin";
                Ui.AnswerMessageBox("Yes");
                Next(form);

                Assert.Equal(9, Tab(form));
                Assert.Equal(new object[] { "publicfolders" }, Get<ComboBox>(form, "cmbFolders").Items.Cast<object>());
                Assert.Equal(new object[] { "Mails" }, Get<ComboBox>(form, "drpMultiList").Items.Cast<object>());
                Ui.WhenShown(f => f is FolderColumnMapping, f =>
                {
                    DataGridView columns = Get<DataGridView>(f, "dgvMapping");
                    columns.EditMode = DataGridViewEditMode.EditProgrammatically;
                    columns.Rows.Add("Sender (Text)", "From (System.String)", true);
                    Get<Button>(f, "btnOk").PerformClick();
                });
                Ui.Click(form, "drpMultiList_SelectedIndexChanged1");
                AdvancedDataGridView.TreeGridNode folder = Get<AdvancedDataGridView.TreeGridView>(form, "tgvMultiListMapping").Nodes.Single();
                Assert.Equal("publicfolders|Mails", folder.Tag);
                Assert.Equal(new object[] { "From (System.String)", "Sender (Text)", true }, folder.Nodes.Single().Cells.Cast<DataGridViewCell>().Select(c => c.Value));
                Next(form);

                Assert.Equal(11, Tab(form));
                Get<TextBox>(form, "txtConnectionName").Text = "PublicToLists";
                Ui.Click(form, "lnkFinish_Click");
                WaitWhile(() => Application.OpenForms.Cast<Form>().Any(f => f.GetType().Name == "TempTaskRunner" && !f.IsDisposed));
            });

            string task = Path.Combine(data, "RunnowTasks", "PublicToLists");
            Assert.Equal("true", (string)XElement.Load(Path.Combine(task, "PublicToLists.xml")).Element("TaskProperties").Element("MultipleList"), ignoreCase: true);
            XElement mapping = XElement.Load(Path.Combine(task, "Mappings.xml")).Element("Mapping");
            Assert.Equal("Mails|publicfolders|Mails|publicfolders", string.Join("|", (string)mapping.Attribute("lstName"), (string)mapping.Attribute("folderName"), (string)mapping.Attribute("folderStringName")));
            XElement column = mapping.Element("Column");
            Assert.Equal("Sender (Text)|From (System.String)|True", string.Join("|", (string)column.Attribute("lstColumn"), (string)column.Attribute("folderColumn"), (string)column.Attribute("refColumn")));
            Assert.Equal(new[] { "publicfolders" }, XElement.Load(Path.Combine(task, "SelectedFolders.xml")).Descendants("FolderId").Select(e => e.Value));
        }

        [Theory]
        [InlineData("CONTOSO\\admin")]
        [InlineData("admin")]
        public void WrongExchangePasswordIsRefusedWithTheServersMessage(string user)
        {
            Ui.Run(() =>
            {
                ExchangeConnector form = Open("messagefolders");
                Get<TextBox>(form, "txtExchangeServerName").Text = "mail.example.local";
                Get<ComboBox>(form, "cmbExchangeUserName").Text = user;
                Get<TextBox>(form, "txtExchangePassword").Text = "wrong";
                string message = null;
                Ui.WhenShown(f => f.GetType().Name.Contains("MessageBox"), f =>
                {
                    message = f.Text + ": " + (string)f.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(f);
                    f.Controls.OfType<Button>().First().PerformClick();
                });
                Next(form);
                Assert.Equal("Exchange login: The request failed. The remote server returned an error: (401) Unauthorized.", message);
                Assert.Equal(0, Tab(form));
                Assert.False(new ProfileManager().IsProfileExists(user));
                form.Close();
            });
        }

        [Fact]
        public void MessageHeaderFilterWithAnInvalidSizeStaysOpenUntilTheSizeIsValid()
        {
            Ui.Run(() =>
            {
                ExchangeConnector form = Open("messagefolders");
                DialogResult afterInvalid = DialogResult.Abort;
                Ui.WhenShown(f => f is HeaderFilter, f =>
                {
                    ComboBox size = Get<ComboBox>(f, "drpMoreSize");
                    size.SelectedIndex = size.FindStringExact("between");
                    Get<TextBox>(f, "txtFromSize").Text = "x";
                    Get<TextBox>(f, "txtToSize").Text = "5";
                    Get<Button>(f, "btnAdvancedAdd").PerformClick();
                    afterInvalid = f.DialogResult;
                    Get<TextBox>(f, "txtFromSize").Text = "1";
                    Get<Button>(f, "btnAdvancedAdd").PerformClick();
                });
                Ui.Click(form, "btnMessageheaderfilter_Click");
                Assert.Equal(DialogResult.None, afterInvalid);
                Assert.Contains(Get<DataGridView>(form, "dgvOtherConditions").Rows.Cast<DataGridViewRow>(), r => (string)r.Cells[0].Value == "Size");
                form.Close();
            });
        }

        [Fact]
        public void ExpiredTrialStopsTheWizard()
        {
            string usageFile = Path.Combine(LicenceFolder, "Fennodex.lic");
            string usage = File.ReadAllText(usageFile);
            Type utilities = typeof(Licensing.LicenseManager).Assembly.GetType("Licensing.LicenseUtilities");
            MethodInfo transform = utilities.GetMethod("TransformText");
            try
            {
                string text = string.Join("|", ((string)transform.Invoke(null, new object[] { 1, usage })).Split('|').Where(f => !f.StartsWith("[DATE]")));
                text += string.Concat(Enumerable.Range(-30, 31).Select(d => "|[DATE]=[" + DateTime.Now.AddDays(d).ToString("G", System.Globalization.CultureInfo.InvariantCulture) + "]"));
                File.WriteAllText(usageFile, (string)transform.Invoke(null, new object[] { 0, text }));
                Ui.Run(() =>
                {
                    string message = null;
                    Ui.WhenShown(f => f.GetType().Name.Contains("MessageBox"), f =>
                    {
                        message = (string)f.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(f);
                        f.Controls.OfType<Button>().First().PerformClick();
                    });
                    ExchangeConnector form = Open("publicfolders");
                    Assert.StartsWith("You have reached Day 30", message);
                    Assert.True(form.IsDisposed);
                });
            }
            finally
            {
                File.WriteAllText(usageFile, usage);
                utilities.GetField("IsLicenseValid").SetValue(null, false);
            }
        }

        private static ExchangeConnector Open(string connectionType)
        {
            Ui.PostToThisThread();
            ExchangeConnector form = new ExchangeConnector("", false, 0, connectionType);
            form.Show();
            Application.DoEvents();
            return form;
        }

        /// <summary>Exchange Online: the recipients come from Get-Mailbox of the remote PowerShell stand-in.</summary>
        private static void SignInOnline(ExchangeConnector form)
        {
            Get<RadioButton>(form, "rdbExchangeOnline").Checked = true;
            Get<ComboBox>(form, "cmbExchangeUserName").Text = "admin@example.local";
            Get<TextBox>(form, "txtExchangePassword").Text = "P@ss1";
            Next(form);
        }

        private static void SignInSharePoint(ExchangeConnector form)
        {
            Assert.Equal(6, Tab(form));
            Get<TextBox>(form, "txtSharePointSiteUrl").Text = Site;
            Get<ComboBox>(form, "cmbSharePointUserName").Text = "CONTOSO\\admin";
            Get<TextBox>(form, "txtSharePointPassword").Text = "sp-pass";
            Ui.AnswerMessageBox("Yes");
            Next(form);
            Assert.Equal(7, Tab(form));
        }

        private static void Next(ExchangeConnector form)
        {
            Get<Button>(form, "btnNext").PerformClick();
            Application.DoEvents();
        }

        private static int Tab(ExchangeConnector form)
        {
            return Get<TabControl>(form, "tabControlWizard").SelectedIndex;
        }

        private static void WaitWhile(Func<bool> busy)
        {
            DateTime end = DateTime.Now.AddSeconds(30);
            while (busy() && DateTime.Now < end)
            {
                Application.DoEvents();
                Thread.Sleep(20);
            }
            Application.DoEvents();
        }

        private static string[] Conditions(string task)
        {
            return XElement.Load(Path.Combine(task, "ItemConditions.xml")).Descendants("Join")
                .Select(j => string.Join("|", (string)j.Element("property"), (string)j.Element("condition"), (string)j.Element("value"), (string)j.Element("exclude"))).ToArray();
        }

        private static T Get<T>(object owner, string name)
        {
            const BindingFlags flags = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
            FieldInfo field = owner.GetType().GetField(name, flags);
            return (T)(field != null ? field.GetValue(owner) : owner.GetType().GetProperty(name, flags).GetValue(owner));
        }
    }
}
