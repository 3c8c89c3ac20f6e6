using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Odbc;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Linq;
using System.Xml.Serialization;
using Pelvera.Common.Logger;
using Xunit;

namespace ExternalConnector.Tests
{
    /// <summary>
    /// The run-now runner: task files written as the wizards write them under RunnowTasks\&lt;task&gt;\,
    /// run through new TempTaskRunner(task) to the rows in MariaDB and the items in the SharePoint
    /// and Exchange stand-ins.
    /// </summary>
    public class TempTaskRunnerTests : IDisposable
    {
        private const string SiteUrl = "http://sp.example.local/sites/runner";
        private const string MariaDb = "Driver=MySQL ODBC MariaDB Driver; Server=localhost; Database=edcsample; User=edcuser; PWD=edcpass; Option=3";
        private readonly string root = Path.Combine(Path.GetTempPath(), "edc-temprunner-" + Guid.NewGuid().ToString("N"));
        private readonly string configFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
        private readonly string savedSettings;

        public TempTaskRunnerTests()
        {
            Directory.CreateDirectory(configFolder);
            string settings = Path.Combine(configFolder, "settings.xml");
            savedSettings = File.Exists(settings) ? File.ReadAllText(settings) : null;
            new XElement("Settings", new XElement("AppdataFolder", new XElement("Location", Path.Combine(root, "data")))).Save(settings);
            string licenceFolder = Path.GetDirectoryName(configFolder);
            foreach (string name in new[] { "Fennodex.cfg", "Fennodex.lic" })
            {
                if (!File.Exists(Path.Combine(licenceFolder, name)))
                {
                    File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LicenseTemplate", name), Path.Combine(licenceFolder, name));
                }
            }
            Environment.SetEnvironmentVariable("SHAREPOINT_STUB_ROOT", Path.Combine(root, "sharepoint"));
            Environment.SetEnvironmentVariable("EXCHANGE_STUB_ROOT", Path.Combine(root, "exchange"));
            Environment.SetEnvironmentVariable("CREDENTIAL_STUB_ROOT", Path.Combine(root, "credentials"));
            Directory.CreateDirectory(SitePath);
            new XElement("Web", new XAttribute("Title", "Runner")).Save(Path.Combine(SitePath, "web.xml"));
            new ProfileManager().AddProfile("edcuser", "edcpass");
        }

        public void Dispose()
        {
            string settings = Path.Combine(configFolder, "settings.xml");
            if (savedSettings == null) File.Delete(settings); else File.WriteAllText(settings, savedSettings);
            foreach (string name in new[] { "SHAREPOINT_STUB_ROOT", "EXCHANGE_STUB_ROOT", "CREDENTIAL_STUB_ROOT" })
            {
                Environment.SetEnvironmentVariable(name, null);
            }
            LogManager.GetInstance().ErrorLogPath = null;
            Directory.Delete(root, true);
        }

        [Fact]
        public void DbToSpFromMariaDbUpdatesMatchedItemsAddsTheRestAndAutoSyncDeletesTheOthers()
        {
            AddList("Customers", "<Field Name='CustomerId' DisplayName='CustomerId' Type='Number'/><Field Name='City' DisplayName='City' Type='Text'/>",
                "<Item ID='1'><Title>Old name</Title><CustomerId>3</CustomerId><City>Nowhere</City></Item>" +
                "<Item ID='2'><Title>Gone Ltd</Title><CustomerId>99</CustomerId></Item>");
            WriteTask("Customers now", DbToSp("Customers", 5, "SELECT customer_id, name, city FROM customers", "Update the existing list item", autoSync: true));
            WriteMappings("Customers now", Map("CustomerId (Number)", "customer_id (int)", "True"), Map("Title (Text)", "name (varchar)"), Map("City (Text)", "city (varchar)"));

            TempTaskRunner runner = Run("Customers now", "No");

            XElement[] items = Items("Customers");
            Assert.Equal(new[] { "1", "3", "4", "5", "6" }, items.Select(i => (string)i.Attribute("ID")));
            Assert.Equal("Cedar Logistics", Value(items[0], "Title"));
            Assert.Equal("Hull", Value(items[0], "City"));
            Assert.Equal(new[] { "Alder Trading", "Birch & Sons", "Dogwood Ltd", "Elm Street Cafe" }, items.Skip(1).Select(i => Value(i, "Title")));
            XElement history = History("Customers now");
            Assert.Equal("Copy Completed", (string)history.Element("TaskResult"));
            Assert.Equal("5", (string)history.Element("totalRecords"));
            Assert.Equal("4", (string)history.Element("AddedRecords"));
            Assert.Equal("1", (string)history.Element("ModifiedRecords"));
            Assert.Equal("1", (string)history.Element("DeletedRecords"));
            Assert.Equal("localhost", Ui.Get<Label>(runner, "lblSrcProvider").Text);
            Assert.Equal(SiteUrl, Ui.Get<Label>(runner, "lblDestProvider").Text);
        }

