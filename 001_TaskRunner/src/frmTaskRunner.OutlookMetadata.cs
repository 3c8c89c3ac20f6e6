using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Data.OleDb;
using System.Net;
using WUGN = System.Windows.Forms;
using Microsoft.Exchange.WebServices.Data;
using Microsoft.Office.Interop.Outlook;
using Folder = Microsoft.Office.Interop.Outlook.Folder;
using Microsoft.SharePoint.Client;
using ExternalConnector;
using ExchangeMailExtractor;
using System.Xml.Linq;

namespace TaskRunner
{
    public partial class frmTaskRunner : System.Windows.Forms.Form

    {


        #region Global Variables
        static List<Item> olItemColl = new List<Item>();
        static List<Folder> olFldrColl = new List<Folder>();
        static CookieCollection collectionCookies = null;
        static string strConnectionString = string.Empty;
        public static bool itemDeleted = false;
        public static int totalRecords = 0;
        public static int RecordsTobeAdded = 0;
        public static int AddedRecords = 0;
        public static int SkippedRecords = 0;
        public static int RecordstobeModified = 0;
        public static int ModifiedRecords = 0;
        public static int RecordstobeDeleted = 0;
        public static int DeletedRecords = 0;
        public static int RecordstobeOverwritten = 0;
        public static int OverWrittenRecords = 0;
        public static int FoldersProcessed = 0;
        #endregion

        #region Exchange Server Task Runner Methods


        private object GetExchangeMetadata(object olItem, string columnName)
        {
            object columnValue = string.Empty;
            try
            {
                PropertySet properties = new PropertySet(BasePropertySet.FirstClassProperties);
                properties.RequestedBodyType = BodyType.Text;
                switch (columnName)
                {
                    case "From":
                        columnValue = ((MailItem)olItem).SenderEmailAddress;
                        break;

                    case "To":
                        string tempValue = string.Empty;
                        foreach (Recipient oRecipient in ((MailItem)olItem).Recipients)
                        {
                            tempValue = string.Format("{0}; {1}", tempValue, oRecipient.Address);

                            tempValue = tempValue.TrimStart(';').TrimEnd(';');

                            columnValue = tempValue;
                        }

                        break;

                    case "Cc":
                        columnValue = ((MailItem)olItem).CC;
                        break;

                    case "Body":
                        columnValue = ((MailItem)olItem).Body;
                        break;

                    case "Subject":
                        columnValue = ((MailItem)olItem).Subject;
                        break;

                    case "DateTimeReceived":
                        columnValue = ((MailItem)olItem).ReceivedTime;
                        break;

                    case "DateTimeSent":
                        columnValue = ((MailItem)olItem).SentOn;
                        break;

                    case "ItemSize":
                        columnValue = ((MailItem)olItem).Size;
                        break;




                    #region AppointmentItem

                    case "Duration":
                        if (olItem is AppointmentItem)
                        {
                            AppointmentItem olAppointItem = olItem as AppointmentItem;
                            columnValue = olAppointItem.Duration;
                        }

                        break;

                    case "End Time":
                        if (olItem is AppointmentItem)
                        {
                            AppointmentItem olAppointItem = olItem as AppointmentItem;
                            columnValue = olAppointItem.End;
                        }

                        break;

                    case "Location":
                        if (olItem is AppointmentItem)
                        {
                            AppointmentItem olAppointItem = olItem as AppointmentItem;
                            columnValue = olAppointItem.Location;
                        }

                        break;

                    case "All Day Event":
                        if (olItem is AppointmentItem)
                        {
                            AppointmentItem olAppointItem = olItem as AppointmentItem;
                            columnValue = olAppointItem.AllDayEvent;
                        }

                        break;

                    case "Organizer":
                        if (olItem is AppointmentItem)
                        {
                            AppointmentItem olAppointItem = olItem as AppointmentItem;
                            columnValue = olAppointItem.Organizer;
                        }

                        break;

                    case "ReminderMinutesBeforeStart":
                        if (olItem is AppointmentItem)
                        {
                            AppointmentItem olAppointItem = olItem as AppointmentItem;
                            columnValue = olAppointItem.ReminderMinutesBeforeStart;
                        }

                        break;

                    case "Start Time":
                        if (olItem is AppointmentItem)
                        {
                            AppointmentItem olAppointItem = olItem as AppointmentItem;
                            columnValue = olAppointItem.Start;
                        }

                        break;

                    case "ToRecipients":
                        if (olItem is AppointmentItem)
                        {
                            AppointmentItem olAppointItem = olItem as AppointmentItem;
                            string tempValue2 = string.Empty;
                            foreach (Recipient oRecipient in olAppointItem.Recipients)
                            {
                                tempValue2 = string.Format("{0}; {1}", tempValue2, oRecipient.Address);
                                tempValue2 = tempValue2.TrimStart(';').TrimEnd(';');

                                columnValue = tempValue2;
                            }
                        }

                        break;
                    #endregion

                    #region  ContactItem
                    case "Alias":
                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.NetMeetingAlias;
                        }

                        break;

                    case "AssistantName":
                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.AssistantName;
                        }

