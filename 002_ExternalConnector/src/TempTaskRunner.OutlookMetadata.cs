using System;
using System.Management;
using Microsoft.Exchange.WebServices.Data;
using System.Security.Cryptography.X509Certificates;
using Microsoft.Office.Interop.Outlook;

namespace ExternalConnector
{
    public partial class TempTaskRunner
    {
        private object GetExchangeMetadata(object email, string metadataname)
        {
            object objmetadata = string.Empty;

            try
            {
               PropertySet exoFolderPropertySet = new PropertySet(BasePropertySet.FirstClassProperties);
               exoFolderPropertySet.RequestedBodyType = BodyType.Text;

                //  ## OFFICE OUTLOOK ## 

                if (metadataname == "From")
                {
                    objmetadata = ((MailItem)email).SenderEmailAddress;  // Email address of sender
                }
                else if (metadataname == "To")
                {
                    string Email = string.Empty;
                    foreach (Microsoft.Office.Interop.Outlook.Recipient recipient in ((MailItem)email).Recipients)
                    {
                        Email = string.Format("{0}; {1}", Email, recipient.Address);
                        Email = Email.TrimStart(';').TrimEnd(';');
                        objmetadata = Email;
                    }
                }
                else if (metadataname == "Cc")
                {
                    objmetadata = ((MailItem)email).CC;    // holds all the email addresses of the recipients specified in the CC field
                }
                else if (metadataname == "Body")
                {
                    objmetadata = ((MailItem)email).Body; // body of the message
                }
                else if (metadataname == "Subject")
                {
                    objmetadata = ((MailItem)email).Subject; // string that represents the subject of the email address
                }
                else if (metadataname == "DateTimeReceived")
                {
                    objmetadata = ((MailItem)email).ReceivedTime;
                }
                else if (metadataname == "DateTimeSent")
                {
                    objmetadata = ((MailItem)email).SentOn;
                }
                else if (metadataname == "ItemSize")
                {
                    objmetadata = ((MailItem)email).Size; // item size
                }
                else if (metadataname == "Duration")
                {
                    if (email is AppointmentItem)
                    {
                        AppointmentItem appitem = email as AppointmentItem;
                        objmetadata = appitem.Duration;
                    }
                }
                else if (metadataname == "End Time")
                {
                    if (email is AppointmentItem)
                    {
                        AppointmentItem appitem = email as AppointmentItem;
                        objmetadata = appitem.End;
                    }
                }
                else if (metadataname == "Location")
                {
                    if (email is AppointmentItem)
                    {
                        AppointmentItem appitem = email as AppointmentItem;
                        objmetadata = appitem.Location;
                    }
                }
                else if (metadataname == "All Day Event")
                {
                    if (email is AppointmentItem)
                    {
                        AppointmentItem appitem = email as AppointmentItem;
                        objmetadata = appitem.AllDayEvent;
                    }
                }
                else if (metadataname == "Organizer")
                {
                    if (email is AppointmentItem)
                    {
                        AppointmentItem appitem = email as AppointmentItem;
                        objmetadata = appitem.Organizer;
                    }
                }
                else if (metadataname == "ReminderMinutesBeforeStart")
                {
                    if (email is AppointmentItem)
                    {
                        AppointmentItem appitem = email as AppointmentItem;
                        objmetadata = appitem.ReminderMinutesBeforeStart;
                    }
                }
                else if (metadataname == "Start Time")
                {
                    if (email is AppointmentItem)
                    {
                        AppointmentItem appitem = email as AppointmentItem;
                        objmetadata = appitem.Start;
                    }
                }
                else if (metadataname == "ToRecipients")
                {
                    if (email is AppointmentItem)
                    {
                        AppointmentItem appitem = email as AppointmentItem;
                        string Email = string.Empty;
                        foreach (Microsoft.Office.Interop.Outlook.Recipient recipient in appitem.Recipients)
                        {
                            Email = string.Format("{0}; {1}", Email, recipient.Address);
                            Email = Email.TrimStart(';').TrimEnd(';');
                            objmetadata = Email;
                        }
                    }
                }
                else if (metadataname == "Alias")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.NetMeetingAlias;
                    }
                }
                else if (metadataname == "AssistantName")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.AssistantName;
                    }
                }
                else if (metadataname == "Manager")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.ManagerName;
                    }
                }
                else if (metadataname == "MiddleName")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.MiddleName;
                    }
                }
                else if (metadataname == "Mileage")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.Mileage;
                    }
                }
                else if (metadataname == "NickName")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.NickName;
                    }
                }
                else if (metadataname == "Business Phone")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.BusinessTelephoneNumber;
                    }
                }
                else if (metadataname == "Home Phone")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.HomeTelephoneNumber;
                    }
                }
                else if (metadataname == "Mobile Number")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.MobileTelephoneNumber;
                    }
                }
                else if (metadataname == "Fax Number")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.BusinessFaxNumber;
                    }
                }
                else if (metadataname == "Address")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.BusinessAddress;
                    }
                }
                else if (metadataname == "Email Address")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.Email1Address;
                    }
                }
                else if (metadataname == "Company")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.CompanyName;
                    }
                }
                else if (metadataname == "OfficeLocation")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.OfficeLocation;
                    }
                }
                else if (metadataname == "First Name")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.FirstName;
                    }
                }
                else if (metadataname == "Job Title")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.JobTitle;
                    }
                }
                else if (metadataname == "Full Name")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.FullName;
                    }
                }
                else if (metadataname == "Last Name")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.LastName;
                    }
                }
                else if (metadataname == "Profession")
                {
                    if (email is Microsoft.Office.Interop.Outlook.ContactItem)
                    {
                        // Owner: Contacts from Outlook
                        ContactItem citem = email as ContactItem;
                        objmetadata = citem.Profession;
                    }
                }
                else if (metadataname == "ActualWork")
                {
                    if (email is Microsoft.Office.Interop.Outlook.TaskItem)
                    {
                        // Owner: Tasks from Outlook
                        TaskItem taskitem = email as TaskItem;
                        objmetadata = taskitem.ActualWork;
                    }
                }
                else if (metadataname == "BillingInformation")
                {
                    if (email is Microsoft.Office.Interop.Outlook.TaskItem)
                    {
                        // Owner: Tasks from Outlook
                        TaskItem taskitem = email as TaskItem;
                        objmetadata = taskitem.BillingInformation;
                    }
                }
                else if (metadataname == "Companies")
                {
                    if (email is Microsoft.Office.Interop.Outlook.TaskItem)
                    {
                        // Owner: Tasks from Outlook
                        TaskItem taskitem = email as TaskItem;
                        objmetadata = taskitem.Companies; ;
                    }
                }
                else if (metadataname == "CompleteDate")
                {
                    if (email is Microsoft.Office.Interop.Outlook.TaskItem)
                    {
                        // Owner: Tasks from Outlook
                        TaskItem taskitem = email as TaskItem;
                        objmetadata = taskitem.DateCompleted;
                    }
                }
                else if (metadataname == "Contacts")
                {
                    if (email is Microsoft.Office.Interop.Outlook.TaskItem)
                    {
                        // Owner: Tasks from Outlook
                        TaskItem taskitem = email as TaskItem;
                        objmetadata = taskitem.ContactNames;
                    }
                }
                else if (metadataname == "DueDate")
                {
                    if (email is Microsoft.Office.Interop.Outlook.TaskItem)
                    {
                        // Owner: Tasks from Outlook
                        TaskItem taskitem = email as TaskItem;
                        objmetadata = taskitem.DueDate;
                    }
                }
                else if (metadataname == "IsComplete")
                {
                    if (email is Microsoft.Office.Interop.Outlook.TaskItem)
                    {
                        // Owner: Tasks from Outlook
                        TaskItem taskitem = email as TaskItem;
                        objmetadata = taskitem.Complete;
                    }
                }
                else if (metadataname == "Owner")
                {
                    if (email is Microsoft.Office.Interop.Outlook.TaskItem)
                    {
                        // Owner: Tasks from Outlook
                        TaskItem taskitem = email as TaskItem;
                        objmetadata = taskitem.Owner;
                    }
                }
                else if (metadataname == "% Complete")
                {
                    if (email is Microsoft.Office.Interop.Outlook.TaskItem)
                    {
                        // Owner: Tasks from Outlook
                        TaskItem taskitem = email as TaskItem;
                        objmetadata = taskitem.PercentComplete;
                    }
                }
                else if (metadataname == "Sensitivity")
                {
                    if (email is Microsoft.Office.Interop.Outlook.TaskItem)
                    {
                        // Owner: Tasks from Outlook
                        TaskItem taskitem = email as TaskItem;
                        objmetadata = taskitem.Sensitivity;
                    }
                }
                else if (metadataname == "StartDate")
                {
                    if (email is Microsoft.Office.Interop.Outlook.TaskItem)
                    {
                        // Owner: Tasks from Outlook
                        TaskItem taskitem = email as TaskItem;
                        objmetadata = taskitem.StartDate;
                    }
                }
                else if (metadataname == "Task Status")
                {
                    if (email is Microsoft.Office.Interop.Outlook.TaskItem)
                    {
                        // Owner: Tasks from Outlook
                        TaskItem taskitem = email as TaskItem;
                        switch (taskitem.Status)
                        {
                            case OlTaskStatus.olTaskNotStarted:
                                objmetadata = "Not Started";
                                break;

                            case OlTaskStatus.olTaskInProgress:
                                objmetadata = "In Progress";
                                break;

                            case OlTaskStatus.olTaskComplete:
                                objmetadata = "Completed";
                                break;

                            case OlTaskStatus.olTaskWaiting:
                                objmetadata = "Waiting on someone else";
                                break;

                            case OlTaskStatus.olTaskDeferred:
                                objmetadata = "Deferred";
                                break;

                            default:
                                objmetadata = "Not Started";
                                break;
                        }
                    }
                }
                else if (metadataname == "TotalWork")
                {
                    if (email is Microsoft.Office.Interop.Outlook.TaskItem)
                    {
                        // Owner: Tasks from Outlook
                        TaskItem taskitem = email as TaskItem;
                        objmetadata = taskitem.TotalWork;
                    }
                }
                else
                    objmetadata = ((MailItem)email).Subject;
            }

            catch (System.Exception ex)
            {
                ErrHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                ErrHandler.WriteToLog("GetExchangeMetadata", metadataname, ex.Message);
            }
            if (objmetadata == null)
            {
                objmetadata = string.Empty;
            }
            return objmetadata;
        }
    }
}