        [Fact]
        public void PublishTickedUploadsTheQueryRowsToTheLibraryAfterTheRun()
        {
            AddList("Customers", "<Field Name='CustomerId' DisplayName='CustomerId' Type='Number'/>", "");
            AddList("Reports", "", "", 101);
            Dictionary<string, object> task = DbToSp("Customers", 5, "SELECT customer_id, name FROM customers", "Add the list item");
            task["RdbPublish"] = true;
            task["PublishUrl"] = SiteUrl;
            task["PublishListName"] = "Reports";
            task["PublishFileName"] = "customers";
            task["PublishFileFormat"] = ".csv";
            task["PublishOverwriteConditions"] = "Overwrite";
            task["PublishAuthType"] = 0;
            task["PublishWndCredType"] = "Default";
            task["PublishUsername"] = "edcuser";
            WriteTask("Customers published", task);
            WriteMappings("Customers published", Map("CustomerId (Number)", "customer_id (int)", "True"), Map("Title (Text)", "name (varchar)"));

            Run("Customers published", "No");

            Assert.Equal(5, Items("Customers").Length);
            string report = File.ReadAllText(Path.Combine(SitePath, "Lists", "Reports", "Files", "customers.csv"));
            Assert.Contains("Alder Trading", report);
            Assert.Contains("Elm Street Cafe", report);
        }

        [Theory]
        [InlineData("Skip the existing list item")]
        [InlineData("Overwrite the existing list item")]
        public void DbToSpFromCsvSkipsOrOverwritesTheItemOfAMatchedRow(string overwrite)
        {
            AddList("Products", "<Field Name='Code' DisplayName='Code' Type='Text'/>", "<Item ID='1'><Title>Old pen</Title><Code>P2</Code></Item>");
            string csv = Path.Combine(root, "products.csv");
            File.WriteAllText(csv, "Code,Name\r\nP1,Ink\r\nP2,Pen\r\nP3,Paper\r\n");
            WriteTask("Products now", DbToSp("Products", 2, "", overwrite, dataSource: csv));
            WriteMappings("Products now", Map("Code (Text)", "Code (System.String)", "True"), Map("Title (Text)", "Name (System.String)"));

            Run("Products now", "No");

            XElement[] items = Items("Products");
            XElement history = History("Products now");
            Assert.Equal("2", (string)history.Element("AddedRecords"));
            if (overwrite.StartsWith("Skip"))
            {
                Assert.Equal(new[] { "Old pen", "Ink", "Paper" }, items.Select(i => Value(i, "Title")));
                Assert.Equal("1", (string)history.Element("SkippedRecords"));
            }
            else
            {
                Assert.Equal(new[] { "Ink", "Pen", "Paper" }, items.Select(i => Value(i, "Title")));
                Assert.DoesNotContain("1", items.Select(i => (string)i.Attribute("ID")));
                Assert.Equal("1", (string)history.Element("OverWrittenRecords"));
            }
        }

