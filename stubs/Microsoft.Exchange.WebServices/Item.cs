// Stand-in for the EWS Managed API (Microsoft.Exchange.WebServices.Data): items of the mailbox store
// (see MailStore.cs). An item is <name>.eml (its MIME content, attachments as MIME parts); the
// properties MIME can't hold are attributes of <name>.eml.xml, named as the EWS property
// (Start="2024-05-06T09:00:00", PhoneNumbers.BusinessPhone="..", PhysicalAddresses.Home.City=".."),
// with an optional child <Recurrence Pattern="Weekly" Interval="1" DaysOfTheWeek="Monday Friday"
// NumberOfOccurrences="5" EndDate=".." DayOfMonth=".." Month=".." DayOfTheWeek=".." DayOfTheWeekIndex=".."/>.
// ItemClass (IPM.Note, IPM.Post, IPM.Appointment, IPM.Schedule.Meeting.Request/Resp.*, IPM.Task,
// IPM.Contact) picks the item type.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net.Mail;
using System.Text.RegularExpressions;
using System.Xml.Linq;

namespace Microsoft.Exchange.WebServices.Data
{
    public class Item
    {
        internal ExchangeService service;
        internal string file;
        byte[] mime;
        internal MimeEntity entity;
        internal XElement side;
        BodyType bodyType = BodyType.HTML;

        internal static Item Open(ExchangeService service, string file)
        {
            return FromMime(service, file, File.ReadAllBytes(file), MailStore.Sidecar(file + ".xml"));
        }

        internal static Item FromMime(ExchangeService service, string file, byte[] mime, XElement side)
        {
            string itemClass = (string)side.Attribute("ItemClass") ?? "IPM.Note";
            Item item = itemClass.StartsWith("IPM.Appointment") ? new Appointment()
                : itemClass.StartsWith("IPM.Schedule.Meeting.Request") ? new MeetingRequest()
                : itemClass.StartsWith("IPM.Schedule.Meeting.Resp") ? new MeetingResponse()
                : itemClass.StartsWith("IPM.Task") ? new Task()
                : itemClass.StartsWith("IPM.Contact") ? new Contact()
                : itemClass.StartsWith("IPM.Post") ? new PostItem()
                : (Item)new EmailMessage();
            item.service = service;
            item.file = file;
            item.mime = mime;
            item.entity = MimeEntity.Parse(mime);
            item.side = side;
            return item;
        }

        public static Item Bind(ExchangeService service, ItemId id)
        {
            service.Mailbox();
            return Open(service, MailStore.FromId(id.UniqueId));
        }

        internal static TItem Bind<TItem>(ExchangeService service, ItemId id) where TItem : Item
        {
            Item item = Bind(service, id);
            if (!(item is TItem))
                throw new Exception(string.Format("The item type returned by the service ({0}) isn't compatible with the requested item type ({1}).", item.GetType().Name, typeof(TItem).Name));
            return (TItem)item;
        }

        public void Load() { Load(null); }

        /// <summary>Reads the item again from the store.</summary>
        public void Load(PropertySet propertySet)
        {
            if (file != null)
            {
                service.Mailbox();
                mime = File.ReadAllBytes(file);
                entity = MimeEntity.Parse(mime);
                side = MailStore.Sidecar(file + ".xml");
            }
            if (propertySet != null && propertySet.RequestedBodyType.HasValue)
                bodyType = propertySet.RequestedBodyType.Value;
        }

        public bool TryGetProperty(PropertyDefinitionBase propertyDefinition, out object value)
        {
            value = propertyDefinition.ValueOf(this);
            return value != null;
        }

        // Property values: the sidecar attribute of that name, else what the MIME headers give.
        internal string S(string name) { return (string)side.Attribute(name); }
        internal DateTime D(string name) { string v = S(name); return v == null ? DateTime.MinValue : MailStore.ParseDate(v); }
        internal DateTime? ND(string name) { return S(name) == null ? (DateTime?)null : D(name); }
        internal int I(string name) { return (int)(NI(name) ?? 0); }
        internal int? NI(string name) { string v = S(name); return v == null ? (int?)null : int.Parse(v, CultureInfo.InvariantCulture); }
        internal bool B(string name) { string v = S(name); return v != null && bool.Parse(v); }
        internal T E<T>(string name, T empty) where T : struct { string v = S(name); return v == null ? empty : (T)Enum.Parse(typeof(T), v, true); }
        internal EmailAddressCollection Addresses(string name, string header) { return new EmailAddressCollection(S(name) ?? entity.Header(header)); }

