/*
 * Names the Exchange connection wizard reads its saved task files with (ExchangeConnector.PopulateTaskDetails.cs):
 * folder and file names, XML element names (each equal to its own name) and stored values.
 */
namespace ExternalConnector
{
    public static class ConstantParam
    {
        public const string AppdataFolder = "AppdataFolder";
        public const string Config = "Config";
        public const string ExternalDataConnector = "ExternalDataConnector";
        public const string ExternalDataConnector2x = "ExternalDataConnector2x";
        public const string FolderConditions = "FolderConditions";
        public const string ItemConditions = "ItemConditions";
        public const string Location = "Location";
        public const string Mappings = "Mappings";
        public const string Pelvera = "Pelvera";
        public const string Recipients = "Recipients";
        public const string RunnowTasks = "RunnowTasks";
        public const string ScheduleDetails = "ScheduleDetails";
        public const string SelectedFolders = "SelectedFolders";
        public const string TaskProperties = "TaskProperties";
        public const string TaskSettings = "TaskSettings";
        public const string User = "User";
    }

    public static class MyXmlElement
    {
        public const string AdName = "AdName";
        public const string AdUserName = "AdUserName";
        public const string AutoSync = "AutoSync";
        public const string Column = "Column";
        public const string CompleteAction = "CompleteAction";
        public const string DataBaseName = "DataBaseName";
        public const string DataSource = "DataSource";
        public const string DataSourceProvider = "DataSourceProvider";
        public const string DayOfMonth = "DayOfMonth";
        public const string DaysInterval = "DaysInterval";
        public const string DbAuthType = "DbAuthType";
        public const string DbUserName = "DbUserName";
        public const string Description = "Description";
        public const string DestList = "DestList";
        public const string DestSpAuthenticationType = "DestSpAuthenticationType";
        public const string DestWndUserName = "DestWndUserName";
        public const string DestinationUrl = "DestinationUrl";
        public const string EnableDefaultScheduleParameter = "EnableDefaultScheduleParameter";
        public const string EnableSchedule = "EnableSchedule";
        public const string ExportChecked = "ExportChecked";
        public const string ExportPath = "ExportPath";
        public const string HasEndDate = "HasEndDate";
        public const string IdleInterval = "IdleInterval";
        public const string IsRepeated = "IsRepeated";
        public const string ItemFilterSettings = "ItemFilterSettings";
        public const string ListCreated = "ListCreated";
        public const string ListTemplateType = "ListTemplateType";
        public const string MailBoxType = "MailBoxType";
        public const string MailItemSettings = "MailItemSettings";
        public const string Mapping = "Mapping";
        public const string MultipleList = "MultipleList";
        public const string OdbcDriver = "OdbcDriver";
        public const string OptDayChecked = "OptDayChecked";
        public const string OverWriteConditions = "OverWriteConditions";
        public const string PublishAuthType = "PublishAuthType";
        public const string PublishFileFormat = "PublishFileFormat";
        public const string PublishFileName = "PublishFileName";
        public const string PublishListName = "PublishListName";
        public const string PublishOverwriteConditions = "PublishOverwriteConditions";
        public const string PublishUrl = "PublishUrl";
        public const string PublishUsername = "PublishUsername";
        public const string PublishWndCredType = "PublishWndCredType";
        public const string QueryType = "QueryType";
        public const string RdbDestination = "RdbDestination";
        public const string RdbPublish = "RdbPublish";
        public const string RepeatedCount = "RepeatedCount";
        public const string RepeatedDuration = "RepeatedDuration";
        public const string ScheduleParameter = "ScheduleParameter";
        public const string ScheduleProperties = "ScheduleProperties";
        public const string ScheduleRunType = "ScheduleRunType";
        public const string ScheduleTaskType = "ScheduleTaskType";
        public const string ScheduleType = "ScheduleType";
        public const string SelectStatement = "SelectStatement";
        public const string SelectedFolderOption = "SelectedFolderOption";
        public const string SelectedMonths = "SelectedMonths";
        public const string SelectedWeekDays = "SelectedWeekDays";
        public const string SrcList = "SrcList";
        public const string SrcSPUrl = "SrcSPUrl";
        public const string SrcSpAuthType = "SrcSpAuthType";
        public const string SrcWndUserName = "SrcWndUserName";
        public const string StartDate = "StartDate";
        public const string StartTime = "StartTime";
        public const string StopTaskIfStillRunning = "StopTaskIfStillRunning";
        public const string TableName = "TableName";
        public const string TargetFolderPath = "TargetFolderPath";
        public const string TargetSpecificFolder = "TargetSpecificFolder";
        public const string TaskName = "TaskName";
        public const string TaskType = "TaskType";
        public const string TemplateName = "TemplateName";
        public const string UserName = "UserName";
        public const string WeekDays = "WeekDays";
        public const string WeekPart = "WeekPart";
        public const string WeeksInterval = "WeeksInterval";
        public const string dbColumn = "dbColumn";
        public const string folderColumn = "folderColumn";
        public const string folderName = "folderName";
        public const string listColumn = "listColumn";
        public const string lstColumn = "lstColumn";
        public const string lstName = "lstName";
        public const string refColumn = "refColumn";
    }

    public static class Constants
    {
        public const string StoredCredentials = "StoredCredentials";
        public const string all = "all";
        public const string and = "and";
        public const string attachments = "attachments";
        public const string data = "data";
        public const string availablefolders = "availablefolders";
        public const string foldertypes = "foldertypes";
    }

    public static class LogFuncName
    {
        public const string Edittaskloadproperties_loadrecipients = "Edittaskloadproperties_loadrecipients";
        public const string Edittaskloadproperties_loadrecipients_mappedColumns = "Edittaskloadproperties_loadrecipients_mappedColumns";
        public const string Edittaskloadproperties_loadrecipientslstView = "Edittaskloadproperties_loadrecipientslstView";
    }

    /// <summary>An item attribute chosen for a folder on the attributes tab.</summary>
    public class FolderAttributeCollection
    {
        public string folderName { get; set; }
        public string folderAttribute { get; set; }
    }

    /// <summary>Finds a folder entry ("id|smtp" key) by the folder part of a saved mapping.</summary>
    public class nameCheck
    {
        public string fldNametoCompare { get; set; }

        public bool CheckName(System.Collections.Generic.KeyValuePair<string, string> item)
        {
            return item.Key == fldNametoCompare;
        }
    }
}