        [Fact]
        public void DbToSpLibrarySetsTheMetadataOfMatchedDocumentsInANewColumn()
        {
            AddList("Contracts", "<Field Name='CustomerId' DisplayName='CustomerId' Type='Number'/><Field Name='City' DisplayName='City' Type='Text'/>",
                "<Item ID='1'><FileLeafRef>alder.pdf</FileLeafRef><CustomerId>1</CustomerId></Item><Item ID='2'><FileLeafRef>cedar.pdf</FileLeafRef><CustomerId>3</CustomerId></Item>", 101);
            Directory.CreateDirectory(Path.Combine(SitePath, "Lists", "Contracts", "Files"));
            File.WriteAllText(Path.Combine(SitePath, "Lists", "Contracts", "Files", "alder.pdf"), "contract");
            File.WriteAllText(Path.Combine(SitePath, "Lists", "Contracts", "Files", "cedar.pdf"), "contract");
            Dictionary<string, object> task = DbToSp("Contracts", 4, "SELECT customer_id, name, city FROM customers", "Update the existing list item");
            task["TaskType"] = "dbtosplibrary";
            task["OdbcDriver"] = "MySQL ODBC MariaDB Driver";
            task["DbAuthType"] = "SqlAuthentication";
            task["DbUserName"] = "edcuser";
            task["DataBaseName"] = "edcsample";
            WriteTask("Contracts now", task);
            WriteMappings("Contracts now", Map("CustomerId (Number)", "customer_id (int)", "True"), Map("City (Text)", "city (varchar)"), Map("Customer (Text)", "name (varchar)"));

            Run("Contracts now", null);

            XElement[] items = Items("Contracts");
            Assert.Equal(2, items.Length);
            Assert.Equal(new[] { "Leeds", "Hull" }, items.Select(i => Value(i, "City")));
            Assert.Equal(new[] { "Alder Trading", "Cedar Logistics" }, items.Select(i => Value(i, "Customer")));
            XElement history = History("Contracts now");
            Assert.Equal("2", (string)history.Element("ModifiedRecords"));
            Assert.Equal("3", (string)history.Element("SkippedRecords"));
            Assert.Equal("0", (string)history.Element("AddedRecords"));
        }

        [Fact]
        public void SpToDbUpdatesAddsAndDeletesTableRowsByTheReferenceColumn()
        {
            string table = "runner_accounts";
            Sql("DROP TABLE IF EXISTS " + table, "CREATE TABLE " + table + " (id INTEGER NOT NULL PRIMARY KEY, name VARCHAR(100), credit DECIMAL(10,2), visits INTEGER)",
                "INSERT INTO " + table + " VALUES (1, 'Old', 10.00, 0), (7, 'Gone', 1.00, 0)");
            try
            {
                AddList("Accounts", "<Field Name='AccountId' DisplayName='AccountId' Type='Number'/><Field Name='Credit' DisplayName='Credit' Type='Number'/><Field Name='Visits' DisplayName='Visits' Type='Number'/>",
                    "<Item ID='1'><Title>Alder C:\\Data\\</Title><AccountId>1</AccountId><Credit>2500.5</Credit><Visits>3.2</Visits></Item><Item ID='2'><Title>Birch's D:\\Reports\\</Title><AccountId>2</AccountId><Credit>75</Credit><Visits>12</Visits></Item>");
                WriteTask("Accounts now", new Dictionary<string, object>
                {
                    { "TaskType", "sptodb" }, { "DestinationUrl", SiteUrl }, { "DestSpAuthenticationType", "WindowsAuthentication" }, { "WndCredType", "Default" },
                    { "DataSourceProvider", 4 }, { "OdbcDriver", "MySQL ODBC MariaDB Driver" }, { "DataSource", "localhost" }, { "DbAuthType", "SqlAuthentication" },
                    { "DbUserName", "edcuser" }, { "DataBaseName", "edcsample" }, { "TableName", table }, { "DestList", "Accounts" }, { "ListCreated", "false" },
                    { "OverWriteConditions", "Update the existing list item" }, { "AutoSync", false }, { "RdbDestination", "true" }, { "ExportChecked", false },
                    { "ExportPath", "localhost" }, { "MultipleList", false }, { "PerformAdd", true }, { "PerformUpdate", true }, { "PerformDelete", true }
                }, "PerformAdd", "PerformUpdate", "PerformDelete");
                WriteMappings("Accounts now", Map("AccountId (Number)", "id (System.Int32)", "True"), Map("Title (Text)", "name (System.String)"), Map("Credit (Number)", "credit (System.Decimal)"), Map("Visits (Number)", "visits (System.Int32)"));

                Run("Accounts now", null);

                // names with backslashes and an apostrophe are stored exactly as the list holds them; an integer column takes the whole part of 3.2
                Assert.Equal(new[] { "1|Alder C:\\Data\\|2500.50|3", "2|Birch's D:\\Reports\\|75.00|12" }, Rows("SELECT id, name, credit, visits FROM " + table + " ORDER BY id"));
                XElement history = History("Accounts now");
                Assert.Equal("1", (string)history.Element("AddedRecords"));
                Assert.Equal("1", (string)history.Element("DeletedRecords"));
            }
            finally
            {
                Sql("DROP TABLE " + table);
            }
        }