        public ItemId Id { get { return file == null ? null : new ItemId(MailStore.ToId(file)); } }
        public FolderId ParentFolderId { get { return file == null ? null : new FolderId(MailStore.ToId(Path.GetDirectoryName(file))); } }
        public string Subject { get { return S("Subject") ?? entity.Header("Subject"); } }
        public string DisplayTo { get { return S("DisplayTo") ?? Addresses("ToRecipients", "To").Names; } }
        public string DisplayCc { get { return S("DisplayCc") ?? Addresses("CcRecipients", "Cc").Names; } }
        public DateTime DateTimeSent { get { return S("DateTimeSent") != null || entity.Header("Date") == null ? D("DateTimeSent") : MailStore.ParseDate(entity.Header("Date")); } }
        public DateTime DateTimeReceived { get { return S("DateTimeReceived") != null ? D("DateTimeReceived") : DateTimeSent; } }
        public DateTime DateTimeCreated { get { return S("DateTimeCreated") != null ? D("DateTimeCreated") : DateTimeReceived; } }
        public DateTime LastModifiedTime { get { return S("LastModifiedTime") != null ? D("LastModifiedTime") : file != null ? File.GetLastWriteTime(file) : DateTimeCreated; } }
        public string LastModifiedName { get { return S("LastModifiedName") ?? Addresses("From", "From").Names; } }
        public int Size { get { return mime.Length; } }
        public bool HasAttachments { get { return Attachments.Count > 0; } }
        public Sensitivity Sensitivity { get { return E("Sensitivity", Sensitivity.Normal); } }
        public int ReminderMinutesBeforeStart { get { return I("ReminderMinutesBeforeStart"); } }
        public MimeContent MimeContent { get { return new MimeContent(mime); } }

        public MessageBody Body
        {
            get
            {
                MimeEntity text = entity.Leaves().FirstOrDefault(p => !p.IsAttachment && p.MediaType == "text/plain");
                MimeEntity html = entity.Leaves().FirstOrDefault(p => !p.IsAttachment && p.MediaType == "text/html");
                if (bodyType == BodyType.HTML && html != null) return new MessageBody(html.Text);
                if (text != null) return new MessageBody(text.Text);
                return new MessageBody(html == null ? string.Empty : Regex.Replace(html.Text, "<[^>]*>", string.Empty));
            }
        }

        public AttachmentCollection Attachments
        {
            get
            {
                AttachmentCollection list = new AttachmentCollection();
                foreach (MimeEntity part in entity.Leaves().Where(p => p.IsAttachment))
                    list.Add(part.MediaType == "message/rfc822" ? (Attachment)new ItemAttachment(this, part) : new FileAttachment(part));
                return list;
            }
        }
    }

    public class EmailMessage : Item
    {
        public static new EmailMessage Bind(ExchangeService service, ItemId id) { return Bind<EmailMessage>(service, id); }

        public EmailAddressCollection ToRecipients { get { return Addresses("ToRecipients", "To"); } }
        public EmailAddressCollection CcRecipients { get { return Addresses("CcRecipients", "Cc"); } }
        public EmailAddressCollection BccRecipients { get { return Addresses("BccRecipients", "Bcc"); } }
    }

    public class PostItem : Item
    {
        public static new PostItem Bind(ExchangeService service, ItemId id) { return Bind<PostItem>(service, id); }

        public DateTime PostedTime { get { return S("PostedTime") != null ? D("PostedTime") : DateTimeSent; } }
    }

    public enum AppointmentType { Single, Occurrence, Exception, RecurringMaster }

    public enum LegacyFreeBusyStatus { Free, Tentative, Busy, OOF, WorkingElsewhere, NoData }

    public enum Sensitivity { Normal, Personal, Private, Confidential }

    public class Appointment : Item
    {
        public static new Appointment Bind(ExchangeService service, ItemId id) { return Bind<Appointment>(service, id); }

        public DateTime Start { get { return D("Start"); } }
        public DateTime End { get { return D("End"); } }
        public TimeSpan Duration { get { return End - Start; } }
        public string Location { get { return S("Location"); } }
        public bool IsAllDayEvent { get { return B("IsAllDayEvent"); } }
        public bool IsRecurring { get { return Recurrence != null; } }
        public AppointmentType AppointmentType { get { return E("AppointmentType", IsRecurring ? AppointmentType.RecurringMaster : AppointmentType.Single); } }
        public int AppointmentState { get { return I("AppointmentState"); } }
        public int AppointmentSequenceNumber { get { return I("AppointmentSequenceNumber"); } }
        public LegacyFreeBusyStatus LegacyFreeBusyStatus { get { return E("LegacyFreeBusyStatus", LegacyFreeBusyStatus.Busy); } }
        public bool MeetingRequestWasSent { get { return B("MeetingRequestWasSent"); } }
        public EmailAddress Organizer { get { return Addresses("Organizer", "From").FirstOrDefault(); } }
        public DateTime ReminderDueBy { get { return S("ReminderDueBy") != null ? D("ReminderDueBy") : Start.AddMinutes(-ReminderMinutesBeforeStart); } }
        public Recurrence Recurrence { get { return Recurrence.From(side.Element("Recurrence")); } }
    }

