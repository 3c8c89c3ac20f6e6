using System;
using System.Windows.Forms;
using System.Web.Services;
using Microsoft.Exchange.WebServices;
using Microsoft.Exchange.WebServices.Data;
using System.Data.OleDb;
using System.Data.Odbc;
using System.Data.OracleClient;
using System.Net.NetworkInformation;
using ExchangeMailExtractor;
using System.Security.Principal;
using System.Net.Mail;
using System.Security.Cryptography;
using System.Security.AccessControl;
using Microsoft.SharePoint.Client;
using ExternalConnector;

namespace TaskRunner
{
    public partial class frmTaskRunner : System.Windows.Forms.Form
    {
        /// <summary>
		/// To get the given metadata attribute of the given item. In case of emails metadata variables "To, From, Cc, Subject, Body, DateTimeReceived, etc.," are given, otherwise for document data variables "Author, AuthorizedBy, ClassificationLevel, Comments, etc.," are given.
		/// </summary>
		/// <param name="e">item</param>
		/// <param name="t">metadata variable</param>
		/// <param name="_exchangeService">exchange service object</param>
		/// <returns>ex_mailunhashed</returns>
		private object Get_ExchangeMetadata(Item e, string t, ExchangeService _exchangeService)
		{
			object ex_mailunhashed = string.Empty;
            object getProValue = null;
			try
			{
                PropertySet propertySet_8_val = new PropertySet(BasePropertySet.FirstClassProperties) { RequestedBodyType = BodyType.Text };
				switch (t)
				{
					case "From":
                        ExtendedPropertyDefinition extendedPropertyDefinition_senderEmail = new ExtendedPropertyDefinition(0xC1A, MapiPropertyType.String);
                        
                        propertySet_8_val.Add(extendedPropertyDefinition_senderEmail);
                        e.Load(propertySet_8_val);

                        if (e.TryGetProperty(extendedPropertyDefinition_senderEmail, out getProValue) && getProValue != null)
                            ex_mailunhashed = getProValue.ToString();

						break;
					case "To" :
						ex_mailunhashed = e.DisplayTo;
						break;
					case "Cc":
						ex_mailunhashed = e.DisplayCc;
						break;
					case "Body":
						ExtendedPropertyDefinition pCC_Body = new ExtendedPropertyDefinition(4096, MapiPropertyType.String);
						propertySet_8_val.Add(pCC_Body);
						e.Load(propertySet_8_val);
						ex_mailunhashed = e.Body.Text;
						break;
					case "Subject":
						ex_mailunhashed = e.Subject;
						break;
					case "DateTimeReceived":
						ex_mailunhashed = e.DateTimeReceived;
						break;
					case "DateTimeSent":
						ex_mailunhashed = e.DateTimeSent;
						break;
					case "ItemSize":
						ex_mailunhashed = e.Size;
						break;
					case "PostedTime":

                        if (e is PostItem)
						{
							PostItem getPostItem_val = PostItem.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getPostItem_val.PostedTime;
						}
						break;
					case "AppointmentSequenceNumber":

                        if (e is Appointment)
						{
							Appointment getAppt_val = Appointment.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getAppt_val.AppointmentSequenceNumber;
						}
						if (e is MeetingRequest)
						{
							MeetingRequest getMeeting_val = MeetingRequest.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.AppointmentSequenceNumber;
						}
						break;
					case "AppointmentState":

                        if (e is Appointment)
						{
							Appointment getAppt_val = Appointment.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getAppt_val.AppointmentState;
						}
						if (e is MeetingRequest)
						{
							MeetingRequest getMeeting_val = MeetingRequest.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.AppointmentState;
						}
						break;
					case "AppointmentType":

                        if (e is Appointment)
						{
							Appointment getAppt_val = Appointment.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getAppt_val.AppointmentType;
						}
						if (e is MeetingRequest)
						{
							MeetingRequest getMeeting_val = MeetingRequest.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.AppointmentType;
						}
						break;
					case "Duration":

                        if (e is Appointment)
						{
							Appointment getAppt_val = Appointment.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getAppt_val.Duration;
						}
						if (e is MeetingRequest)
						{
							MeetingRequest getMeeting_val = MeetingRequest.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.Duration;
						}
						break;
					case "End Time":

                        if (e is Appointment)
						{
							Appointment getAppt_val = Appointment.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getAppt_val.End;
						}
						if (e is MeetingRequest)
						{
							MeetingRequest getMeeting_val = MeetingRequest.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.End;
						}
						if (e is MeetingResponse)
						{
							MeetingResponse getMeeting_val = MeetingResponse.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.End;
						}
						break;
					case "LegacyFreeBusyStatus":

                        if (e is Appointment)
						{
							Appointment getAppt_val = Appointment.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getAppt_val.LegacyFreeBusyStatus;
						}
						if (e is MeetingRequest)
						{
							MeetingRequest getMeeting_val = MeetingRequest.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.LegacyFreeBusyStatus;
						}
						break;
					case "Location":

                        if (e is Appointment)
						{
							Appointment getAppt_val = Appointment.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getAppt_val.Location;
						}
						if (e is MeetingRequest)
						{
							MeetingRequest getMeeting_val = MeetingRequest.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.Location;
						}
						if (e is MeetingResponse)
						{
							MeetingResponse getMeeting_val = MeetingResponse.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.Location;
						}
						break;
					case "All Day Event":

                        if (e is Appointment)
						{
							Appointment getAppt_val = Appointment.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getAppt_val.IsAllDayEvent;
						}
						if (e is MeetingRequest)
						{
							MeetingRequest getMeeting_val = MeetingRequest.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.IsAllDayEvent;
						}
						break;
					case "Recurrence":

                        if (e is Appointment)
                        {
                            Appointment getAppt_val = Appointment.Bind(_exchangeService, e.Id);
                            ex_mailunhashed = getAppt_val.IsRecurring;
                            if (getAppt_val.IsRecurring)
                            {
                                GetRecurrence getRecurr_val = new GetRecurrence();
                                RecurrData = getRecurr_val.GetRecurrenceValue(getAppt_val.Recurrence);
                                if (getAppt_val.AppointmentType == AppointmentType.RecurringMaster)
                                {
                                    calEventType = 1;
                                }
                                else
                                {
                                    if (getAppt_val.AppointmentType == AppointmentType.Exception)
                                        { calEventType = 4; }
                                    else
                                        { calEventType = 1; }
                                }
                            }
                        }
                        if (e is MeetingRequest)
						{
							MeetingRequest getMeeting_val = MeetingRequest.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.IsRecurring;
							if (getMeeting_val.IsRecurring)
							{
								GetRecurrence getRecurr_val = new GetRecurrence();
								RecurrData = getRecurr_val.GetRecurrenceValue(getMeeting_val.Recurrence);
                                calEventType = 1;
							}
						}
                        if (e is Task)
						{
							Task getTask_val = Task.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getTask_val.IsRecurring;
							if (getTask_val.IsRecurring)
							{
								GetRecurrence getRecurr_val = new GetRecurrence();
								RecurrData = getRecurr_val.GetRecurrenceValue(getTask_val.Recurrence);
                                calEventType = 1;
							}
						}
						break;
					case "MeetingRequestWasSent":

                        if (e is Appointment)
						{
							Appointment getAppt_val = Appointment.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getAppt_val.MeetingRequestWasSent;
						}
						if (e is MeetingRequest)
						{
							MeetingRequest getMeeting_val = MeetingRequest.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.MeetingRequestWasSent;
						}
						break;
					case "Organizer":

                        if (e is Appointment)
						{
							Appointment getAppt_val = Appointment.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getAppt_val.Organizer;
						}
						if (e is MeetingRequest)
						{
							MeetingRequest getMeeting_val = MeetingRequest.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.Organizer;
						}
						break;
					case "ReminderDueBy" :

                        if (e is Appointment)
						{
							Appointment getAppt_val = Appointment.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getAppt_val.ReminderDueBy;
						}
						if (e is MeetingRequest)
						{
							MeetingRequest getMeeting_val = MeetingRequest.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.ReminderDueBy;
						}
						if (e is MeetingResponse)
						{
							MeetingResponse getMeeting_val = MeetingResponse.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.ReminderDueBy;
						}
						break;
					case "ReminderMinutesBeforeStart" :

                        if (e is Appointment)
						{
							Appointment getAppt_val = Appointment.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getAppt_val.ReminderMinutesBeforeStart;
						}
						if (e is Task)
						{
							Task getTask_val = Task.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getTask_val.ReminderMinutesBeforeStart;
						}
						if (e is MeetingRequest)
						{
							MeetingRequest getMeeting_val = MeetingRequest.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.ReminderMinutesBeforeStart;
						}
						if (e is MeetingResponse)
						{
							MeetingResponse getMeeting_val = MeetingResponse.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.ReminderMinutesBeforeStart;
						}
						break;
					case "Start Time":

                        if (e is Appointment)
						{
							Appointment getAppt_val = Appointment.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getAppt_val.Start;
						}
						if (e is MeetingRequest)
						{
							MeetingRequest getMeeting_val = MeetingRequest.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.Start;
						}
						if (e is MeetingResponse)
						{
							MeetingResponse getMeeting_val = MeetingResponse.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.Start;
						}
						break;
					case "ToRecipients":

                        if (e is MeetingRequest)
						{
							MeetingRequest getMeeting_val = MeetingRequest.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.ToRecipients;
						}
						if (e is MeetingResponse)
						{
							MeetingResponse getMeeting_val = MeetingResponse.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.ToRecipients;
						}
						break;
					case "CcRecipients":

                        if (e is MeetingRequest)
						{
							MeetingRequest getMeeting_val = MeetingRequest.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.CcRecipients;
						}
						if (e is MeetingResponse)
						{
							MeetingResponse getMeeting_val = MeetingResponse.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.CcRecipients;
						}
						break;
					case "BccRecipients":

                        if (e is MeetingRequest)
						{
							MeetingRequest getMeeting_val = MeetingRequest.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.BccRecipients;
						}
						if (e is MeetingResponse)
						{
							MeetingResponse getMeeting_val = MeetingResponse.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getMeeting_val.BccRecipients;
						}
						break;
					case "Alias":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.Alias;
						}
						break;
					case "AssistantName":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.AssistantName;
						}
						break;
					case "Manager":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.Manager;
						}
						break;
					case "MiddleName":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.MiddleName;
						}
						break;
					case "Mileage":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.Mileage;
						}
						break;
					case "NickName":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.NickName;
						}
						break;
					case "Business Phone":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.PhoneNumbers[PhoneNumberKey.BusinessPhone];
						}
						break;
					case "Home Phone":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.PhoneNumbers[PhoneNumberKey.HomePhone];
						}
						break;
					case "Mobile Number":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.PhoneNumbers[PhoneNumberKey.MobilePhone];
						}
						break;
					case "Fax Number":
                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.PhoneNumbers[PhoneNumberKey.BusinessFax];
						}
						break;
					case "Address":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							PhysicalAddressEntry getPhysicalAddress_val = getContact_val.PhysicalAddresses[PhysicalAddressKey.Home];
							string getAddress_val = string.Format("{0}, {1}, {2}, {3}, {4}", getPhysicalAddress_val.Street, getPhysicalAddress_val.City, getPhysicalAddress_val.State, getPhysicalAddress_val.PostalCode, getPhysicalAddress_val.CountryOrRegion);
							ex_mailunhashed = getAddress_val;
						}
						break;
					case "Email Address":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.EmailAddresses[EmailAddressKey.EmailAddress1].Address;
						}
						break;
					case "Company":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.CompanyName;
						}
						break;
					case "Notes":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.Notes;
						}
						break;
					case "OfficeLocation":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.OfficeLocation;
						}
						break;
					case "First Name":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.GivenName;
						}
						break;
					case "Job Title":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.JobTitle;
						}
						break;
					case "Full Name" :

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.DisplayName;
						}
						break;
					case "Last Name":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.Surname;
						}
						break;
					case "Profession":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.Profession;
						}
						break;
					case "Surname":

                        if (e is Contact)
						{
							Contact getContact_val = Contact.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getContact_val.Surname;
						}
						break;
					case "ActualWork":

                        if (e is Task)
						{
							Task getTask_val = Task.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getTask_val.ActualWork;
						}
						break;
					case "BillingInformation":

                        if (e is Task)
						{
							Task getTask_val = Task.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getTask_val.BillingInformation;
						}
						break;
					case "ChangeCount":

                        if (e is Task)
						{
							Task getTask_val = Task.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getTask_val.ChangeCount;
						}
						break;
					case "Companies":

                        if (e is Task)
						{
							Task getTask_val = Task.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getTask_val.Companies;
						}
						break;
					case "CompleteDate":

                        if (e is Task)
						{
							Task getTask_val = Task.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getTask_val.CompleteDate;
						}
						break;
					case "Contacts":

                        if (e is Task)
						{
							Task getTask_val = Task.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getTask_val.Contacts;
						}
						break;
					case "DueDate":

                        if (e is Task)
						{
							Task getTask_val = Task.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getTask_val.DueDate;
						}
						break;
					case "IsComplete":

                        if (e is Task)
						{
							Task getTask_val = Task.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getTask_val.IsComplete;
						}
						break;
					case "Owner":

                        if (e is Task)
						{
							Task getTask_val = Task.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getTask_val.Owner;
						}
						break;
					case "% Complete":
                        if (e is Task)
						{
							Task getTask_val = Task.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getTask_val.PercentComplete;
						}
						break;
					case "Sensitivity":
                        if (e is Task)
						{
							Task getTask_val = Task.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getTask_val.Sensitivity;
						}
						break;
					case "StartDate":

                        if (e is Task)
						{
							Task getTask_val = Task.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getTask_val.StartDate;
						}
						break;
					case "Task Status":
                        if (e is Task)
						{
							Task getTask_val = Task.Bind(_exchangeService, e.Id);
							switch (getTask_val.Status)
							{
								case TaskStatus.NotStarted:
									ex_mailunhashed = "Not Started";
									break;
								case TaskStatus.Completed:
									ex_mailunhashed = "Completed";
									break;
								case TaskStatus.Deferred:
									ex_mailunhashed = "Deferred";
									break;
								case TaskStatus.InProgress:
									ex_mailunhashed = "In Progress";
									break;
								case TaskStatus.WaitingOnOthers:
									ex_mailunhashed = "Waiting on someone else";
									break;
								default:
									ex_mailunhashed = "Not Started";
									break;
							}
						}
						break;
					case "StatusDescription":

                        if (e is Task)
						{
							Task getTask_val = Task.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getTask_val.StatusDescription;
						}
						break;
					case "TotalWork":

                        if (e is Task)
						{
							Task getTask_val = Task.Bind(_exchangeService, e.Id);
							ex_mailunhashed = getTask_val.TotalWork;
						}
						break;
					default:
						ex_mailunhashed = e.Subject;
						break;
				}

			}
			catch (Exception ed_ext)
			{
              Data_Arrangement.DataArrangement.ErrorLogPath = logFolder + "\\ErrorLog";
              Data_Arrangement.DataArrangement.WriteToLog("GetExchangeMetadata", t, ed_ext.Message);
			}

			if (ex_mailunhashed == null)
			{
				ex_mailunhashed = string.Empty;
			}

			return ex_mailunhashed;
		}

        /// <summary>
        /// To validate the given value
        /// </summary>
        /// <param name="value">input value</param>
        /// <returns>logical operator</returns>
        private LogicalOperator ValidateLogicalOrAND(string value)
        {
            if (value.ToLower() == "and")
                return LogicalOperator.And;
            else
                return LogicalOperator.Or;
        }

        /// <summary>
        /// Convert the hex string to byte array
        /// </summary>
        /// <param name="hex">input hex string</param>
        /// <returns>ex_bytes</returns>
        private static byte[] StringToByteArray(string hex)
        {
            byte[] ex_bytes = new byte[hex.Length / 2];
            for (int i = 0; i < hex.Length; i += 2)
            {
                ex_bytes[i / 2] = Convert.ToByte(hex.Substring(i, 2), 16);
            }
            return ex_bytes;
        }
    }
}
