// Stand-in for the Outlook interop assembly (Microsoft.Office.Interop.Outlook): the COM interfaces
// and enums the PST import (002 TempTaskRunner.PstImportAndEvents/.OutlookMetadata) calls, with the members it reads. Outlook is a
// host program that cannot run here, so nothing implements them: the import's
// Activator.CreateInstance of the Outlook class fails and the import logs that.
using System;
using System.Collections;

namespace Microsoft.Office.Interop.Outlook
{
    public enum OlItemType
    {
        olMailItem = 0,
        olAppointmentItem = 1,
        olContactItem = 2,
        olTaskItem = 3,
        olJournalItem = 4,
        olNoteItem = 5,
        olPostItem = 6,
        olDistributionListItem = 7
    }

    public enum OlTaskStatus
    {
        olTaskNotStarted = 0,
        olTaskInProgress = 1,
        olTaskComplete = 2,
        olTaskWaiting = 3,
        olTaskDeferred = 4
    }

    public enum OlSensitivity
    {
        olNormal = 0,
        olPersonal = 1,
        olPrivate = 2,
        olConfidential = 3
    }

    public interface Application
    {
        NameSpace GetNamespace(string Type);
    }

    public interface NameSpace
    {
        Stores Stores { get; }
        void AddStore(object Store);
        void RemoveStore(MAPIFolder Folder);
    }

    public interface Stores : IEnumerable
    {
        int Count { get; }
    }

    public interface Store
    {
        string FilePath { get; }
        MAPIFolder GetRootFolder();
    }

    public interface MAPIFolder
    {
        string Name { get; }
        Folders Folders { get; }
        Items Items { get; }
        OlItemType DefaultItemType { get; }
    }

    public interface Folder : MAPIFolder
    {
    }

    public interface Folders : IEnumerable
    {
        int Count { get; }
    }

    public interface Items : IEnumerable
    {
        int Count { get; }
    }

    public interface Recipients : IEnumerable
    {
        int Count { get; }
    }

    public interface Recipient
    {
        string Address { get; }
    }

    public interface MailItem
    {
        string Subject { get; }
        string Body { get; }
        string SenderEmailAddress { get; }
        string CC { get; }
        Recipients Recipients { get; }
        DateTime ReceivedTime { get; }
        DateTime SentOn { get; }
        int Size { get; }
    }

    public interface AppointmentItem
    {
        bool AllDayEvent { get; }
        int Duration { get; }
        DateTime Start { get; }
        DateTime End { get; }
        string Location { get; }
        string Organizer { get; }
        int ReminderMinutesBeforeStart { get; }
        Recipients Recipients { get; }
    }

    public interface ContactItem
    {
        string AssistantName { get; }
        string BusinessAddress { get; }
        string BusinessFaxNumber { get; }
        string BusinessTelephoneNumber { get; }
        string CompanyName { get; }
        string Email1Address { get; }
        string FirstName { get; }
        string FullName { get; }
        string HomeTelephoneNumber { get; }
        string JobTitle { get; }
        string LastName { get; }
        string ManagerName { get; }
        string MiddleName { get; }
        string Mileage { get; }
        string MobileTelephoneNumber { get; }
        string NetMeetingAlias { get; }
        string NickName { get; }
        string OfficeLocation { get; }
        string Profession { get; }
    }

    public interface TaskItem
    {
        int ActualWork { get; }
        string BillingInformation { get; }
        string Companies { get; }
        bool Complete { get; }
        string ContactNames { get; }
        DateTime DateCompleted { get; }
        DateTime DueDate { get; }
        string Owner { get; }
        int PercentComplete { get; }
        OlSensitivity Sensitivity { get; }
        DateTime StartDate { get; }
        OlTaskStatus Status { get; }
        int TotalWork { get; }
    }
}