    public class MeetingRequest : EmailMessage
    {
        public static new MeetingRequest Bind(ExchangeService service, ItemId id) { return Bind<MeetingRequest>(service, id); }

        public DateTime Start { get { return D("Start"); } }
        public DateTime End { get { return D("End"); } }
        public TimeSpan Duration { get { return End - Start; } }
        public string Location { get { return S("Location"); } }
        public bool IsAllDayEvent { get { return B("IsAllDayEvent"); } }
        public bool IsRecurring { get { return Recurrence != null; } }
        public AppointmentType AppointmentType { get { return E("AppointmentType", IsRecurring ? AppointmentType.RecurringMaster : AppointmentType.Single); } }
        public int AppointmentState { get { return I("AppointmentState"); } }
        public int AppointmentSequenceNumber { get { return I("AppointmentSequenceNumber"); } }
        public LegacyFreeBusyStatus LegacyFreeBusyStatus { get { return E("LegacyFreeBusyStatus", LegacyFreeBusyStatus.Tentative); } }
        public bool MeetingRequestWasSent { get { return B("MeetingRequestWasSent"); } }
        public EmailAddress Organizer { get { return Addresses("Organizer", "From").FirstOrDefault(); } }
        public DateTime ReminderDueBy { get { return S("ReminderDueBy") != null ? D("ReminderDueBy") : Start.AddMinutes(-ReminderMinutesBeforeStart); } }
        public Recurrence Recurrence { get { return Recurrence.From(side.Element("Recurrence")); } }
    }

    public class MeetingResponse : EmailMessage
    {
        public static new MeetingResponse Bind(ExchangeService service, ItemId id) { return Bind<MeetingResponse>(service, id); }

        public DateTime Start { get { return D("Start"); } }
        public DateTime End { get { return D("End"); } }
        public string Location { get { return S("Location"); } }
        public DateTime ReminderDueBy { get { return S("ReminderDueBy") != null ? D("ReminderDueBy") : Start.AddMinutes(-ReminderMinutesBeforeStart); } }
    }

    public enum TaskStatus { NotStarted, InProgress, Completed, WaitingOnOthers, Deferred }

    public class Task : Item
    {
        public static new Task Bind(ExchangeService service, ItemId id) { return Bind<Task>(service, id); }

        public int? ActualWork { get { return NI("ActualWork"); } }
        public int? TotalWork { get { return NI("TotalWork"); } }
        public string BillingInformation { get { return S("BillingInformation"); } }
        public int ChangeCount { get { return I("ChangeCount"); } }
        public StringList Companies { get { return new StringList(S("Companies")); } }
        public StringList Contacts { get { return new StringList(S("Contacts")); } }
        public DateTime? CompleteDate { get { return ND("CompleteDate"); } }
        public DateTime? DueDate { get { return ND("DueDate"); } }
        public DateTime? StartDate { get { return ND("StartDate"); } }
        public bool IsComplete { get { return Status == TaskStatus.Completed; } }
        public bool IsRecurring { get { return Recurrence != null; } }
        public string Owner { get { return S("Owner"); } }
        public double PercentComplete { get { return S("PercentComplete") == null ? 0 : double.Parse(S("PercentComplete"), CultureInfo.InvariantCulture); } }
        public TaskStatus Status { get { return E("Status", TaskStatus.NotStarted); } }
        public string StatusDescription { get { return S("StatusDescription") ?? Status.ToString(); } }
        public Recurrence Recurrence { get { return Recurrence.From(side.Element("Recurrence")); } }
    }

    public enum PhoneNumberKey { BusinessPhone, HomePhone, MobilePhone, BusinessFax }

    public enum EmailAddressKey { EmailAddress1 }

    public enum PhysicalAddressKey { Business, Home }

    public class Contact : Item
    {
        public static new Contact Bind(ExchangeService service, ItemId id) { return Bind<Contact>(service, id); }