        [Fact]
        public void MailboxItemsTheConditionsSelectAreCopiedWithAttachmentsIntoTheTargetFolderOfANewList()
        {
            AddMailbox("alice@contoso.com", "Inbox", "Junk Email");
            AddMail(@"Mailboxes/alice@contoso.com/Inbox/invoice1.eml", "Invoice 1001", "Bob Buyer <bob@fabrikam.com>", "invoice.pdf");
            AddMail(@"Mailboxes/alice@contoso.com/Inbox/invoice2.eml", "Invoice 1002 draft", "Bob Buyer <bob@fabrikam.com>", null);
            AddMail(@"Mailboxes/alice@contoso.com/Inbox/hello.eml", "Hello", "Carol <carol@fabrikam.com>", null);
            new ProfileManager().AddProfile("alice@contoso.com", "Secret1");
            AddList("Mail", "", "");
            Dictionary<string, object> task = Exchange("msgtosp", "Mail", "foldertypes", "data and attachments", "specific");
            task["ListCreated"] = "true";
            WriteTask("Mail now", task, "MailBoxType", "TargetFolderPath", "TargetSpecificFolder");
            WriteMappings("Mail now", Map("Title (Text)", "Subject (System.String)", "True"), Map("Sender (Text)", "From (System.String)"), Map("Received (DateTime)", "DateTimeReceived (System.DateTime)"));
            WriteFolders("Mail now", "inbox");
            ItemMappingList conditions = new ItemMappingList();
            conditions.mappingDetails.Add(new ExchangeItemMapping { property = "Subject", condition = "Contains", value = "Invoice", exclude = false });
            conditions.mappingDetails.Add(new ExchangeItemMapping { property = "Subject", condition = "Contains", value = "draft", exclude = true });
            Serialize(Path.Combine(TaskFolder("Mail now"), "ItemConditions.xml"), conditions);
            RecipientMappingList recipients = new RecipientMappingList();
            recipients.mappingDetails.Add(new RecipientDetails { smtpAddress = "alice@contoso.com", displayName = "Alice Smith" });
            // a recipient with no mailbox the account can open is skipped, not given the account's own mail
            recipients.mappingDetails.Add(new RecipientDetails { smtpAddress = "bob@contoso.com", displayName = "Bob Jones" });
            Serialize(Path.Combine(TaskFolder("Mail now"), "Recipients.xml"), recipients);

            Run("Mail now", "No");

            XElement[] items = Items("Mail");
            Assert.Equal(new[] { "alice@contoso.com", "Inbox" }, items.Where(i => Value(i, "FSObjType") == "1").Select(i => Value(i, "FileLeafRef")));
            XElement mail = items.Single(i => Value(i, "FSObjType") == "0");
            Assert.Equal("Invoice 1001", Value(mail, "Title"));
            Assert.Equal("Bob Buyer", Value(mail, "Sender"));
            Assert.Equal("2024-05-06T09:00:00Z", Value(mail, "Received"));
            Assert.Equal("/sites/runner/Lists/Mail/alice@contoso.com/Inbox", Value(mail, "FileDirRef"));
            Assert.Equal("PDF", File.ReadAllText(Path.Combine(SitePath, "Lists", "Mail", "Attachments", (string)mail.Attribute("ID"), "invoice.pdf")));
            XElement history = History("Mail now");
            Assert.Equal("1", (string)history.Element("AddedRecords"));
            Assert.Equal("1", (string)history.Element("FoldersProcessed"));
        }

        [Fact]
        public void PublicFolderItemsGoToTheListMappedToTheirFolder()
        {
            Directory.CreateDirectory(Path.Combine(root, "exchange", "PublicFolders", "Sales"));
            Directory.CreateDirectory(Path.Combine(root, "exchange", "PublicFolders", "Support"));
            AddMailbox("alice@contoso.com", "Inbox", "Junk Email");
            AddMail("PublicFolders/Sales/order.eml", "Order 77", "Dan <dan@fabrikam.com>", null);
            AddMail("PublicFolders/Support/ticket.eml", "Ticket 12", "Eve <eve@fabrikam.com>", null);
            new ProfileManager().AddProfile("alice@contoso.com", "Secret1");
            AddList("Orders", "", "");
            AddList("Tickets", "", "<Item ID='1'><Title>Ticket 12</Title></Item>");
            Dictionary<string, object> task = Exchange("extosp", "", "availablefolders", "data", "all");
            task["MultipleList"] = true;
            task["OverWriteConditions"] = "Skip the existing list item";
            WriteTask("Public now", task, "MailBoxType", "TargetFolderPath", "TargetSpecificFolder");
            new XElement("Mappings",
                MultiMapping("Orders", FolderId("PublicFolders/Sales"), "Sales"),
                MultiMapping("Tickets", FolderId("PublicFolders/Support"), "Support")).Save(Path.Combine(TaskFolder("Public now"), "Mappings.xml"));
            WriteFolders("Public now", FolderId("PublicFolders/Sales"), FolderId("PublicFolders/Support"));
            Serialize(Path.Combine(TaskFolder("Public now"), "ItemConditions.xml"), new ItemMappingList());
            Serialize(Path.Combine(TaskFolder("Public now"), "Recipients.xml"), new RecipientMappingList());

            Run("Public now", null);

            Assert.Equal(new[] { "Order 77" }, Items("Orders").Select(i => Value(i, "Title")));
            Assert.Equal(new[] { "1" }, Items("Tickets").Select(i => (string)i.Attribute("ID")));
            XElement history = History("Public now");
            Assert.Equal("2", (string)history.Element("FoldersProcessed"));
            Assert.Equal("1", (string)history.Element("SkippedRecords"));
        }

