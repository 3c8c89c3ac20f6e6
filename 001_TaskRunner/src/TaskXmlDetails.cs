/*
 * Holds one task's settings as plain auto-implemented properties with no logic; outside code
 * assigns and reads every value, and nothing here checks or links them.
 */
using Microsoft.Win32;

namespace TaskRunner
{
    /// <summary>
    /// Nothing is set at construction, so strings stay null, bools false and the int zero until a
    /// caller assigns them; readers must handle those defaults.
    /// </summary>
    public class TaskXmlDetails
    {
        public string TaskType { get; set; }
        public string DestinationUrl { get; set; }
        public string DestSPAuthenticationType { get; set; }
        public string DestWndUserName { get; set; }
        public string WndCredType { get; set; }
        /// <summary>
        /// The only int setting, so an unset value reads as 0 and cannot be told apart from a
        /// stored 0.
        /// </summary>
        public int DataSourceProvider { get; set; }
        public string DataSource { get; set; }
        public string OdbcProvider { get; set; }
        public string DbAuthType { get; set; }
        public string DbUserName { get; set; }
        public string DataBaseName { get; set; }
        public string TableName { get; set; }
        public string SrcSPUrl { get; set; }
        public string SrcSpAuthType { get; set; }
        public string SrcWndUserName { get; set; }
        public string SrcWndCredType { get; set; }
        public string DestList { get; set; }
        public string ListCreated { get; set; }
        public string lstTemplateType { get; set; }
        public string SrcList { get; set; }
        public string SelectStatement { get; set; }
        public string OverWriteConditions { get; set; }
        public string RdbDestination { get; set; }
        public string RdbPublish { get; set; }
        public string PublishUrl { get; set; }
        public string PublishListName { get; set; }
        public string PublishWndCredType { get; set; }
        public string PublishFileName { get; set; }
        public string PublishFileFormat { get; set; }
        public string PublishOverwriteConditions { get; set; }
        public string PublishAuthType { get; set; }
        public string PublishUserName { get; set; }
        public bool AutoSync { get; set; }
        /// <summary>
        /// ExportChecked is not tied to ExportPath, so a true flag with a null path can be stored.
        /// </summary>
        public bool ExportChecked { get; set; }
        public string ExportPath { get; set; }
        public string CompleteAction { get; set; }
        public string AdName { get; set; }
        public string AdUserNam { get; set; }
        /// <summary>
        /// PerformAdd, PerformUpdate and PerformDelete are independent flags; any mix, including
        /// all false, can be stored.
        /// </summary>
        public bool PerformAdd { get; set; }
        public bool PerformUpdate { get; set; }
        public bool PerformDelete { get; set; }
        public string ItemFilterSettings { get; set; }
        public string SelectedFolderOption { get; set; }
        public string MailItemSettings { get; set; }
        /// <summary>
        /// Nothing ties MultipleList to single-list properties such as DestList or SrcList.
        /// </summary>
        public bool MultipleList { get; set; }
        public string TemplateName { get; set; }
        public string TaskDescription { get; set; }
        public string MailBoxType { get; set; }
        public string TargetFolderPath { get; set; }
        public bool TargetSpecificFolder { get; set; }
        public string SAPHost { get; set; }
    }
}