        public string GivenName { get { return S("GivenName"); } }
        public string MiddleName { get { return S("MiddleName"); } }
        public string Surname { get { return S("Surname"); } }
        public string NickName { get { return S("NickName"); } }
        public string Alias { get { return S("Alias"); } }
        public string CompanyName { get { return S("CompanyName"); } }
        public string JobTitle { get { return S("JobTitle"); } }
        public string Manager { get { return S("Manager"); } }
        public string AssistantName { get { return S("AssistantName"); } }
        public string OfficeLocation { get { return S("OfficeLocation"); } }
        public string Profession { get { return S("Profession"); } }
        public string Mileage { get { return S("Mileage"); } }
        public string Notes { get { return S("Notes") ?? Body.Text; } }
        public string DisplayName { get { return S("DisplayName"); } }
        public string PhoneticFullName { get { return S("PhoneticFullName"); } }
        public PhoneNumberDictionary PhoneNumbers { get { return new PhoneNumberDictionary(this); } }
        public EmailAddressDictionary EmailAddresses { get { return new EmailAddressDictionary(this); } }
        public PhysicalAddressDictionary PhysicalAddresses { get { return new PhysicalAddressDictionary(this); } }
    }

    public class PhoneNumberDictionary
    {
        Item item;
        internal PhoneNumberDictionary(Item item) { this.item = item; }
        public string this[PhoneNumberKey key] { get { return item.S("PhoneNumbers." + key); } }
    }

    public class EmailAddressDictionary
    {
        Item item;
        internal EmailAddressDictionary(Item item) { this.item = item; }
        public EmailAddress this[EmailAddressKey key] { get { return new EmailAddressCollection(item.S("EmailAddresses." + key)).FirstOrDefault(); } }
    }

    public class PhysicalAddressDictionary
    {
        Item item;
        internal PhysicalAddressDictionary(Item item) { this.item = item; }
        public PhysicalAddressEntry this[PhysicalAddressKey key] { get { return new PhysicalAddressEntry(item, "PhysicalAddresses." + key + "."); } }
    }

    public class PhysicalAddressEntry
    {
        Item item;
        string prefix;
        internal PhysicalAddressEntry(Item item, string prefix) { this.item = item; this.prefix = prefix; }
        public string Street { get { return item.S(prefix + "Street"); } }
        public string City { get { return item.S(prefix + "City"); } }
        public string State { get { return item.S(prefix + "State"); } }
        public string PostalCode { get { return item.S(prefix + "PostalCode"); } }
        public string CountryOrRegion { get { return item.S(prefix + "CountryOrRegion"); } }
    }

    public class EmailAddress
    {
        internal string Name { get; set; }
        public string Address { get; internal set; }

        public override string ToString() { return string.IsNullOrEmpty(Name) ? Address : Name + " <" + Address + ">"; }
    }

    public class EmailAddressCollection : IEnumerable<EmailAddress>
    {
        List<EmailAddress> list = new List<EmailAddress>();

        internal EmailAddressCollection(string header)
        {
            if (string.IsNullOrWhiteSpace(header)) return;
            MailAddressCollection parsed = new MailAddressCollection();
            try { parsed.Add(header); }
            catch (FormatException) { list.Add(new EmailAddress { Name = header, Address = header }); return; }
            foreach (MailAddress a in parsed)
                list.Add(new EmailAddress { Name = a.DisplayName, Address = a.Address });
        }

        internal string Names { get { return string.Join("; ", list.Select(a => string.IsNullOrEmpty(a.Name) ? a.Address : a.Name)); } }

        public IEnumerator<EmailAddress> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class StringList : IEnumerable<string>
    {
        List<string> list = new List<string>();

        internal StringList(string value)
        {
            if (value != null) list.AddRange(value.Split(';').Select(s => s.Trim()).Where(s => s.Length > 0));
        }

        public IEnumerator<string> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class MessageBody
    {
        internal MessageBody(string text) { Text = text; }

        public string Text { get; private set; }
    }

    public class MimeContent
    {
        internal MimeContent(byte[] content) { Content = content; }

        public byte[] Content { get; private set; }
    }

    public class AttachmentCollection : Collection<Attachment>
    {
    }

    public abstract class Attachment
    {
        internal MimeEntity part;

        internal Attachment(MimeEntity part) { this.part = part; }

        public virtual string Name { get { return part.FileName; } }
    }

    public class FileAttachment : Attachment
    {
        internal FileAttachment(MimeEntity part) : base(part) { }

        public void Load(Stream stream)
        {
            byte[] content = part.Content;
            stream.Write(content, 0, content.Length);
        }
    }

    public class ItemAttachment : Attachment
    {
        Item parent;

        internal ItemAttachment(Item parent, MimeEntity part) : base(part) { this.parent = parent; }

        public override string Name { get { return part.FileName ?? MimeEntity.Parse(part.Content).Header("Subject"); } }

        public Item Item { get; private set; }

        public void Load(IEnumerable<PropertyDefinitionBase> additionalProperties)
        {
            Item = Item.FromMime(parent.service, null, part.Content, new XElement("Item"));
        }
    }
}