        [Fact]
        public void ReferenceColumnTheListLacksIsLoggedAndLeavesTheRowsNothingToMatchOn()
        {
            AddList("Customers", "", "");
            WriteTask("Unmatched", DbToSp("Customers", 5, "SELECT customer_id, name FROM customers ORDER BY customer_id", "Update the existing list item"));
            WriteMappings("Unmatched", Map("CustomerNo (Number)", "customer_id (int)", "True"), Map("Title (Text)", "name (varchar)"));

            Run("Unmatched", "No");

            Assert.Contains("ListItemCreation()_grdViewMappings\tColumn 'CustomerNo' does not exist", Log("Unmatched"));
            // With no reference column left the row query has no condition: the first row is added,
            // and every later row finds that item and updates it.
            Assert.Equal(new[] { "Elm Street Cafe" }, Items("Customers").Select(i => Value(i, "Title")));
            XElement history = History("Unmatched");
            Assert.Equal("1", (string)history.Element("AddedRecords"));
            Assert.Equal("4", (string)history.Element("ModifiedRecords"));
        }

        [Fact]
        public void BadConnectionStringEndsTheRunBeforeTheListIsTouched()
        {
            AddList("Customers", "", "<Item ID='1'><Title>Kept</Title></Item>");
            Dictionary<string, object> task = DbToSp("Customers", 5, "SELECT customer_id, name FROM customers", "Update the existing list item", autoSync: true);
            task["DataBaseName"] = "no_such_database";
            WriteTask("Bad connection", task);
            WriteMappings("Bad connection", Map("Title (Text)", "name (varchar)", "True"));

            Run("Bad connection", "No");

            Assert.Contains("ListItemCreation\tItemCreation()\tERROR", Log("Bad connection"));
            Assert.Contains("no_such_database", Log("Bad connection"));
            Assert.Equal(new[] { "Kept" }, Items("Customers").Select(i => Value(i, "Title")));
            Assert.Equal("0", (string)History("Bad connection").Element("totalRecords"));
        }

        [Fact]
        public void MissingCsvFileEndsTheRunBeforeTheListIsTouched()
        {
            AddList("Products", "<Field Name='Code' DisplayName='Code' Type='Text'/>", "<Item ID='1'><Title>Kept</Title><Code>P1</Code></Item>");
            WriteTask("Missing csv", DbToSp("Products", 2, "", "Update the existing list item", autoSync: true, dataSource: Path.Combine(root, "missing.csv")));
            WriteMappings("Missing csv", Map("Code (Text)", "Code (System.String)", "True"), Map("Title (Text)", "Name (System.String)"));

            Run("Missing csv", "No");

            Assert.Contains("missing.csv", Log("Missing csv"));
            Assert.DoesNotContain("Schedule task completed", Log("Missing csv"));
            Assert.Equal(new[] { "Kept" }, Items("Products").Select(i => Value(i, "Title")));
        }

