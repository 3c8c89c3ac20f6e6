using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using ExternalConnector;
using Xunit;

namespace TaskRunner.Tests
{
    /// <summary>Scheduled Exchange tasks run by EDCTaskRunner.exe: public folders (extosp) and a recipient's mail folders (msgtosp) into SharePoint lists.</summary>
    public class ExchangeTaskTests : RunnerTest
    {
        private readonly string exchange;
        private readonly string site;

        public ExchangeTaskTests()
        {
            exchange = Path.Combine(root, "exchange");
            Mailbox("admin@example.local", "Administrator", "admin", "Inbox", "Junk E-mail");
            Mailbox("ann@example.local", "Ann Smith", "ann", "Inbox", "Inbox/Projects", "Junk E-mail");
            new ProfileManager().AddProfile("admin@example.local", "P@ss1");
            new ProfileManager().AddProfile("CONTOSO\\admin", "P@ss1");
            site = Site("sp.example.local/sites/mail");
        }

        private void Mailbox(string smtp, string name, string alias, params string[] folders)
        {
            string box = Path.Combine(exchange, "Mailboxes", smtp);
            Directory.CreateDirectory(box);
            File.WriteAllText(Path.Combine(box, "mailbox.xml"), string.Format("<Mailbox DisplayName=\"{0}\" Alias=\"{1}\" Password=\"P@ss1\" Domain=\"CONTOSO\"/>", name, alias));
            foreach (string folder in folders) Directory.CreateDirectory(Path.Combine(box, folder));
        }

        private static void Mail(string folder, string file, string from, string subject, string attachment = null)
        {
            Directory.CreateDirectory(folder);
            string head = string.Format("From: {0}\r\nTo: ann@example.local\r\nSubject: {1}\r\nDate: Mon, 14 Dec 2026 10:00:00 +0000\r\n", from, subject);
            string text = attachment == null
                ? head + "Content-Type: text/plain\r\n\r\nHello\r\n"
                : head + "Content-Type: multipart/mixed; boundary=\"b1\"\r\n\r\n--b1\r\nContent-Type: text/plain\r\n\r\nHello\r\n--b1\r\n" +
                  "Content-Type: text/plain; name=\"" + attachment + "\"\r\nContent-Disposition: attachment; filename=\"" + attachment + "\"\r\n\r\nminutes\r\n--b1--\r\n";
            File.WriteAllText(Path.Combine(folder, file), text);
        }

        private void List(string title, string fields, string items = "")
        {
            Directory.CreateDirectory(Path.Combine(site, "Lists", title));
            File.WriteAllText(Path.Combine(site, "Lists", title, "list.xml"), "<List Title=\"" + title + "\" BaseTemplate=\"100\"><Fields>" + fields + "</Fields><Items>" + items + "</Items></List>");
        }

        /// <summary>SelectedFolders.xml, ItemConditions.xml and Recipients.xml as the Exchange wizard writes them.</summary>
        private void SaveExchangeFiles(string task, string[] folderIds, ExchangeItemMapping[] conditions, params RecipientDetails[] recipients)
        {
            DataTable folders = new DataTable("FolderIds");
            folders.Columns.Add("FolderId");
            foreach (string id in folderIds) folders.Rows.Add(id);
            folders.WriteXml(Path.Combine(TaskFolder(task), "SelectedFolders.xml"));
            ItemMappingList itemConditions = new ItemMappingList();
            itemConditions.mappingDetails.AddRange(conditions);
            Serialize(Path.Combine(TaskFolder(task), "ItemConditions.xml"), itemConditions);
            RecipientMappingList users = new RecipientMappingList();
            users.mappingDetails.AddRange(recipients);
            Serialize(Path.Combine(TaskFolder(task), "Recipients.xml"), users);
        }