                        break;

                    case "Manager":
                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.ManagerName;
                        }

                        break;

                    case "MiddleName":
                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.MiddleName;
                        }

                        break;

                    case "Mileage":
                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.Mileage;
                        }

                        break;

                    case "NickName":
                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.NickName;
                        }

                        break;

                    case "Business Phone":
                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.BusinessTelephoneNumber;
                        }

                        break;

                    case "Home Phone":
                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.HomeTelephoneNumber;
                        }

                        break;

                    case "Mobile Number":
                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.MobileTelephoneNumber;
                        }

                        break;

                    case "Fax Number":
                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.BusinessFaxNumber;
                        }

                        break;

                    case "Address":
                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.BusinessAddress;
                        }

                        break;

                    case "Email Address":

                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.Email1Address;
                        }

                        break;

                    case "Company":
                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.CompanyName;
                        }

                        break;

                    case "OfficeLocation":

                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.OfficeLocation;
                        }

                        break;

                    case "First Name":

                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.FirstName;
                        }

                        break;

                    case "Job Title":

                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.JobTitle;
                        }

                        break;

                    case "Full Name":
                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.FullName;
                        }

                        break;

                    case "Last Name":

                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.LastName;
                        }

                        break;

                    case "Profession":

                        if (olItem is ContactItem)
                        {
                            ContactItem olAppointItem = olItem as ContactItem;
                            columnValue = olAppointItem.Profession;
                        }

                        break;
                    #endregion

                    #region TaskItem

                    case "ActualWork":
                        if (olItem is TaskItem)
                        {
                            TaskItem olAppointItem = olItem as TaskItem;
                            columnValue = olAppointItem.ActualWork;
                        }

                        break;

                    case "BillingInformation":
                        if (olItem is TaskItem)
                        {
                            TaskItem olAppointItem = olItem as TaskItem;
                            columnValue = olAppointItem.BillingInformation;
                        }

                        break;

                    case "Companies":
                        if (olItem is TaskItem)
                        {
                            TaskItem olAppointItem = olItem as TaskItem;
                            columnValue = olAppointItem.Companies;
                        }

                        break;

                    case "CompleteDate":
                        if (olItem is TaskItem)
                        {
                            TaskItem olAppointItem = olItem as TaskItem;
                            columnValue = olAppointItem.DateCompleted;
                        }

                        break;

                    case "Contacts":
                        if (olItem is TaskItem)
                        {
                            TaskItem olAppointItem = olItem as TaskItem;
                            columnValue = olAppointItem.ContactNames;
                        }

                        break;

                    case "DueDate":
                        if (olItem is TaskItem)
                        {
                            TaskItem olAppointItem = olItem as TaskItem;
                            columnValue = olAppointItem.DueDate;
                        }

                        break;

                    case "IsComplete":
                        if (olItem is TaskItem)
                        {
                            TaskItem olAppointItem = olItem as TaskItem;
                            columnValue = olAppointItem.Complete;
                        }

                        break;

                    case "Owner":
                        if (olItem is TaskItem)
                        {
                            TaskItem olAppointItem = olItem as TaskItem;
                            columnValue = olAppointItem.Owner;
                        }

                        break;

                    case "% Complete":
                        if (olItem is TaskItem)
                        {
                            TaskItem olAppointItem = olItem as TaskItem;
                            columnValue = olAppointItem.PercentComplete;
                        }

                        break;

                    case "Sensitivity":
                        if (olItem is TaskItem)
                        {
                            TaskItem olAppointItem = olItem as TaskItem;
                            columnValue = olAppointItem.Sensitivity;
                        }

                        break;

                    case "StartDate":
                        if (olItem is TaskItem)
                        {
                            TaskItem olAppointItem = olItem as TaskItem;
                            columnValue = olAppointItem.StartDate;
                        }

                        break;

                    case "Task Status":
                        if (olItem is TaskItem)
                        {
                            TaskItem olAppointItem = olItem as TaskItem;
                            switch (olAppointItem.Status)
                            {
                                case OlTaskStatus.olTaskNotStarted:
                                    columnValue = "Not Started";
                                    break;

                                case OlTaskStatus.olTaskComplete:
                                    columnValue = "Completed";
                                    break;

                                case OlTaskStatus.olTaskDeferred:
                                    columnValue = "Deferred";
                                    break;
                                case OlTaskStatus.olTaskInProgress:
                                    columnValue = "In Progress";
                                    break;

                                case OlTaskStatus.olTaskWaiting:
                                    columnValue = "Waiting on someone else";
                                    break;

                                default:
                                    columnValue = "Not Started";
                                    break;
                            }
                        }

                        break;

                    case "TotalWork":
                        if (olItem is TaskItem)
                        {
                            TaskItem olAppointItem = olItem as TaskItem;
                            columnValue = olAppointItem.TotalWork;
                        }

                        break;


                    #endregion

                    default:
                        columnValue = ((MailItem)olItem).Subject;
                        break;
                }

            }
            catch (System.Exception ex)
            {
                ErrorLogger.ErrorLogPath = string.Format("{0}\\ErrorLog", logFolder);
                ErrorLogger.WriteToLog("GetExchangeMetadata", columnName, ex.Message);
            }

            if (columnValue == null)
            {
                columnValue = string.Empty;
            }

            return columnValue;
        }


        #endregion

        #region Sharepoint 2013 OOB Sync And Publish Methods

        

        private void SetProgrssBarToDefaultValues()
        {
            this.progressBar1.Style = ProgressBarStyle.Blocks;
        }

        private void webRequest13_BeginGetRequestStreamEx(object objsender, WebRequestEventArgs obje)
        {
            obje.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
            obje.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;


            foreach (System.Net.Cookie c in srcCollection)
            {
                obje.WebRequestExecutor.WebRequest.CookieContainer.Add(c);
            }
        }

        private static void webRequestEventHandler13_BeginGetRequestStreamEx(object objsender, WebRequestEventArgs obje)
        {
            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
        }

        private void webRequestEventHandler15_BeginGetRequestStreamEx(object senderWebRequest, WebRequestEventArgs eWebRequest)
        {
            eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
            eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
            foreach (System.Net.Cookie c in coll)
            {
                eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(c);
            }
        }

        private static void webRequestEventHandler16_BeginGetRequestStreamEx(object objsender, WebRequestEventArgs obje)
        {
            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
        }



        #endregion

        #region Sharepoint 2013 Changeset Sync And Publish Methods


        #endregion





        #region SharePoint 2010 OOB Sync And Publish Methods

        private void SetProgressBarToNormalStatus()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void UpdateProgressBar()
        {
            progressBar1.MarqueeAnimationSpeed = 30;
        }

        private void UpdateLabelSync()
        {
            lblStatus.Text = "Synchronizing...";
        }

        private void SetProgressBarToNormalStatus2010()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void UpdateProgressBar2010()
        {
            progressBar1.MarqueeAnimationSpeed = 30;
        }

        private void UpdateLabelPublish()
        {
            lblStatus.Text = "Publishing...";
        }

        private void SetProgressBarToNormalStatus2010Export()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void UpdateProgressBar2010Export()
        {
            progressBar1.MarqueeAnimationSpeed = 30;
        }

        private void UpdateLabelExport()
        {
            lblStatus.Text = "Exporting...";
        }

        private void SetProgressBarToNormalStatusFolderFetch()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void UpdateProgressBarFolderFetch()
        {
            progressBar1.MarqueeAnimationSpeed = 30;
        }

        private void UpdateLabelFolderFetch()
        {
            lblStatus.Text = "Fetching Folder and Item collection...";
        }

        private void UpdateFolderCountLabel()
        {
            lblFolderCount.Text = folderList.Count.ToString();
        }

        private void UpdateItemCountLabel()
        {
            lblFolderCount.Text = itemList.Count.ToString();
        }

        private void SetProgressBarToDefaultAfterFetch()
        {
            progressBar1.Style = ProgressBarStyle.Blocks;
        }

        private void clientContext2010_ExecutingWebRequestExport(object senderWebRequest, WebRequestEventArgs eWebRequest)
        {
            eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
            eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
            foreach (Cookie c in coll)
            {
                eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(c);
            }
        }

        private static void webRequestEventHandler4_game_Export(object objsender, WebRequestEventArgs obje)
        {
            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
        }


        #endregion

        #region Sharepoint 2010 Changeset Sync And Publish Methods




        #endregion

        #region Sharepoint 2013 Sharepoint Sync And Publish Methods



        private void SetProgressBarToStatus2010Sync()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void UpdateProgressBar2010Sync()
        {
            progressBar1.MarqueeAnimationSpeed = 30;
        }

        private void UpdateLabelSync2010Sync()
        {
            lblStatus.Text = "Synchronizing...";
        }

        private void SetProgressBarToNormalStatus2010Publish()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void UpdateProgressBar2010Publish()
        {
            progressBar1.MarqueeAnimationSpeed = 30;
        }

        private void UpdateLabelSync2010Publish()
        {
            lblStatus.Text = "Publishing...";
        }

        private void SetProgressBarToNormalStatus2010Export15()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void UpdateProgressBar2010Export15()
        {
            progressBar1.MarqueeAnimationSpeed = 30;
        }

        private void UpdateLabelExport15()
        {
            lblStatus.Text = "Exporting...";
        }

        private void clientContext15_ExecutingWebRequestPublish(object senderWebRequest, WebRequestEventArgs eWebRequest)
        {
            eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
            eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
            foreach (Cookie c in coll)
            {
                eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(c);
            }
        }

        private static void webRequestEventHandler16_Publish(object objsender, WebRequestEventArgs obje)
        {
            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
        }

        private void clientContext15_ExecutingWebRequestChangeset2010(object senderWebRequest, WebRequestEventArgs eWebRequest)
        {
            eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
            eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
            foreach (Cookie c in coll)
            {
                eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(c);
            }
        }

        private static void webRequestEventHandler16_AddHeader2010(object objsender, WebRequestEventArgs obje)
        {
            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
        }

        #endregion





        private void FinishCopyCancel()
        {
            lblStatus.Text = "Copy terminated.";
        }

        private void FinishCopyError()
        {
            lblStatus.Text = "Error while performing background operation.";
        }

        private void FinishCopy()
        {
            lblStatus.Text = "Copy Complete...";
        }

        private void BtnDone_Click()
        {
            this.Close();
        }

        private void FinishSharepointSync()
        {
            lblStatus.Text = "Connection terminated. Finishing Process.. Please Wait..";
        }

        private void FinishSharepointSync2()
        {
            this.Close();
        }

        private void SetProgressBarToNormalStatusFetch()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void UpdateProgressBarFetch()
        {
            progressBar1.MarqueeAnimationSpeed = 30;
        }

        private void UpdateLabel()
        {
            lblStatus.Text = "Fetching records...";
        }

        private void Client_ExecutingWebRequest13(object srcsender, WebRequestEventArgs eSrc)
        {
            eSrc.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
            eSrc.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
            foreach (Cookie c in coll)
            {
                eSrc.WebRequestExecutor.WebRequest.CookieContainer.Add(c);
            }
        }

        private static void webRequestEventHandler_XYZ_Sync(object objsender, WebRequestEventArgs obje)
        {
            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
        }

        private static bool GetLookupMapping(ColumnMapping mappingColumn)
        {
            return mappingColumn.refColumn.ToLower() == "true";
        }

        private void SetProgressBarToDefaultLookup()
        {
            progressBar1.Style = ProgressBarStyle.Blocks;
        }

        private static bool GetLookupMapping1(ColumnMapping mappingColumn)
        {
            return mappingColumn.refColumn.ToLower() == "true";
        }

        private static string GetLookupSpType(ColumnMapping mapping)
        {
            return mapping.dbfldtype;
        }

        private static bool GetLookupMapping2(ColumnMapping mappingColumn)
        {
            return mappingColumn.refColumn.ToLower() == "true";
        }

        private static string GetLookupSpType1(ColumnMapping mapping)
        {
            return mapping.dbfldtype;
        }

        private void clientContext13_ExecutingWebRequest(object senderWebRequest, WebRequestEventArgs eWebRequest)
        {
            eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
            eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
            foreach (Cookie c in coll)
            {
                eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(c);
            }
        }

        private static void webRequestEventHandler14_ExecutingWebRequest13(object objsender, WebRequestEventArgs obje)
        {
            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
        }

        private void SetProgressBarToNormalStatus13()
        {
            progressBar1.Style = ProgressBarStyle.Blocks;
        }

        private void SetProgressBarToNormalStatus13_Export()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void UpdateProgressBar13_Export()
        {
            progressBar1.MarqueeAnimationSpeed = 30;
        }

        private void UpdateLabel13_Export()
        {
            lblStatus.Text = "Exporting...";
        }

        private static XAttribute GetAttribute(XElement t)
        {
            return t.Attribute("a9");
        }

        private void ProgressBarSetToNormal13()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void ProgressBarUpdate13()
        {
            progressBar1.MarqueeAnimationSpeed = 30;
        }

        private void UpdateLabel13()
        {
            lblStatus.Text = "Fetching Folder and Item collection...";
        }

        private void clientContext13_ExecutingWebRequestExport(object senderWebRequest, WebRequestEventArgs eWebRequest)
        {
            eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
            eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
            foreach (Cookie c in coll)
            {
                eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(c);
            }
        }

        private static void webRequestEventHandler14_ExecutingWebRequestExport13(object objsender, WebRequestEventArgs obje)
        {
            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
        }

        private void SetProgressBarToNormalStatus13Export()
        {
            progressBar1.Style = ProgressBarStyle.Blocks;
        }
    }
}