        [Fact]
        public void ExpiredTrialStopsTheRunnerBeforeItRuns()
        {
            AddList("Customers", "", "");
            WriteTask("Expired", DbToSp("Customers", 5, "SELECT customer_id, name FROM customers", "Update the existing list item"));
            WriteMappings("Expired", Map("Title (Text)", "name (varchar)", "True"));
            FieldInfo expired = typeof(Licensing.LicenseManager).Assembly.GetType("Licensing.LicenseUtilities").GetField("IsLicenseValid");
            expired.SetValue(null, true);
            try
            {
                TempTaskRunner runner = Run("Expired", null);

                Assert.True(runner.IsDisposed);
            }
            finally
            {
                expired.SetValue(null, false);
            }
            Assert.Contains("Your license has expired", Log("Expired"));
            Assert.Empty(Items("Customers"));
            Assert.Empty(Directory.GetFiles(TaskFolder("Expired"), "TaskHistory.xml", SearchOption.AllDirectories));
        }

        [Fact]
        public void StopEndsTheWorkerBetweenRows()
        {
            AddList("Numbers", "", "");
            string csv = Path.Combine(root, "numbers.csv");
            File.WriteAllText(csv, "Name\r\n" + string.Join("\r\n", Enumerable.Range(1, 300).Select(n => "Row " + n)) + "\r\n");
            WriteTask("Numbers now", DbToSp("Numbers", 2, "", "Add the list item", dataSource: csv));
            WriteMappings("Numbers now", Map("Title (Text)", "Name (System.String)"));

            Run("Numbers now", "No", runner => Ui.WhenShown(f => f == runner && Row(runner) >= 5, f =>
            {
                Answer("End Copy", "Yes");
                Ui.Click(f, "BtnEndTask_Click");
            }));

            int copied = Items("Numbers").Length;
            Assert.InRange(copied, 5, 100);
            Assert.Equal("Copy Canceled", (string)History("Numbers now").Element("TaskResult"));
        }

        #region Task files, as the wizards write them
        private static readonly string[] TaskColumns =
        {
            "TaskType", "DestinationUrl", "DestSpAuthenticationType", "DestWndUserName", "WndCredType", "FedAuthUrl", "DataSourceProvider",
            "DataSource", "OdbcDriver", "DbAuthType", "DbUserName", "DataBaseName", "TableName", "SrcSPUrl", "SrcSpAuthType", "SrcWndUserName",
            "SrcWndCredType", "SrcFedAuthUrl", "DestList", "ListCreated", "ListTemplateType", "SrcList", "QueryType", "SelectStatement",
            "OverWriteConditions", "RdbDestination", "RdbPublish", "PublishUrl", "PublishListName", "PublishFileName", "PublishFileFormat",
            "PublishWndCredType", "PublishOverwriteConditions", "PublishAuthType", "PublishUsername", "AutoSync", "ExportChecked", "ExportPath",
            "CompleteAction", "AdName", "AdUserName", "ItemFilterSettings", "FolderFilterSettings", "SelectedFolderOption", "MailItemSettings",
            "MultipleList", "TemplateName", "Description", "SAPHost"
        };

        /// <summary>A DB-to-list task as frmSPDetails saves it for Run now (TempTaskCreation).</summary>
        private static Dictionary<string, object> DbToSp(string list, int provider, string select, string overwrite, bool autoSync = false, string dataSource = "localhost")
        {
            return new Dictionary<string, object>
            {
                { "TaskType", "dbtosp" }, { "DestinationUrl", SiteUrl }, { "DestSpAuthenticationType", "WindowsAuthentication" }, { "WndCredType", "Default" },
                { "DataSourceProvider", provider }, { "DataSource", dataSource }, { "OdbcDriver", provider == 5 ? "MySQL ODBC MariaDB Driver" : "" },
                { "DbAuthType", provider == 5 ? "SqlAuthentication" : "" }, { "DbUserName", provider == 5 ? "edcuser" : "" }, { "DataBaseName", provider == 5 ? "edcsample" : "" },
                { "DestList", list }, { "ListCreated", "false" }, { "QueryType", "Manual" }, { "SelectStatement", select }, { "OverWriteConditions", overwrite },
                { "RdbDestination", true }, { "RdbPublish", false }, { "AutoSync", autoSync }, { "ExportChecked", false }, { "MultipleList", false }
            };
        }

        private void WriteTask(string task, Dictionary<string, object> values, params string[] extraColumns)
        {
            DataTable table = new DataTable("TaskProperties");
            foreach (string column in TaskColumns.Concat(extraColumns))
            {
                table.Columns.Add(column);
            }
            DataRow row = table.NewRow();
            foreach (string column in TaskColumns.Concat(extraColumns))
            {
                row[column] = values.ContainsKey(column) ? values[column] : string.Empty;
            }
            table.Rows.Add(row);
            Directory.CreateDirectory(TaskFolder(task));
            table.WriteXml(Path.Combine(TaskFolder(task), task + ".xml"));
        }