        [Fact]
        public void ExToSpTaskCopiesThePublicFoldersItemsTheConditionsSelect()
        {
            Mail(Path.Combine(exchange, "PublicFolders", "Sales"), "1.eml", "Carl <carl@example.local>", "Quarterly report");
            Mail(Path.Combine(exchange, "PublicFolders", "Sales"), "2.eml", "Dora <dora@example.local>", "Price offer");
            Mail(Path.Combine(exchange, "PublicFolders", "Support"), "3.eml", "Eve <eve@example.local>", "Newsletter");
            Mail(Path.Combine(exchange, "PublicFolders", "Support"), "4.eml", "Finn <finn@example.local>", "Ticket 42");
            List("Mails", "<Field Name=\"Sender\" DisplayName=\"Sender\" Type=\"Text\"/>", "<Item ID=\"1\"><Title>Price offer</Title><Sender>earlier copy</Sender></Item>");
            SaveTask("Public mail", new Dictionary<string, object>
            {
                { "TaskType", "extosp" }, { "DestinationUrl", "http://sp.example.local/sites/mail" }, { "DestList", "Mails" }, { "DataSourceProvider", 0 },
                { "DataBaseName", "Exchange Online" }, { "DbAuthType", "Entered" }, { "DbUserName", "admin@example.local" },
                { "OverWriteConditions", "Skip the existing list item" }, { "SelectedFolderOption", "foldertypes" }, { "ItemFilterSettings", "and" },
                { "MailItemSettings", "data" }, { "MailBoxType", "all" }, { "TargetFolderPath", "" }, { "TargetSpecificFolder", false },
            });
            SaveMappings("Public mail", "Title (Text)|Subject (System.String)|True", "Sender (Text)|From (System.String)|False");
            SaveExchangeFiles("Public mail", new[] { "publicfolders" }, new[] { new ExchangeItemMapping { property = "Subject", condition = "Contains", value = "Newsletter", exclude = true } });

            RunRunner("Public mail");

            Assert.Equal(new[] { "Price offer|earlier copy", "Quarterly report|Carl", "Ticket 42|Finn" },
                Items(site, "Mails").Select(i => (string)i.Element("Title") + "|" + (string)i.Element("Sender")).OrderBy(s => s));
            Dictionary<string, string> history = History(Runs("Public mail").Single());
            Assert.Equal(new[] { "3", "3", "2", "1" }, new[] { history["FoldersProcessed"], history["totalRecords"], history["AddedRecords"], history["SkippedRecords"] });
        }

        [Fact]
        public void MsgToSpTaskCopiesARecipientsInboxWithAttachmentsIntoItsFolderTreeInANewList()
        {
            Mail(Path.Combine(exchange, "Mailboxes", "ann@example.local", "Inbox"), "1.eml", "Carl <carl@example.local>", "Welcome");
            Mail(Path.Combine(exchange, "Mailboxes", "ann@example.local", "Inbox", "Projects"), "2.eml", "Dora <dora@example.local>", "Kick-off", "minutes.txt");
            List("Ann Mail", "");
            SaveTask("Ann inbox", new Dictionary<string, object>
            {
                { "TaskType", "msgtosp" }, { "DestinationUrl", "http://sp.example.local/sites/mail" }, { "DestList", "Ann Mail" }, { "DataSourceProvider", 0 },
                { "DataSource", "mail.example.local" }, { "DataBaseName", "Exchange 2010" }, { "DbAuthType", "Entered" }, { "DbUserName", "CONTOSO\\admin" },
                { "OverWriteConditions", "Update the existing list item" }, { "SelectedFolderOption", "foldertypes" }, { "ItemFilterSettings", "and" },
                { "MailItemSettings", "data and attachments" }, { "MailBoxType", "specific" }, { "TargetFolderPath", "" }, { "TargetSpecificFolder", true }, { "ListCreated", "true" },
            });
            SaveMappings("Ann inbox", "Topic (Text)|Subject (System.String)|True", "Sender (Text)|From (System.String)|False", "Received (DateTime)|DateTimeReceived (System.DateTime)|False");
            SaveExchangeFiles("Ann inbox", new[] { "inbox" }, new ExchangeItemMapping[0], new RecipientDetails { displayName = "Ann Smith", smtpAddress = "ann@example.local" });

            RunRunner("Ann inbox");

            XElement[] items = Items(site, "Ann Mail");
            Assert.Equal(new[] { "/sites/mail/Lists/Ann Mail/ann@example.local/Inbox|Welcome|Carl|2026-12-14T10:00:00Z", "/sites/mail/Lists/Ann Mail/ann@example.local/Inbox/Projects|Kick-off|Dora|2026-12-14T10:00:00Z" },
                items.Where(i => (string)i.Element("FSObjType") == "0").Select(i => string.Join("|", (string)i.Element("FileDirRef"), (string)i.Element("Topic"), (string)i.Element("Sender"), (string)i.Element("Received"))));
            string kickOff = items.Single(i => (string)i.Element("Topic") == "Kick-off").Attribute("ID").Value;
            Assert.Equal("minutes", File.ReadAllText(Path.Combine(site, "Lists", "Ann Mail", "Attachments", kickOff, "minutes.txt")).Trim());
            Dictionary<string, string> history = History(Runs("Ann inbox").Single());
            Assert.Equal(new[] { "2", "2", "2" }, new[] { history["FoldersProcessed"], history["totalRecords"], history["AddedRecords"] });
        }
    }
}
