using System;
using System.Data;
using System.Linq;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using Microsoft.Win32;
using System.IO;
using System.ServiceModel;
using System.Globalization;
using System.ServiceModel.Channels;
using System.Security.Cryptography.X509Certificates;
using System.Security;
using System.Security.Cryptography;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Client.Taxonomy;
using Microsoft.SharePoint.Client;
using System.IO.Compression;
using System.Security.Principal;
using System.Web;
using System.Xml.Linq;
using System.Threading.Tasks;
using System.Web.Script.Serialization;
using System.Security.Policy;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Management.Automation;
using System.Management.Automation.Runspaces;

namespace ExternalConnector
{
    public partial class ExchangeConnector : System.Windows.Forms.Form
    {
        #region Bind Attributes to folder in the Right panel
        private void LoadFolderAttributes()
        {
            // CHANGE_WRT/TEMP FIX - fix for Folder expanded/UI refreshnot happening
            tvwFolderAttributes.Nodes.Clear(); // CHANGE_WRT/TEMP FIX - fix for Folder expanded/UI refresh not happening
            try
            {
                if (!rdbFolderTypes.Checked) // Query Type is Prefix, the attributes list is static and based on exchgConnType
                {
                    // Add the Other Folder Types to the Attribute Mapping Panel by default
                    if (exchgConnType == "publicfolders")
                    {
                        TreeNode publicKn = tvwFolderAttributes.Nodes.Add("Public Folders             ");
                        publicKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                        publicKn.Checked = true;
                        publicKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                        new TreeNode("To (System.String)"),
                        new TreeNode("Cc (System.String)"),
                        new TreeNode("Body (System.String)"),
                        new TreeNode("Subject (System.String)"),
                        new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                        new TreeNode("ItemSize (System.String)"),
                        new TreeNode("PostedTime (System.String)") });
                    }
                    else
                    {
                        TreeNode MessageFolderKn = tvwFolderAttributes.Nodes.Add("Message Folders                ");
                        MessageFolderKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                        MessageFolderKn.Checked = true;
                        MessageFolderKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                        new TreeNode("To (System.String)"),
                        new TreeNode("Cc (System.String)"),
                        new TreeNode("Body (System.String)"),
                        new TreeNode("Subject (System.String)"),
                        new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                        new TreeNode("ItemSize (System.String)"),
                        new TreeNode("PostedTime (System.String)") });
                        TreeNode inboxKn = tvwFolderAttributes.Nodes.Add("Inbox                       ");
                        inboxKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                        inboxKn.Checked = true;
                        inboxKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                        new TreeNode("To (System.String)"),
                        new TreeNode("Body (System.String)"),
                        new TreeNode("Cc (System.String)"),
                        new TreeNode("Subject (System.String)"),
                        new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                        new TreeNode("ItemSize (System.String)"),
                        new TreeNode("PostedTime (System.String)") });

                        TreeNode draftsKn = tvwFolderAttributes.Nodes.Add("Drafts                    ");
                        draftsKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                        draftsKn.Checked = true;
                        draftsKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                        new TreeNode("To (System.String)"),
                        new TreeNode("Cc (System.String)"),
                        new TreeNode("Body (System.String)"),
                        new TreeNode("Subject (System.String)"),
                        new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                        new TreeNode("ItemSize (System.String)"),
                        new TreeNode("PostedTime (System.String)") });

                        TreeNode sentItemsKn = tvwFolderAttributes.Nodes.Add("Sent Items                      ");
                        sentItemsKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                        sentItemsKn.Checked = true;
                        sentItemsKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                        new TreeNode("To (System.String)"),
                        new TreeNode("Cc (System.String)"),
                        new TreeNode("Body (System.String)"),
                        new TreeNode("Subject (System.String)"),
                        new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                        new TreeNode("ItemSize (System.String)"),
                        new TreeNode("PostedTime (System.String)") });

                        TreeNode deletedItemsKn = tvwFolderAttributes.Nodes.Add("Deleted Items                     ");
                        deletedItemsKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                        deletedItemsKn.Checked = true;
                        deletedItemsKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                        new TreeNode("To (System.String)"),
                        new TreeNode("Cc (System.String)"),
                        new TreeNode("Body (System.String)"),
                        new TreeNode("Subject (System.String)"),
                        new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                        new TreeNode("ItemSize (System.String)"),
                        new TreeNode("PostedTime (System.String)") });



                        TreeNode contactsKn = tvwFolderAttributes.Nodes.Add("Contacts                                ");
                        contactsKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                        contactsKn.Checked = true;
                        contactsKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                        new TreeNode("To (System.String)"),
                        new TreeNode("Body (System.String)"),
                        new TreeNode("Subject (System.String)"),
                        new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                        new TreeNode("ItemSize (System.String)"),
            new TreeNode("Alias (System.String)"),
            new  TreeNode("AssistantName (System.String)"),
            new  TreeNode("Manager (System.String)"),
            new  TreeNode("MiddleName (System.String)"),
            new  TreeNode("Mileage (System.String)"),
            new  TreeNode("NickName (System.String)"),
            new  TreeNode("Notes (System.String)"),
            new  TreeNode("OfficeLocation (System.String)"),
            new  TreeNode("First Name (System.String)"),
            new  TreeNode("Full Name (System.String)"),
            new  TreeNode("Last Name (System.String)"),
            new  TreeNode("Profession (System.String)"),
            new  TreeNode("Surname (System.String)"),
            new  TreeNode("Business Phone (System.String)"),
            new  TreeNode("Home Phone (System.String)"),
            new  TreeNode("Mobile Number (System.String)"),
            new  TreeNode("Fax Number (System.String)"),
            new  TreeNode("Company (System.String)"),
            new  TreeNode("Job Title (System.String)"),
            new  TreeNode("Address (System.String)"),
            new  TreeNode("Email Address (System.String)") });

                        TreeNode tasksKn = tvwFolderAttributes.Nodes.Add("Tasks                                       ");
                        tasksKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                        tasksKn.Checked = true;
                        tasksKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                        new TreeNode("To (System.String)"),
                        new TreeNode("Cc (System.String)"),
                        new TreeNode("Body (System.String)"),
                        new TreeNode("Subject (System.String)"),
                        new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                        new TreeNode("ItemSize (System.String)"),
            new TreeNode("ActualWork (System.String)"),
            new TreeNode("BillingInformation (System.String)"),
            new TreeNode("ChangeCount (System.String)"),
            new TreeNode("Companies (System.String)"),
            new TreeNode("CompleteDate (System.String)"),
            new TreeNode("Contacts (System.String)"),
            new TreeNode("DueDate (System.String)"),
            new TreeNode("IsComplete (System.String)"),
            new TreeNode("ReminderMinutesBeforeStart (System.String)"), new  TreeNode("Owner (System.String)"),
            new TreeNode("% Complete (System.String)"),
            new TreeNode("Sensitivity (System.String)"),
            new TreeNode("StartDate (System.String)"),
            new TreeNode("Task Status (System.String)"),
            new TreeNode("StatusDescription (System.String)"),
            new TreeNode( "TotalWork (System.String)") });

                        TreeNode calendarKn = tvwFolderAttributes.Nodes.Add("Calendar                                  ");
                        calendarKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                        calendarKn.Checked = true;
                        calendarKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                        new TreeNode("To (System.String)"),
                        new TreeNode("Cc (System.String)"),
                        new TreeNode("Body (System.String)"),
                        new TreeNode("Subject (System.String)"),
                        new TreeNode("DateTimeReceived (System.String)"),
                        new TreeNode("DateTimeSent (System.String)"),
                        new TreeNode("ItemSize (System.String)"),
            new  TreeNode( "AppointmentSequenceNumber (System.String)"),
            new  TreeNode( "AppointmentState (System.String)"),
            new  TreeNode( "AppointmentType (System.String)"),
            new  TreeNode( "Duration (System.String)"),
            new  TreeNode("End Time (System.String)"),
            new  TreeNode( "LegacyFreeBusyStatus (System.String)"),
            new  TreeNode( "Location (System.String)"),
            new  TreeNode( "MeetingRequestWasSent (System.String)"),
            new  TreeNode( "Organizer (System.String)"),
            new  TreeNode( "ReminderDueBy (System.String)"),
            new  TreeNode( "ReminderMinutesBeforeStart (System.String)"), new TreeNode("Start Time (System.String)"),
            new  TreeNode( "All Day Event (System.String)"),
            new  TreeNode( "Recurrence (System.String)"),
            new  TreeNode( "ToRecipients (System.String)"),
            new  TreeNode( "CcRecipients (System.String)"),
            new  TreeNode( "BccRecipients (System.String)")
            });

                        TreeNode journalKn = tvwFolderAttributes.Nodes.Add("Journal                                     ");
                        journalKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                        journalKn.Checked = true;
                        journalKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                        new TreeNode("To (System.String)"),
                        new TreeNode("Cc (System.String)"),
                        new TreeNode("Body (System.String)"),
                        new TreeNode("Subject (System.String)"),
                        new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                        new TreeNode("ItemSize (System.String)"),
                        new TreeNode("PostedTime (System.String)") });

                        TreeNode customKn = tvwFolderAttributes.Nodes.Add("Custom Folders                                 ");
                        customKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                        customKn.Checked = true;
                        customKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                        new TreeNode("To (System.String)"),
                        new TreeNode("Cc (System.String)"),
                        new TreeNode("Body (System.String)"),
                        new TreeNode("Subject (System.String)"),
                        new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                        new TreeNode("ItemSize (System.String)"),
                        new TreeNode("PostedTime (System.String)") });

                        TreeNode otherKn = tvwFolderAttributes.Nodes.Add("Other Folders                                 ");
                        otherKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                        otherKn.Checked = true;
                        otherKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                        new TreeNode("To (System.String)"),
                        new TreeNode("Cc (System.String)"),
                        new TreeNode("Body (System.String)"),
                        new TreeNode("Subject (System.String)"),
                        new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                        new TreeNode("ItemSize (System.String)"),
                        new TreeNode("PostedTime (System.String)") });
                    }
                }
                else // Query Type is SQL, the attributes list is dynamic, Includes Deleted Folders
                {
                    foreach (string folderSelected in folderTypesSelected)
                    {
                        switch (folderSelected.ToLower())
                        {
                            case "publicfolders":
                                TreeNode publicKn = tvwFolderAttributes.Nodes.Add("Public Folders             ");
                                publicKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                                publicKn.Checked = true;
                                publicKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                            new TreeNode("To (System.String)"),
                            new TreeNode("Cc (System.String)"),
                            new TreeNode("Body (System.String)"),
                            new TreeNode("Subject (System.String)"),
                            new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                            new TreeNode("ItemSize (System.String)"),
                            new TreeNode("PostedTime (System.String)") });
                                break;
                            case "messagefolders":
                                TreeNode MessageFolderKn = tvwFolderAttributes.Nodes.Add("Message Folders                ");
                                MessageFolderKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                                MessageFolderKn.Checked = true;
                                MessageFolderKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                            new TreeNode("To (System.String)"),
                            new TreeNode("Cc (System.String)"),
                            new TreeNode("Body (System.String)"),
                            new TreeNode("Subject (System.String)"),
                            new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                            new TreeNode("ItemSize (System.String)"),
                            new TreeNode("PostedTime (System.String)") });
                                break;

                            case "inbox":
                                TreeNode inboxKn = tvwFolderAttributes.Nodes.Add("Inbox                       ");
                                inboxKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                                inboxKn.Checked = true;
                                inboxKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                            new TreeNode("To (System.String)"),
                            new TreeNode("Cc (System.String)"),
                            new TreeNode("Body (System.String)"),
                            new TreeNode("Subject (System.String)"),
                            new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                            new TreeNode("ItemSize (System.String)"),
                            new TreeNode("PostedTime (System.String)") });
                                break;
                            case "drafts":
                                TreeNode draftsKn = tvwFolderAttributes.Nodes.Add("Drafts                    ");
                                draftsKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                                draftsKn.Checked = true;
                                draftsKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                            new TreeNode("To (System.String)"),
                            new TreeNode("Cc (System.String)"),
                            new TreeNode("Body (System.String)"),
                            new TreeNode("Subject (System.String)"),
                            new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                            new TreeNode("ItemSize (System.String)"),
                            new TreeNode("PostedTime (System.String)") });
                                break;

                            case "sentitems":
                                TreeNode sentItemsKn = tvwFolderAttributes.Nodes.Add("Sent Items                      ");
                                sentItemsKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                                sentItemsKn.Checked = true;
                                sentItemsKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                            new TreeNode("To (System.String)"),
                            new TreeNode("Cc (System.String)"),
                            new TreeNode("Body (System.String)"),
                            new TreeNode("Subject (System.String)"),
                            new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                            new TreeNode("ItemSize (System.String)"),
                            new TreeNode("PostedTime (System.String)") });
                                break;

                            case "deleteditems":
                                TreeNode deletedItemsKn = tvwFolderAttributes.Nodes.Add("Deleted Items                     ");
                                deletedItemsKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                                deletedItemsKn.Checked = true;
                                deletedItemsKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                            new TreeNode("To (System.String)"),
                            new TreeNode("Cc (System.String)"),
                            new TreeNode("Body (System.String)"),
                            new TreeNode("Subject (System.String)"),
                            new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                            new TreeNode("ItemSize (System.String)"),
                            new TreeNode("PostedTime (System.String)") });
                                break;

                            case "contacts":
                                TreeNode contactsKn = tvwFolderAttributes.Nodes.Add("Contacts                                ");
                                contactsKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                                contactsKn.Checked = true;
                                contactsKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                            new TreeNode("To (System.String)"),
                            new TreeNode("Body (System.String)"),
                            new TreeNode("Subject (System.String)"),
                            new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                            new TreeNode("ItemSize (System.String)"),
                new TreeNode("Alias (System.String)"),
                new  TreeNode("AssistantName (System.String)"),
                new  TreeNode("Manager (System.String)"),
                new  TreeNode("MiddleName (System.String)"),
                new  TreeNode("Mileage (System.String)"),
                new  TreeNode("NickName (System.String)"),
                new  TreeNode("Notes (System.String)"),
                new  TreeNode("OfficeLocation (System.String)"),
                new  TreeNode("First Name (System.String)"),
                new  TreeNode("Full Name (System.String)"),
                new  TreeNode("Last Name (System.String)"),
                new  TreeNode("Profession (System.String)"),
                new  TreeNode("Surname (System.String)"),
                new  TreeNode("Business Phone (System.String)"),
                new  TreeNode("Home Phone (System.String)"),
                new  TreeNode("Mobile Number (System.String)"),
                new  TreeNode("Fax Number (System.String)"),
                new  TreeNode("Company (System.String)"),
                new  TreeNode("Job Title (System.String)"),
                new  TreeNode("Address (System.String)"),
                new  TreeNode("Email Address (System.String)") });
                                break;
                            case "tasks":
                                TreeNode tasksKn = tvwFolderAttributes.Nodes.Add("Tasks                                       ");
                                tasksKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                                tasksKn.Checked = true;
                                tasksKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                            new TreeNode("To (System.String)"),
                            new TreeNode("Cc (System.String)"),
                            new TreeNode("Body (System.String)"),
                            new TreeNode("Subject (System.String)"),
                            new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                            new TreeNode("ItemSize (System.String)"),
                new TreeNode("ActualWork (System.String)"),
                new TreeNode("BillingInformation (System.String)"),
                new TreeNode("ChangeCount (System.String)"),
                new TreeNode("Companies (System.String)"),
                new TreeNode("CompleteDate (System.String)"),
                new TreeNode("Contacts (System.String)"),
                new TreeNode("DueDate (System.String)"),
                new TreeNode("IsComplete (System.String)"),
                new TreeNode("ReminderMinutesBeforeStart (System.String)"), new  TreeNode("Owner (System.String)"),
                new TreeNode("% Complete (System.String)"),
                new TreeNode("Sensitivity (System.String)"),
                new TreeNode("StartDate (System.String)"),
                new TreeNode("Task Status (System.String)"),
                new TreeNode("StatusDescription (System.String)"),
                new TreeNode( "TotalWork (System.String)") });
                                break;
                            case "calendar":
                                TreeNode calendarKn = tvwFolderAttributes.Nodes.Add("Calendar                                  ");
                                calendarKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                                calendarKn.Checked = true;
                                calendarKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                            new TreeNode("To (System.String)"),
                            new TreeNode("Cc (System.String)"),
                            new TreeNode("Body (System.String)"),
                            new TreeNode("Subject (System.String)"),
                            new TreeNode("DateTimeReceived (System.String)"),
                            new TreeNode("DateTimeSent (System.String)"),
                            new TreeNode("ItemSize (System.String)"),
                new  TreeNode( "AppointmentSequenceNumber (System.String)"),
                new  TreeNode( "AppointmentState (System.String)"),
                new  TreeNode( "AppointmentType (System.String)"),
                new  TreeNode( "Duration (System.String)"),
                new  TreeNode("End Time (System.String)"),
                new  TreeNode( "LegacyFreeBusyStatus (System.String)"),
                new  TreeNode( "Location (System.String)"),
                new  TreeNode( "MeetingRequestWasSent (System.String)"),
                new  TreeNode( "Organizer (System.String)"),
                new  TreeNode( "ReminderDueBy (System.String)"),
                new  TreeNode( "ReminderMinutesBeforeStart (System.String)"), new TreeNode("Start Time (System.String)"),
                new  TreeNode( "All Day Event (System.String)"),
                new  TreeNode( "Recurrence (System.String)"),
                new  TreeNode( "ToRecipients (System.String)"),
                new  TreeNode( "CcRecipients (System.String)"),
                new  TreeNode( "BccRecipients (System.String)")
                });
                                break;
                            case "journal":
                                TreeNode journalKn = tvwFolderAttributes.Nodes.Add("Journal                                     ");
                                journalKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                                journalKn.Checked = true;
                                journalKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                            new TreeNode("To (System.String)"),
                            new TreeNode("Cc (System.String)"),
                            new TreeNode("Body (System.String)"),
                            new TreeNode("Subject (System.String)"),
                            new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                            new TreeNode("ItemSize (System.String)"),
                            new TreeNode("PostedTime (System.String)") });
                                break;
                            case "custom":
                                TreeNode customKn = tvwFolderAttributes.Nodes.Add("Custom Folders                                 ");
                                customKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                                customKn.Checked = true;
                                customKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                            new TreeNode("To (System.String)"),
                            new TreeNode("Cc (System.String)"),
                            new TreeNode("Body (System.String)"),
                            new TreeNode("Subject (System.String)"),
                            new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                            new TreeNode("ItemSize (System.String)"),
                            new TreeNode("PostedTime (System.String)") });
                                break;
                            case "others":
                                TreeNode otherKn = tvwFolderAttributes.Nodes.Add("Other Folders                                 ");
                                otherKn.NodeFont = new Font(this.Font, FontStyle.Bold);
                                otherKn.Checked = true;
                                otherKn.Nodes.AddRange(new TreeNode[] { new TreeNode("From (System.String)"),
                            new TreeNode("To (System.String)"),
                            new TreeNode("Cc (System.String)"),
                            new TreeNode("Body (System.String)"),
                            new TreeNode("Subject (System.String)"),
                            new TreeNode("DateTimeReceived (System.String)"), new TreeNode("DateTimeSent (System.String)"),
                            new TreeNode("ItemSize (System.String)"),
                            new TreeNode("PostedTime (System.String)") });
                                break;
                        }
                    }
                }
                try
                { // Expand the folders
                    tvwFolderAttributes.Nodes[0].Expand();
                    //Chceck the node by default
                    foreach (TreeNode n in tvwFolderAttributes.Nodes)
                    {
                        n.Checked = true;
                    }
                }
                catch { }

                // If the Edit flow is active, then the attributes against each folder attributes is loaded based on the ID of the search
                if (isEditMode)
                {
                    try
                    {

                        GetXmlDetails gxd = new GetXmlDetails();
                        string srchName = treeSelectedNode;
                        txt_ConnectorName.Text = srchName;
                        bannertext(tabControlWizard.SelectedIndex);
                        List<ColumnMapping> lstCM = new List<ColumnMapping>();

                        var getScheduleDetails = new GetScheduleDetails();
                        string attmappingfile = string.Empty;
                        if (nodeIndex == 0)
                        {
                            var settingsFilePath = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                            if (!Directory.Exists(settingsFilePath))
                            {
                                Directory.CreateDirectory(settingsFilePath);
                            }
                            var appDataFile = string.Format(@"{0}\settings.xml", settingsFilePath);
                            if (!System.IO.File.Exists(appDataFile)) // The Edit flow is from an older version that is not supporting Attribute Mapping File
                            {
                                attmappingfile = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", System.Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", srchName, "AttributeMapping");
                            }
                            else
                            {
                                XDocument doc = XDocument.Load(appDataFile);
                                var elements = doc.Descendants("AppdataFolder");
                                foreach (var e in elements)
                                {
                                    XElement appElement = e;
                                    try
                                    {
                                        attmappingfile = string.Format(@"{0}\{1}\{2}\{3}.xml", appElement.Element("Location").Value, "TaskSettings", srchName, "AttributeMapping");
                                    }
                                    catch (Exception ex)
                                    {
                                        DataConnectorLogger.Instance.WriteToLog("ExchangeConnector", "AppDataFolderRead", ex.Message);
                                    }
                                }
                            }
                        }
                        else
                        {
                            var settingsFilePath = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                            if (!Directory.Exists(settingsFilePath))
                            {
                                Directory.CreateDirectory(settingsFilePath);
                            }
                            var appDataFile = string.Format(@"{0}\settings.xml", settingsFilePath);
                            if (!System.IO.File.Exists(appDataFile)) // The Edit flow is from an older version that is not supporting Attribute Mapping File
                            {
                                attmappingfile = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", System.Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", srchName, "AttributeMapping");
                            }
                            else
                            {
                                XDocument doc = XDocument.Load(appDataFile);
                                var elements = doc.Descendants("AppdataFolder");
                                foreach (var e in elements)
                                {
                                    XElement appElement = e;
                                    try
                                    {
                                        attmappingfile = string.Format(@"{0}\{1}\{2}\{3}.xml", appElement.Element("Location").Value, "RunnowTasks", srchName, "AttributeMapping");
                                    }
                                    catch (Exception ex)
                                    {
                                        DataConnectorLogger.Instance.WriteToLog("ExchangeConnector", "AppDataFolderRead", ex.Message);
                                    }
                                }
                            }
                        }


                        // File with settings does not exists (Similar to Schedule), the Edit flow has to use the base file
                        if (System.IO.File.Exists(attmappingfile))
                        {


                            XDocument docRep = XDocument.Load(attmappingfile);
                            var sampleRep = docRep.Descendants("Join");
                            List<ItemAttributeMapping> IAMs = new List<ItemAttributeMapping>();
                            foreach (var t in sampleRep)
                            {
                                try
                                {
                                    ItemAttributeMapping iam = new ItemAttributeMapping();
                                    iam.folderName = t.Element("folderName").Value;
                                    iam.folderColumnName = t.Element("folderColumnName").Value;
                                    IAMs.Add(iam);
                                }
                                catch (Exception ex)
                                {
                                    DataConnectorLogger.Instance.WriteToLog("exchangeconnector", "loadfolderattributes_load", ex.Message);
                                }
                            }
                            foreach (var folderItemAttribute in IAMs)
                            {
                                try
                                {
                                    // Find the node corresponding to the folder and get the list of all its Children
                                    // Iterate through all the childrennodes and the corresponding attribute has checked set to true
                                    IEnumerable<TreeNode> tn = tvwFolderAttributes.Nodes.Cast<TreeNode>().Where(p => p.Text.Contains(folderItemAttribute.folderName));
                                    if (tn.ToList().Count > 0)
                                    {
                                        IEnumerable<TreeNode> childTN = tn.ToList<TreeNode>()[0].Nodes.Cast<TreeNode>().Where(g => g.Text == folderItemAttribute.folderColumnName);
                                        if (childTN.ToList().Count > 0)
                                        {
                                            childTN.ToList<TreeNode>()[0].Checked = true;
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    DataConnectorLogger.Instance.WriteToLog("exchangeconnector", "loadfolderattributes_editswitch", ex.Message);
                                }
                            }

                        }
                    }
                    catch (Exception ex)
                    {
                        DataConnectorLogger.Instance.WriteToLog("ExchangeCOnnector", "LoadFolderAttributes", ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                DataConnectorLogger.Instance.WriteToLog("ExchangeCOnnector", "LoadFolderAttributes", ex.Message);
            }
        }
        #endregion
    }
}