        /// <summary>An Exchange task as ExchangeConnector saves it for Run now (TempTaskCreation).</summary>
        private static Dictionary<string, object> Exchange(string type, string list, string folderOption, string itemSettings, string mailboxType)
        {
            return new Dictionary<string, object>
            {
                { "TaskType", type }, { "MailBoxType", mailboxType }, { "TargetFolderPath", "root" }, { "TargetSpecificFolder", type == "msgtosp" },
                { "RdbDestination", true }, { "RdbPublish", false }, { "AutoSync", false }, { "ExportChecked", false }, { "ItemFilterSettings", "and" },
                { "MailItemSettings", itemSettings }, { "MultipleList", false }, { "SelectedFolderOption", folderOption }, { "DestinationUrl", SiteUrl },
                { "DestSpAuthenticationType", "WindowsAuthentication" }, { "WndCredType", "Default" }, { "DataSourceProvider", 0 },
                { "DataSource", "exchange.contoso.com" }, { "DbAuthType", "Entered" }, { "DbUserName", "alice@contoso.com" }, { "DataBaseName", "Exchange 2010" },
                { "DestList", list }, { "ListCreated", "false" }, { "OverWriteConditions", "Add the list item" }
            };
        }

        /// <summary>The folders of an Exchange task (folder types, or folder ids), as SelectedFolders.xml.</summary>
        private void WriteFolders(string task, params string[] folders)
        {
            DataTable table = new DataTable("FolderIds");
            table.Columns.Add("FolderId");
            foreach (string folder in folders)
            {
                table.Rows.Add(folder);
            }
            table.WriteXml(Path.Combine(TaskFolder(task), "SelectedFolders.xml"));
        }

        private static XElement MultiMapping(string list, string folderId, string folderName)
        {
            return new XElement("Mapping", new XAttribute("lstName", list), new XAttribute("folderName", folderId), new XAttribute("folderStringName", folderName),
                new XElement("Column", new XAttribute("lstColumn", "Title (Text)"), new XAttribute("folderColumn", "Subject (System.String)"), new XAttribute("refColumn", "True")));
        }

        private static ColumnMapping Map(string listColumn, string dbColumn, string refColumn = "False")
        {
            return new ColumnMapping { listColumn = listColumn, dbColumn = dbColumn, refColumn = refColumn };
        }

        private void WriteMappings(string task, params ColumnMapping[] mappings)
        {
            ColumnMappingList list = new ColumnMappingList();
            list.mappingDetails.AddRange(mappings);
            Serialize(Path.Combine(TaskFolder(task), "Mappings.xml"), list);
        }

        private static void Serialize<T>(string path, T value)
        {
            using (StreamWriter writer = new StreamWriter(path))
            {
                new XmlSerializer(typeof(T)).Serialize(writer, value);
            }
        }

        private string TaskFolder(string task)
        {
            return Path.Combine(root, "data", "RunnowTasks", task);
        }
        #endregion

        #region Running and reading the results
        /// <summary>
        /// Opens the runner as the wizards do, from the UI thread of a running window (the runner's
        /// worker reports back there), and lets it run to its end; answers the "view the list?" question.
        /// </summary>
        private static TempTaskRunner Run(string task, string answer, Action<TempTaskRunner> whileRunning = null)
        {
            TempTaskRunner runner = null;
            Ui.Run(() =>
            {
                PostToThisThread();
                Form main = new Form { ShowInTaskbar = false, Text = "main window" };
                main.Show();
                Application.DoEvents();
                if (answer != null)
                {
                    Answer("Copy Completed", answer);
                }
                Answer("Copy Runner", "OK");
                runner = new TempTaskRunner(task);
                if (!runner.IsDisposed)
                {
                    runner.Show();
                    if (whileRunning != null)
                    {
                        whileRunning(runner);
                    }
                }
                while (!runner.IsDisposed || Ui.Get<System.ComponentModel.BackgroundWorker>(runner, "bgWorker").IsBusy)
                {
                    Application.DoEvents();
                    System.Threading.Thread.Sleep(10);
                }
                main.Close();
            });
            return runner;
        }

        /// <summary>Lets the runner's worker report back to this UI thread, which has no synchronization context of its own yet.</summary>
        private static void PostToThisThread()
        {
            Ui.PostToThisThread();
            System.Threading.SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
        }

