using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using Microsoft.Exchange.WebServices.Data;
using Xunit;

namespace ExchangeMailExtractor.Tests
{
    /// <summary>
    /// 005 ExchangeMail as 001/002 drive it, against a mailbox store the test lays out under
    /// EXCHANGE_STUB_ROOT: alice and bob (CONTOSO), public folders Sales\Europe.
    /// </summary>
    public class ExchangeMailTests : IDisposable
    {
        readonly string root = Path.Combine(Path.GetTempPath(), "exstore-" + Guid.NewGuid().ToString("N"));
        readonly string output;

        public ExchangeMailTests()
        {
            Mailbox("alice@contoso.com", "Alice Smith", "alice", "Secret1");
            Mailbox("bob@contoso.com", "Bob Jones", "bob", "Secret2");
            string inbox = Dir("Mailboxes/alice@contoso.com/Inbox");
            Dir("Mailboxes/alice@contoso.com/Inbox/Projects");
            Dir("Mailboxes/alice@contoso.com/Sent Items");
            Dir("Mailboxes/bob@contoso.com/Inbox/Travel");
            Dir("PublicFolders/Sales/Europe");
            File.WriteAllText(Path.Combine(inbox, "invoice.eml"), string.Join("\r\n",
                "From: Carol <carol@fabrikam.com>", "To: Alice Smith <alice@contoso.com>", "Subject: Invoice 42",
                "Date: Mon, 06 May 2024 09:30:00 +0000", "MIME-Version: 1.0", "Content-Type: multipart/mixed; boundary=\"b1\"",
                "", "--b1", "Content-Type: text/plain; charset=utf-8", "", "Please find the invoice attached.",
                "--b1", "Content-Type: text/plain; name=\"report.txt\"", "Content-Disposition: attachment; filename=\"report.txt\"",
                "Content-Transfer-Encoding: base64", "", Convert.ToBase64String(Encoding.UTF8.GetBytes("total: 42")),
                "--b1", "Content-Type: message/rfc822", "", "From: Dan <dan@fabrikam.com>", "Subject: Minutes", "", "Agreed.",
                "--b1--", ""));
            File.WriteAllText(Path.Combine(inbox, "lunch.eml"), string.Join("\r\n",
                "From: Bob Jones <bob@contoso.com>", "To: alice@contoso.com", "Subject: Lunch invoice?",
                "Date: Tue, 07 May 2024 12:00:00 +0000", "", "Noon?", ""));
            output = Dir("out") + Path.DirectorySeparatorChar;
            Environment.SetEnvironmentVariable("EXCHANGE_STUB_ROOT", root);
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable("EXCHANGE_STUB_ROOT", null);
            Directory.Delete(root, true);
        }

        string Dir(string relative)
        {
            string dir = Path.Combine(root, relative.Replace('/', Path.DirectorySeparatorChar));
            Directory.CreateDirectory(dir);
            return dir;
        }

        void Mailbox(string smtp, string name, string alias, string password)
        {
            new XElement("Mailbox", new XAttribute("DisplayName", name), new XAttribute("Alias", alias),
                new XAttribute("Password", password), new XAttribute("Domain", "CONTOSO"))
                .Save(Path.Combine(Dir("Mailboxes/" + smtp), "mailbox.xml"));
        }

        /// <summary>The on-premises sign-in of ExchangeConnector.fldsValidation / frmTaskRunner.</summary>
        static ExchangeService SignIn(ExchangeMail mail, string user, string password)
        {
            ExchangeService service = new ExchangeService(ExchangeVersion.Exchange2010);
            service.Credentials = new WebCredentials(user, password, "CONTOSO");
            service.Url = new Uri("HTTPS://exch01/EWS/Exchange.asmx");
            mail.Username = user;
            mail.Domainname = "CONTOSO";
            mail.password = password;
            mail.Servername = "exch01";
            mail.Exchangeversion = "Exchange 2010";
            mail.GetInput();
            mail.Connect(service);
            return service;
        }

        [Fact]
        public void Connect_ThenGetAllFolders_ListsMailboxAndPublicFolders()
        {
            ExchangeMail mail = new ExchangeMail();
            ExchangeService service = SignIn(mail, "alice", "Secret1");
            Assert.Equal(string.Empty, mail.strError);

            mail.GetAllFolders(new List<WellKnownFolderName> { WellKnownFolderName.MsgFolderRoot }, service);
            Assert.Equal(new[] { "\\Inbox", "\\Inbox\\Projects", "\\Sent Items" }, mail.FolderCollection.Select(f => f.FolderPath));
            folderCollection projects = mail.FolderCollection[1];
            Assert.Equal("Projects", Folder.Bind(service, new FolderId(projects.Id)).DisplayName);

            service.ImpersonatedUserId = new ImpersonatedUserId(ConnectingIdType.SmtpAddress, "bob@contoso.com");
            mail.GetAllFolders(new List<WellKnownFolderName> { WellKnownFolderName.MsgFolderRoot }, service);
            Assert.Equal(new[] { "\\Inbox", "\\Inbox\\Travel" }, mail.FolderCollection.Select(f => f.FolderPath));

            mail.GetAllFolders(new List<WellKnownFolderName> { WellKnownFolderName.PublicFoldersRoot }, service);
            Assert.Equal(new[] { "\\Sales", "\\Sales\\Europe" }, mail.FolderCollection.Select(f => f.FolderPath));
            Assert.Equal(string.Empty, mail.strError);
        }

