#region Namespaces
using System;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Windows.Forms;
using System.Data.OleDb;
using Microsoft.Exchange.WebServices.Data;
#endregion
using ExternalConnector;
namespace ExternalConnector
{
    public partial class TempTaskRunner : Form
    {
        private object GetExchangeMetadata(Item item, string colName, ExchangeService service)
        {
            object val = string.Empty;
            object val1 = null;
            
            PropertySet propSet;
            ExtendedPropertyDefinition bodyhtml;
            try
            {
                propSet = new PropertySet(BasePropertySet.FirstClassProperties);
                propSet.RequestedBodyType = BodyType.Text;
                switch (colName)
                {
                    case "From":
                        ExtendedPropertyDefinition senderFromEmails;
                        senderFromEmails = new ExtendedPropertyDefinition(3098, MapiPropertyType.String);

                        propSet.Add(senderFromEmails);

                        item.Load(propSet);

                        if (item.TryGetProperty(senderFromEmails, out val1) && val1 != null)
                            val = val1.ToString();
                        break;
                    case "To":
                        val = item.DisplayTo;
                        break;
                    case "Cc":
                        val = item.DisplayCc;
                        break;
                    case "Body":
                        bodyhtml = new ExtendedPropertyDefinition(4096, MapiPropertyType.String);

                        propSet.Add(bodyhtml);
                        item.Load(propSet);
                        val = item.Body.Text;
                    break;
                    case "Subject":
                        val = item.Subject;
                        break;
                    case "DateTimeReceived":
                        val = item.DateTimeReceived;
                        break;
                    case "DateTimeSent":
                        val = item.DateTimeSent;
                        break;
                    case "ItemSize":
                        val = item.Size;
                        break;
                    case "PostedTime":
                        if (item is Microsoft.Exchange.WebServices.Data.PostItem)
                        {
                            Microsoft.Exchange.WebServices.Data.PostItem posts ;
                            posts = Microsoft.Exchange.WebServices.Data.PostItem.Bind(service, item.Id);
                            val = posts.PostedTime;
                        }
                        break;
                    case "AppointmentSequenceNumber":
                        if (item is Microsoft.Exchange.WebServices.Data.Appointment)
                        {
                            Microsoft.Exchange.WebServices.Data.Appointment section;
                            section = Microsoft.Exchange.WebServices.Data.Appointment.Bind(service, item.Id);
                            val = section.AppointmentSequenceNumber;
                            
                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingRequest)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingRequest meetings ;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingRequest.Bind(service, item.Id);
                            val = meetings.AppointmentSequenceNumber;      
                        }
                        break;
                    case "AppointmentState":
                        if (item is Microsoft.Exchange.WebServices.Data.Appointment)
                        {
                            Microsoft.Exchange.WebServices.Data.Appointment section ;
                            section = Microsoft.Exchange.WebServices.Data.Appointment.Bind(service, item.Id);
                            val = section.AppointmentState;
                            
                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingRequest)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingRequest meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingRequest.Bind(service, item.Id);
                            val = meetings.AppointmentState;
                        }
                        break;
                    case "AppointmentType":
                        if (item is Microsoft.Exchange.WebServices.Data.Appointment)
                        {
                            Microsoft.Exchange.WebServices.Data.Appointment section;
                            section = Microsoft.Exchange.WebServices.Data.Appointment.Bind(service, item.Id);
                            val = section.AppointmentType;

                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingRequest)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingRequest meetings ;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingRequest.Bind(service, item.Id);
                            val = meetings.AppointmentType;
                        }
                        break;
                    case "Duration":
                        if (item is Microsoft.Exchange.WebServices.Data.Appointment)
                        {
                            Microsoft.Exchange.WebServices.Data.Appointment section;
                            section = Microsoft.Exchange.WebServices.Data.Appointment.Bind(service, item.Id);
                            val = section.Duration;

                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingRequest)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingRequest meetings ;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingRequest.Bind(service, item.Id);
                            val = meetings.Duration;
                        }
                        break;
                    case "End Time":
                        if (item is Microsoft.Exchange.WebServices.Data.Appointment)
                        {
                            Microsoft.Exchange.WebServices.Data.Appointment section ;
                            section = Microsoft.Exchange.WebServices.Data.Appointment.Bind(service, item.Id);
                            val = section.End;
                            
                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingRequest)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingRequest meetings ;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingRequest.Bind(service, item.Id);
                            val = meetings.End;
                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingResponse)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingResponse meetings ;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingResponse.Bind(service, item.Id);
                            val = meetings.End;
                        }
                        break;
                    case "LegacyFreeBusyStatus":
                        if (item is Microsoft.Exchange.WebServices.Data.Appointment)
                        {
                            Microsoft.Exchange.WebServices.Data.Appointment section;
                            section = Microsoft.Exchange.WebServices.Data.Appointment.Bind(service, item.Id);
                            val = section.LegacyFreeBusyStatus;
                            
                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingRequest)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingRequest meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingRequest.Bind(service, item.Id);
                            val = meetings.LegacyFreeBusyStatus;
                        }
                        break;
                    case "Location":
                        if (item is Microsoft.Exchange.WebServices.Data.Appointment)
                        {
                            Microsoft.Exchange.WebServices.Data.Appointment section;
                            section = Microsoft.Exchange.WebServices.Data.Appointment.Bind(service, item.Id);
                            val = section.Location;

                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingRequest)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingRequest meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingRequest.Bind(service, item.Id);
                            val = meetings.Location;
                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingResponse)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingResponse meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingResponse.Bind(service, item.Id);
                            val = meetings.Location;
                        }
                        break;
                    case "All Day Event":
                        if (item is Microsoft.Exchange.WebServices.Data.Appointment)
                        {
                            Microsoft.Exchange.WebServices.Data.Appointment section;
                            section = Microsoft.Exchange.WebServices.Data.Appointment.Bind(service, item.Id);
                            val = section.IsAllDayEvent;
                            
                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingRequest)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingRequest meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingRequest.Bind(service, item.Id);
                            val = meetings.IsAllDayEvent;
                        }
                        break;
                    case "Recurrence":
                        if (item is Microsoft.Exchange.WebServices.Data.Appointment)
                        {
                            Microsoft.Exchange.WebServices.Data.Appointment section;
                            section = Microsoft.Exchange.WebServices.Data.Appointment.Bind(service, item.Id);
                            val = section.IsRecurring;
                            if (section.IsRecurring)
                            {
                                GetRecurrence recurs = new GetRecurrence();
                                RecurrData = recurs.GetRecurrenceValue(section.Recurrence);
                               if(section.AppointmentType == AppointmentType.RecurringMaster)
                               { 
                                calEventType = 1;
                                }
                                else if(section.AppointmentType == AppointmentType.Exception)
                                {
                                calEventType = 4;
                                }
                                else
                                {
                                    calEventType = 1;
                                }
                            }
                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingRequest)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingRequest meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingRequest.Bind(service, item.Id);
                            val = meetings.IsRecurring;
                            if (meetings.IsRecurring)
                            {
                                GetRecurrence recurs = new GetRecurrence();
                                RecurrData = recurs.GetRecurrenceValue(meetings.Recurrence);
                                calEventType=1;
                            }
                        }
                        if (item is Microsoft.Exchange.WebServices.Data.Task)
                        {
                            Microsoft.Exchange.WebServices.Data.Task tasks ;
                            tasks = Microsoft.Exchange.WebServices.Data.Task.Bind(service, item.Id);
                            val = tasks.IsRecurring;
                            if(tasks.IsRecurring)
                            {
                                GetRecurrence recurs = new GetRecurrence();
                                RecurrData = recurs.GetRecurrenceValue(tasks.Recurrence);
                                calEventType=1;
                            }
                        }
                        break;
                    case "MeetingRequestWasSent":
                        if (item is Microsoft.Exchange.WebServices.Data.Appointment)
                        {
                            Microsoft.Exchange.WebServices.Data.Appointment section;
                            section = Microsoft.Exchange.WebServices.Data.Appointment.Bind(service, item.Id);
                            val = section.MeetingRequestWasSent;
                            
                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingRequest)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingRequest meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingRequest.Bind(service, item.Id);
                            val = meetings.MeetingRequestWasSent;
                        }
                        break;
                    case "Organizer":
                        if (item is Microsoft.Exchange.WebServices.Data.Appointment)
                        {
                            Microsoft.Exchange.WebServices.Data.Appointment section;
                            section = Microsoft.Exchange.WebServices.Data.Appointment.Bind(service, item.Id);
                            val = section.Organizer;
                       }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingRequest)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingRequest meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingRequest.Bind(service, item.Id);
                            val = meetings.Organizer;
                        }
                        break;
                    case "ReminderDueBy":
                        if (item is Microsoft.Exchange.WebServices.Data.Appointment)
                        {
                            Microsoft.Exchange.WebServices.Data.Appointment section;
                            section = Microsoft.Exchange.WebServices.Data.Appointment.Bind(service, item.Id);
                            val = section.ReminderDueBy;
                            
                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingRequest)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingRequest meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingRequest.Bind(service, item.Id);
                            val = meetings.ReminderDueBy;
                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingResponse)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingResponse meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingResponse.Bind(service, item.Id);
                            val = meetings.ReminderDueBy;
                        }
                        break;
                    case "ReminderMinutesBeforeStart":
                        if (item is Microsoft.Exchange.WebServices.Data.Appointment)
                        {
                            Microsoft.Exchange.WebServices.Data.Appointment section;
                            section = Microsoft.Exchange.WebServices.Data.Appointment.Bind(service, item.Id);
                            val = section.ReminderMinutesBeforeStart;
                            
                        }
                        if (item is Microsoft.Exchange.WebServices.Data.Task)
                        {
                            Microsoft.Exchange.WebServices.Data.Task section;
                            section = Microsoft.Exchange.WebServices.Data.Task.Bind(service, item.Id);
                            val = section.ReminderMinutesBeforeStart;
                            
                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingRequest)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingRequest meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingRequest.Bind(service, item.Id);
                            val = meetings.ReminderMinutesBeforeStart;
                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingResponse)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingResponse meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingResponse.Bind(service, item.Id);
                            val = meetings.ReminderMinutesBeforeStart;
                        }

                        break;
                    case "Start Time":
                        if (item is Microsoft.Exchange.WebServices.Data.Appointment)
                        {
                            Microsoft.Exchange.WebServices.Data.Appointment section ;
                            section = Microsoft.Exchange.WebServices.Data.Appointment.Bind(service, item.Id);
                            val = section.Start;
                       }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingRequest)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingRequest meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingRequest.Bind(service, item.Id);
                            val = meetings.Start;
                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingResponse)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingResponse meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingResponse.Bind(service, item.Id);
                            val = meetings.Start;
                        }
                        break;
                    case "ToRecipients":
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingRequest)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingRequest meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingRequest.Bind(service, item.Id);
                            val = meetings.ToRecipients;

                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingResponse)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingResponse meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingResponse.Bind(service, item.Id);
                            val = meetings.ToRecipients;
                        }

                        break;
                    case "CcRecipients":
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingRequest)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingRequest meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingRequest.Bind(service, item.Id);
                            val = meetings.CcRecipients;
                            
                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingResponse)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingResponse meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingResponse.Bind(service, item.Id);
                            val = meetings.CcRecipients;
                        }
                        break;
                    case "BccRecipients":
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingRequest)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingRequest meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingRequest.Bind(service, item.Id);
                            val = meetings.BccRecipients;
                        }
                        if (item is Microsoft.Exchange.WebServices.Data.MeetingResponse)
                        {
                            Microsoft.Exchange.WebServices.Data.MeetingResponse meetings;
                            meetings = Microsoft.Exchange.WebServices.Data.MeetingResponse.Bind(service, item.Id);
                            val = meetings.BccRecipients;
                        }
                        break;
                    case "Alias":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section ;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.Alias;
                        }

                        break;
                    case "AssistantName":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.AssistantName;
                        }

                        break;
                    case "Manager":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section ;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.Manager;
                        }

                        break;
                    case "MiddleName":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.MiddleName;
                        }

                        break;
                    case "Mileage":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section ;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.Mileage;
                        }

                        break;
                    case "NickName":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.NickName;
                        }

                        break;
                    case "Business Phone":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.PhoneNumbers[PhoneNumberKey.BusinessPhone];
                        }

                        break;
                    case "Home Phone":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section ;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.PhoneNumbers[PhoneNumberKey.HomePhone];
                        }

                        break;
                    case "Mobile Number":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.PhoneNumbers[PhoneNumberKey.MobilePhone];
                        }

                        break;
                    case "Fax Number":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.PhoneNumbers[PhoneNumberKey.BusinessFax];
                        }

                        break;
                    case "Address":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section ;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            Microsoft.Exchange.WebServices.Data.PhysicalAddressEntry physicalAddress =  section.PhysicalAddresses[PhysicalAddressKey.Business];
                            string addr = string.Format("{0}, {1}, {2}, {3}, {4}", physicalAddress.Street, physicalAddress.City, physicalAddress.State, physicalAddress.PostalCode, physicalAddress.CountryOrRegion);
                            val = addr;
                        }

                        break;
                    case "Email Address":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section ;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.EmailAddresses[EmailAddressKey.EmailAddress1].Address;
                        }

                        break;
                    case "Company":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section ;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.CompanyName;
                        }

                        break;
                    case "Notes":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.Notes;
                        }

                        break;
                    case "OfficeLocation":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.OfficeLocation;
                        }

                        break;
                    case "First Name":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.GivenName;
                        }

                        break;
                    case "Job Title":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.JobTitle;
                        }

                        break;
                    case "Full Name":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.DisplayName;
                        }

                        break;
                    case "Last Name":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.Surname;
                        }

                        break;
                    case "Profession":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section ;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.Profession;
                        }

                        break;
                    case "Surname":
                        if (item is Microsoft.Exchange.WebServices.Data.Contact)
                        {
                            Microsoft.Exchange.WebServices.Data.Contact section;
                            section = Microsoft.Exchange.WebServices.Data.Contact.Bind(service, item.Id);
                            val = section.Surname;
                        }

                        break;
                    case "ActualWork":
                        if (item is Microsoft.Exchange.WebServices.Data.Task)
                        {
                            Microsoft.Exchange.WebServices.Data.Task tasks;
                            tasks = Microsoft.Exchange.WebServices.Data.Task.Bind(service, item.Id);
                            val = tasks.ActualWork;
                        }

                        break;
                    case "BillingInformation":
                        if (item is Microsoft.Exchange.WebServices.Data.Task)
                        {
                            Microsoft.Exchange.WebServices.Data.Task tasks;
                            tasks = Microsoft.Exchange.WebServices.Data.Task.Bind(service, item.Id);
                            val = tasks.BillingInformation;
                        }

                        break;
                    case "ChangeCount":
                        if (item is Microsoft.Exchange.WebServices.Data.Task)
                        {
                            Microsoft.Exchange.WebServices.Data.Task tasks;
                            tasks = Microsoft.Exchange.WebServices.Data.Task.Bind(service, item.Id);
                            val = tasks.ChangeCount;
                        }

                        break;
                    case "Companies":
                        if (item is Microsoft.Exchange.WebServices.Data.Task)
                        {
                            Microsoft.Exchange.WebServices.Data.Task tasks;
                            tasks = Microsoft.Exchange.WebServices.Data.Task.Bind(service, item.Id);
                            val = tasks.Companies;
                        }

                        break;
                    case "CompleteDate":
                        if (item is Microsoft.Exchange.WebServices.Data.Task)
                        {
                            Microsoft.Exchange.WebServices.Data.Task tasks;
                            tasks = Microsoft.Exchange.WebServices.Data.Task.Bind(service, item.Id);
                            val = tasks.CompleteDate;
                        }

                        break;
                    case "Contacts":
                        if (item is Microsoft.Exchange.WebServices.Data.Task)
                        {
                            Microsoft.Exchange.WebServices.Data.Task tasks;
                            tasks = Microsoft.Exchange.WebServices.Data.Task.Bind(service, item.Id);
                            val = tasks.Contacts;
                        }

                        break;
                    case "DueDate":
                        if (item is Microsoft.Exchange.WebServices.Data.Task)
                        {
                            Microsoft.Exchange.WebServices.Data.Task tasks;
                            tasks = Microsoft.Exchange.WebServices.Data.Task.Bind(service, item.Id);
                            val = tasks.DueDate;
                        }

                        break;
                    case "IsComplete":
                        if (item is Microsoft.Exchange.WebServices.Data.Task)
                        {
                            Microsoft.Exchange.WebServices.Data.Task tasks;
                            tasks = Microsoft.Exchange.WebServices.Data.Task.Bind(service, item.Id);
                            val = tasks.IsComplete;
                        }

                        break;
                    case "Owner":
                        if (item is Microsoft.Exchange.WebServices.Data.Task)
                        {
                            Microsoft.Exchange.WebServices.Data.Task tasks;
                            tasks = Microsoft.Exchange.WebServices.Data.Task.Bind(service, item.Id);
                            val = tasks.Owner;
                        }

                        break;
                    case "% Complete":
                        if (item is Microsoft.Exchange.WebServices.Data.Task)
                        {
                            Microsoft.Exchange.WebServices.Data.Task tasks;
                            tasks = Microsoft.Exchange.WebServices.Data.Task.Bind(service, item.Id);
                            val = tasks.PercentComplete;
                        }

                        break;
                    case "Sensitivity":
                        if (item is Microsoft.Exchange.WebServices.Data.Task)
                        {
                            Microsoft.Exchange.WebServices.Data.Task tasks;
                            tasks = Microsoft.Exchange.WebServices.Data.Task.Bind(service, item.Id);
                            val = tasks.Sensitivity;
                        }

                        break;
                    case "StartDate":
                        if (item is Microsoft.Exchange.WebServices.Data.Task)
                        {
                            Microsoft.Exchange.WebServices.Data.Task tasks;
                            tasks = Microsoft.Exchange.WebServices.Data.Task.Bind(service, item.Id);
                            val = tasks.StartDate;
                        }

                        break;
                    case "Task Status":
                        if (item is Microsoft.Exchange.WebServices.Data.Task)
                        {
                            Microsoft.Exchange.WebServices.Data.Task tasks;
                            tasks = Microsoft.Exchange.WebServices.Data.Task.Bind(service, item.Id);
                            switch (tasks.Status)
                            {
                                case Microsoft.Exchange.WebServices.Data.TaskStatus.NotStarted:
                                    val = "Not Started";
                                    break;
                                case Microsoft.Exchange.WebServices.Data.TaskStatus.Completed:
                                    val = "Completed";
                                    break;
                                case Microsoft.Exchange.WebServices.Data.TaskStatus.Deferred:
                                    val = "Deferred";
                                    break;
                                case Microsoft.Exchange.WebServices.Data.TaskStatus.InProgress:
                                    val = "In Progress";
                                    break;
                                case Microsoft.Exchange.WebServices.Data.TaskStatus.WaitingOnOthers:
                                    val = "Waiting on someone else";
                                    break;
                                default:
                                    val = "Not Started";
                                    break;
                            }
                        }
                        break;
                    case "StatusDescription":
                        if (item is Microsoft.Exchange.WebServices.Data.Task)
                        {
                            Microsoft.Exchange.WebServices.Data.Task tasks;
                            tasks = Microsoft.Exchange.WebServices.Data.Task.Bind(service, item.Id);
                            val = tasks.StatusDescription;
                        }

                        break;
                    case "TotalWork":
                        if (item is Microsoft.Exchange.WebServices.Data.Task)
                        {
                            Microsoft.Exchange.WebServices.Data.Task tasks;
                            tasks = Microsoft.Exchange.WebServices.Data.Task.Bind(service, item.Id);
                            val = tasks.TotalWork;
                        }

                        break;
                    default:
                        val = item.Subject;
                        break;
                }
            }
            catch (Exception ex)
            {
            ErrorLogClass.ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorLogClass.WriteToLog("GetExchangeMetadata", colName, ex.Message);
            }
            if (val == null)
            {
                val = string.Empty;
            }
            return val;
        }

        private Collection<Microsoft.Exchange.WebServices.Data.Folder> GetSubFOlders(Microsoft.Exchange.WebServices.Data.Folder feFolders, Collection<Microsoft.Exchange.WebServices.Data.Folder> expFolders)
        {
            Microsoft.Exchange.WebServices.Data.FolderView fV;
            Microsoft.Exchange.WebServices.Data.FindFoldersResults Folders;
            try
            {
                fV = new Microsoft.Exchange.WebServices.Data.FolderView(Int32.MaxValue);
                Folders = feFolders.FindFolders(fV);
                foreach (Microsoft.Exchange.WebServices.Data.Folder fol in Folders.Folders)
                {
                    try
                    {
                        expFolders.Add(fol);
                        if (fol.FindFolders(fV).TotalCount > 0)
                        {
                            GetSubFOlders(fol, expFolders);
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLogClass.ErrorLogPath = logFolder + "\\ErrorLog";
                        ErrorLogClass.WriteToLog("temptaskrunner", "GetSubFOlders_foreach", ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogClass.ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorLogClass.WriteToLog("temptaskrunner", "GetSubFOlders", ex.Message);
            }
            return expFolders;
        }

        private Microsoft.Exchange.WebServices.Data.WellKnownFolderName genericFolder(string folderName)
        {
            switch (folderName.ToLower())
            {
                case "publicfolders":
                    return Microsoft.Exchange.WebServices.Data.WellKnownFolderName.PublicFoldersRoot;
                case "publicfoldersrecursive":
                    return Microsoft.Exchange.WebServices.Data.WellKnownFolderName.PublicFoldersRoot;
                case "messagefolders":
                    return Microsoft.Exchange.WebServices.Data.WellKnownFolderName.MsgFolderRoot;
                case "messagefoldersrecursive":
                    return Microsoft.Exchange.WebServices.Data.WellKnownFolderName.MsgFolderRoot;
                case "inbox":
                    return Microsoft.Exchange.WebServices.Data.WellKnownFolderName.Inbox;
                case "drafts":
                    return Microsoft.Exchange.WebServices.Data.WellKnownFolderName.Drafts;
                case "sentitems":
                    return Microsoft.Exchange.WebServices.Data.WellKnownFolderName.SentItems;
                case "deleteditems":
                    return Microsoft.Exchange.WebServices.Data.WellKnownFolderName.DeletedItems;
                case "contacts":
                    return Microsoft.Exchange.WebServices.Data.WellKnownFolderName.Contacts;
                case "tasks":
                    return Microsoft.Exchange.WebServices.Data.WellKnownFolderName.Tasks;
                case "calendar":
                    return Microsoft.Exchange.WebServices.Data.WellKnownFolderName.Calendar;
                case "journal":
                    return Microsoft.Exchange.WebServices.Data.WellKnownFolderName.Journal;
                default:
                    return Microsoft.Exchange.WebServices.Data.WellKnownFolderName.MsgFolderRoot;
            }
        }
    }
}