        /// <summary>The row the runner shows it is at (its status text while it copies rows).</summary>
        private static int Row(TempTaskRunner runner)
        {
            int row;
            return int.TryParse(Ui.Get<Label>(runner, "lblStatus").Text, out row) ? row : 0;
        }

        /// <summary>Presses a button of the message box with the given caption once it is shown.</summary>
        private static void Answer(string caption, string button)
        {
            Ui.WhenShown(f => f.GetType().Name.Contains("MessageBox") && f.Text == caption, f =>
                f.Controls.OfType<Button>().First(b => b.Text.Replace("&", "") == button).PerformClick());
        }

        /// <summary>The id the Exchange stand-in gives a folder of its store.</summary>
        private static string FolderId(string storePath)
        {
            return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(storePath));
        }

        private void AddMailbox(string address, params string[] folders)
        {
            string box = Path.Combine(root, "exchange", "Mailboxes", address);
            foreach (string folder in folders)
            {
                Directory.CreateDirectory(Path.Combine(box, folder));
            }
            new XElement("Mailbox", new XAttribute("DisplayName", "Alice Smith"), new XAttribute("Alias", "alice"), new XAttribute("Password", "Secret1"))
                .Save(Path.Combine(box, "mailbox.xml"));
        }

        private void AddMail(string storePath, string subject, string from, string attachment)
        {
            string body = "From: " + from + "\r\nTo: Alice Smith <alice@contoso.com>\r\nSubject: " + subject + "\r\nDate: Mon, 06 May 2024 09:00:00 +0000\r\n";
            if (attachment == null)
            {
                body += "Content-Type: text/plain\r\n\r\n" + subject + "\r\n";
            }
            else
            {
                body += "Content-Type: multipart/mixed; boundary=\"b1\"\r\n\r\n--b1\r\nContent-Type: text/plain\r\n\r\n" + subject +
                    "\r\n--b1\r\nContent-Type: application/pdf; name=\"" + attachment + "\"\r\nContent-Disposition: attachment; filename=\"" + attachment +
                    "\"\r\nContent-Transfer-Encoding: base64\r\n\r\n" + Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes("PDF")) + "\r\n--b1--\r\n";
            }
            File.WriteAllText(Path.Combine(root, "exchange", storePath), body);
        }

        private static void Sql(params string[] statements)
        {
            using (OdbcConnection connection = new OdbcConnection(MariaDb))
            {
                connection.Open();
                foreach (string statement in statements)
                {
                    new OdbcCommand(statement, connection).ExecuteNonQuery();
                }
            }
        }

        private static string[] Rows(string select)
        {
            List<string> rows = new List<string>();
            using (OdbcConnection connection = new OdbcConnection(MariaDb))
            {
                connection.Open();
                using (OdbcDataReader reader = new OdbcCommand(select, connection).ExecuteReader())
                {
                    while (reader.Read())
                    {
                        rows.Add(string.Join("|", Enumerable.Range(0, reader.FieldCount).Select(i => Convert.ToString(reader[i], System.Globalization.CultureInfo.InvariantCulture))));
                    }
                }
            }
            return rows.ToArray();
        }

        private XElement History(string task)
        {
            string file = Directory.GetFiles(Path.Combine(TaskFolder(task), "TaskHistory"), "TaskHistory.xml", SearchOption.AllDirectories).Single();
            return XDocument.Load(file).Root.Element("TaskHistory");
        }

        private string Log(string task)
        {
            return string.Concat(Directory.GetFiles(Path.Combine(TaskFolder(task), "TaskHistory"), "*ErrorLog*.txt", SearchOption.AllDirectories).Select(File.ReadAllText));
        }

        private string SitePath
        {
            get { return Path.Combine(root, "sharepoint", "sp.example.local", "sites", "runner"); }
        }

        private void AddList(string title, string fields, string items, int template = 100)
        {
            Directory.CreateDirectory(Path.Combine(SitePath, "Lists", title));
            XElement.Parse(string.Format("<List Title='{0}' BaseTemplate='{1}'><Fields>{2}</Fields><Items>{3}</Items></List>", title, template, fields, items))
                .Save(Path.Combine(SitePath, "Lists", title, "list.xml"));
        }

        private XElement[] Items(string list)
        {
            return XDocument.Load(Path.Combine(SitePath, "Lists", list, "list.xml")).Root.Element("Items").Elements("Item").ToArray();
        }

        private static string Value(XElement item, string field)
        {
            return (string)item.Element(field);
        }
        #endregion
    }
}