        [Fact]
        public void DownloadItemAsEml_SavesTheListedItemAndItsAttachments()
        {
            ExchangeMail mail = new ExchangeMail();
            ExchangeService service = SignIn(mail, "alice@contoso.com", "Secret1");
            Folder inbox = Folder.Bind(service, WellKnownFolderName.Inbox);
            string id = mail.GetItems(inbox).Single(i => i.Subject == "Invoice 42").Id.ToString();

            mail.Downloads = new XElement("Downloads", new XAttribute("DType", "Items"), new XAttribute("FilePath", output));
            mail.IdCollection.Add(new idCollection { Id = id });
            mail.GetInput();
            mail.GetItems(inbox);
            Assert.Equal(File.ReadAllBytes(Path.Combine(root, "Mailboxes", "alice@contoso.com", "Inbox", "invoice.eml")), File.ReadAllBytes(output + "Invoice 42.eml"));
            Assert.False(File.Exists(output + "Lunch invoice.eml"));

            // Attachments: a file attachment by its name (over a longer file of that name); an empty name takes the item attachments.
            File.WriteAllText(output + "report.txt", "an older and longer report");
            mail.Downloads.SetAttributeValue("DType", "Attachments");
            mail.IdCollection = new System.Collections.ObjectModel.Collection<idCollection>
            {
                new idCollection { Id = id, AttachmentName = "report.txt" },
                new idCollection { Id = id, AttachmentName = "" },
            };
            mail.GetInput();
            mail.GetItems(inbox);
            Assert.Equal("total: 42", File.ReadAllText(output + "report.txt"));
            Assert.Contains("Subject: Minutes", File.ReadAllText(output + "Invoice 42 (1).eml"));
            Assert.Equal(string.Empty, mail.strError);
        }

        [Fact]
        public void SavedQuery_IsAppliedAsSearchFilter()
        {
            ExchangeMail first = new ExchangeMail();
            SignIn(first, "alice", "Secret1");
            first.QueryCollection.Add(new qCollection { LOperator = "AND", Field = "Subject", AOperator = "Contains", Value = "invoice" });
            first.QueryCollection.Add(new qCollection { Field = "HasAttachments", AOperator = "=", Value = "true" });
            first.XmlFileSave = output + "query.xml";
            first.SaveQuery();
            first.XmlFileSave = output + "query.xml";
            first.SaveQuery();
            Assert.True(File.Exists(output + "query (1).xml"));

            XElement saved = XElement.Load(output + "query.xml");
            Assert.Empty(first.QueryCollection);
            ExchangeMail second = new ExchangeMail();
            second.credentials = saved.Element("Credentials");
            second.Queries = saved.Element("iQs");
            second.GetInput();
            ExchangeService service = new ExchangeService(ExchangeVersion.Exchange2010);
            service.Credentials = new WebCredentials("alice", "Secret1", "CONTOSO");
            service.Url = new Uri("HTTPS://exch01/EWS/Exchange.asmx");
            second.Connect(service);
            Folder inbox = Folder.Bind(service, WellKnownFolderName.Inbox);
            Assert.Equal(new[] { "Invoice 42" }, second.GetItems(inbox).Select(i => i.Subject));

            // OR: either condition is enough; sizes compare as numbers.
            second.Queries = new XElement("iQs",
                new XElement("Query", new XAttribute("LOperator", "OR"), new XAttribute("Field", "Subject"), new XAttribute("AOperator", "Contains"), new XAttribute("Value", "lunch")),
                new XElement("Query", new XAttribute("LOperator", "OR"), new XAttribute("Field", "Size"), new XAttribute("AOperator", ">"), new XAttribute("Value", "400")));
            second.GetInput();
            Assert.Equal(new[] { "Invoice 42", "Lunch invoice?" }, second.GetItems(inbox).Select(i => i.Subject));
        }

        [Fact]
        public void WrongPasswordOrMailbox_IsRefusedThroughStrError()
        {
            ExchangeMail mail = new ExchangeMail();
            ExchangeService service = SignIn(mail, "alice", "wrong");
            Assert.Contains("(401) Unauthorized", mail.strError);

            mail = new ExchangeMail();
            service = SignIn(mail, "alice", "Secret1");
            service.ImpersonatedUserId = new ImpersonatedUserId(ConnectingIdType.SmtpAddress, "nobody@contoso.com");
            mail.GetAllFolders(new List<WellKnownFolderName> { WellKnownFolderName.MsgFolderRoot }, service);
            Assert.Equal("The SMTP address has no mailbox associated with it.", mail.strError);
            Assert.Empty(mail.FolderCollection);
        }
    }
}
