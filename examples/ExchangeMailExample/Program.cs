using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using ExchangeMailExtractor;
using Microsoft.Exchange.WebServices.Data;

namespace ExchangeMailExample
{
    /// <summary>
    /// Signs in to a mailbox, lists its folders and the public folders, keeps a query (subject
    /// contains the word), saves the matching Inbox items as .eml and one file attachment, and
    /// lists the items of the last public folder listed, bound by its path.
    /// Usage: ExchangeMailExample.exe address password outputFolder word
    /// </summary>
    static class Program
    {
        static int Main(string[] args)
        {
            string address = args[0], password = args[1], word = args[3];
            string outDir = Path.GetFullPath(args[2]) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(outDir);
            string server = address.Substring(address.IndexOf('@') + 1);

            // 1. Sign in: the caller makes the service, Connect binds the mailbox's top folder.
            ExchangeMail mail = new ExchangeMail { Username = address, password = password, Servername = server, Exchangeversion = "Exchange 2010" };
            ExchangeService service = new ExchangeService(ExchangeVersion.Exchange2010);
            service.Credentials = new WebCredentials(address, password);
            service.Url = new Uri("https://" + server + "/EWS/Exchange.asmx");
            mail.GetInput();
            mail.Connect(service);
            if (mail.strError != string.Empty)
            {
                Console.WriteLine("Sign-in refused: " + mail.strError);
                return 1;
            }

            // 2. The folders of the mailbox and the public folders.
            mail.GetAllFolders(new List<WellKnownFolderName> { WellKnownFolderName.MsgFolderRoot }, service);
            mail.FolderCollection.ForEach(f => Console.WriteLine("Mailbox folder " + f.FolderPath));
            mail.GetAllFolders(new List<WellKnownFolderName> { WellKnownFolderName.PublicFoldersRoot }, service);
            mail.FolderCollection.ForEach(f => Console.WriteLine("Public folder  " + f.FolderPath));
            string publicPath = mail.FolderCollection.Select(f => f.FolderPath.TrimStart('\\')).LastOrDefault();

            // 3. Keep the query (SaveQuery writes it to query.xml and keeps it in Queries), then list
            //    the Inbox items it matches; a second run with their Ids saves each as .eml.
            mail.QueryCollection.Add(new qCollection { LOperator = "AND", Field = "Subject", AOperator = "Contains", Value = word });
            mail.Downloads = new XElement("Downloads", new XAttribute("DType", "Items"), new XAttribute("FilePath", outDir));
            mail.XmlFileSave = outDir + "query.xml";
            mail.SaveQuery();
            Console.WriteLine("Query kept in " + mail.XmlFileSave);
            Folder inbox = Folder.Bind(service, WellKnownFolderName.Inbox);
            List<Item> items = mail.GetItems(inbox).ToList();
            items.ForEach(i => mail.IdCollection.Add(new idCollection { Id = i.Id.ToString() }));
            mail.GetInput();
            mail.GetItems(inbox);
            items.ForEach(i => Console.WriteLine("Saved item " + i.Subject));

            // 4. One file attachment of a matching item, through Download (it writes the file).
            foreach (Item item in items)
            {
                item.Load();
                Attachment file = item.Attachments.FirstOrDefault(a => a is FileAttachment);
                if (file == null)
                    continue;
                mail.Download(null, "Inbox", item.Id.ToString(), file.Name, "Attachments");
                Console.WriteLine("Saved attachment " + file.Name + " of " + item.Subject);
                break;
            }

            // 5. A public folder by its path, and its items.
            if (publicPath != null)
            {
                mail.Folders = new XElement("Folders", new XAttribute("FolderPath", publicPath));
                mail.GetInput();
                Folder folder = mail.GetPublicFolderByPath();
                Console.WriteLine("Public folder " + publicPath + " (" + folder.DisplayName + ")");
                foreach (string subject in mail.EmailMessageItemCollection.Select(i => i.Subject).Concat(mail.PostItemCollection.Select(i => i.Subject))
                    .Concat(mail.AppoinmentItemCollection.Select(i => i.Subject)).Concat(mail.MeetingRequestItemCollection.Select(i => i.Subject))
                    .Concat(mail.TaskItemCollection.Select(i => i.Subject)).Concat(mail.ContactItemCollection.Select(i => i.Subject)))
                    Console.WriteLine("  item " + subject);
            }
            if (mail.strError != string.Empty)
                Console.WriteLine("Error: " + mail.strError);
            return mail.strError == string.Empty ? 0 : 1;
        }
    }
}
