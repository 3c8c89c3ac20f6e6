/*
 * Holds one task's stored settings as plain values that other code fills in and the edit form then
 * reads back. Each public property gets and sets exactly one private field, with no checks,
 * conversion or side effects, so values pass through unchanged and can be set in any order. The
 * class fills in nothing itself: until a property is set, strings are null, bools are false and
 * DataSourceProvider is 0. Each instance's fields are its only state, and no property reads or
 * changes another.
 */
using System;
using System.Linq;

namespace ExternalConnector
{
    public class GetXmlDetails //for extracting the values from Xml for coming to edit mode in UI
    {
        /// <summary>
        /// Backing fields: each is read and written by just one property below, and none is
        /// assigned inside the class, so every one starts at its type's default value.
        /// </summary>
        string taskType_GetXml;
        string destinationUrl_GetXml;
        string destSPAuthenticationtype_GetXml;
        string destWndUserName_GetXml;
        string wndCredType_GetXml;
        /// <summary>
        /// An Int32, unlike the strings around it, so a provider that was never set reads as 0 and
        /// cannot be told apart from a stored 0.
        /// </summary>
        Int32 dataSourceProvider_GetXml;
        string dataSource_GetXml;
        string odbcDriver_GetXml;
        string dbAuthType_GetXml;
        string dbUserName_GetXml;
        string databaseName_GetXml;
        string tableName_GetXml;
        string srcSPUrl_GetXml;
        string srcSpAuthType_GetXml;
        string srcWndUserName_GetXml;
        string srcWndCredType_GetXml;
        string destList_GetXml;
        /// <summary>
        /// ListCreated is held as text rather than a bool, so the property returns whatever string
        /// was stored, including null when nothing was set.
        /// </summary>
        string listCreated_GetXml;
        string lstTemplateType_GetXml;
        string srcList_GetXml;
        string queryType_GetXml;
        string selectStatement_GetXml;
        string overWriteConditions_GetXml;
        /// <summary>
        /// RdbDestination and RdbPublish are strings as well; any comparison of these values
        /// against expected text happens outside this class.
        /// </summary>
        string rdbDestination_GetXml;
        string rdbPublish_GetXml;
        string publishUrl_GetXml;
        string publishListName_GetXml;
        string publishFileName_GetXml;
        string publishFileFormat_GetXml;
        string publishWndCredType_GetXml;
        string publishOverwriteConditions_GetXml;
        string publishAuthType_GetXml;
        string publishUserName_GetXml;
        /// <summary>
        /// Bools default to false, so an AutoSync or ExportChecked value that was never set reads
        /// the same as one stored as false.
        /// </summary>
        bool autoSync_GetXml;
        bool exportChecked_GetXml;
        string exportPath_GetXml;
        //added for folder level migration
        string completeAction_GetXml, adName_GetXml, adUserName_GetXml;
        /// <summary>
        /// PerformAdd, PerformUpdate and PerformDelete are independent flags; nothing here stops
        /// all three from being false, or all three from being true, at once.
        /// </summary>
        bool performAdd_GetXml, performUpdate_GetXml, performDelete_GetXml;
        string itemFilterSettings_GetXml;
        string selectedFolderOption_GetXml;
        /////Added for Email Migration
        string MailBoxType_GetXml;
        /// <summary>
        /// TargetFolderPath and TargetSpecificFolder are stored separately, so a path can be held
        /// while the flag is false, and neither property checks the other.
        /// </summary>
        string TargetFolderPath_GetXml;
        bool TargetSpecificFolder_GetXml;
        string sapHost_GetXml;

        //added for adding mail Items
        string MailItemSettings_GetXml;
        //added for multiple list
        bool multipleList_GetXml;
        /// <summary>
        /// Both start as null; TemplateName and TaskDescription return null rather than an empty
        /// string when they were never set.
        /// </summary>
        string templateName_GetXml, taskDescription_GetXml;


        /// <summary>
        /// Plain pass-through: the getter returns the field and the setter stores the value exactly
        /// as given, including null or an empty string, and every property below follows the same
        /// pattern.
        /// </summary>
        public string TaskType
        {
            get
            {
                return taskType_GetXml;
            }
            set
            {
                taskType_GetXml = value;
            }
        }
        /// <summary>
        /// URLs are kept as raw strings and are never parsed into Uri objects here, so malformed
        /// text is stored and returned unchanged and any validation must happen before or after.
        /// </summary>
        public string DestinationUrl
        {
            get
            {
                return destinationUrl_GetXml;
            }
            set
            {
                destinationUrl_GetXml = value;
            }
        }
        /// <summary>
        /// For each endpoint only the authentication type, the credential type and the user name
        /// strings are held; the class has no password member.
        /// </summary>
        public string DestSPAuthenticationType
        {
            get
            {
                return destSPAuthenticationtype_GetXml;
            }
            set
            {
                destSPAuthenticationtype_GetXml = value;
            }
        }

        public string DestWndUserName
        {
            get
            {
                return destWndUserName_GetXml;
            }
            set
            {
                destWndUserName_GetXml = value;
            }
        }
        public string WndCredType
        {
            get
            {
                return wndCredType_GetXml;
            }
            set
            {
                wndCredType_GetXml = value;
            }
        }
        /// <summary>
        /// The number is stored as given, with no range check, so negative or unexpected provider
        /// values are kept and returned as they are.
        /// </summary>
        public Int32 DataSourceProvider
        {
            get
            {
                return dataSourceProvider_GetXml;
            }
            set
            {
                dataSourceProvider_GetXml = value;
            }
        }

        public string DataSource
        {
            get
            {
                return dataSource_GetXml;
            }
            set
            {
                dataSource_GetXml = value;
            }
        }
        public string OdbcDriver
        {
            get
            {
                return odbcDriver_GetXml;
            }
            set
            {
                odbcDriver_GetXml = value;
            }
        }
        public string DbAuthType
        {
            get
            {
                return dbAuthType_GetXml;
            }
            set
            {
                dbAuthType_GetXml = value;
            }
        }
        public string DbUserName
        {
            get
            {
                return dbUserName_GetXml;
            }
            set
            {
                dbUserName_GetXml = value;
            }
        }
        public string DataBaseName
        {
            get
            {
                return databaseName_GetXml;
            }
            set
            {
                databaseName_GetXml = value;
            }
        }
        public string TableName
        {
            get
            {
                return tableName_GetXml;
            }
            set
            {
                tableName_GetXml = value;
            }
        }
        /// <summary>
        /// Source-side settings mirror the destination ones above: URL, authentication type, user
        /// name and credential type, each held as a separate string.
        /// </summary>
        public string SrcSPUrl
        {
            get
            {
                return srcSPUrl_GetXml;
            }
            set
            {
                srcSPUrl_GetXml = value;
            }
        }
        public string SrcSpAuthType
        {
            get
            {
                return srcSpAuthType_GetXml;
            }
            set
            {
                srcSpAuthType_GetXml = value;
            }
        }

        public string SrcWndUserName
        {
            get
            {
                return srcWndUserName_GetXml;
            }
            set
            {
                srcWndUserName_GetXml = value;
            }
        }
        public string SrcWndCredType
        {
            get
            {
                return srcWndCredType_GetXml;
            }
            set
            {
                srcWndCredType_GetXml = value;
            }
        }

        public string DestList
        {
            get
            {
                return destList_GetXml;
            }
            set
            {
                destList_GetXml = value;
            }
        }

        public string ListCreated
        {
            get
            {
                return listCreated_GetXml;
            }
            set
            {
                listCreated_GetXml = value;
            }
        }

        /// <summary>
        /// lstTemplateType keeps a lower-case name, unlike its neighbours, so callers must use that
        /// exact spelling.
        /// </summary>
        public string lstTemplateType
        {
            get
            {
                return lstTemplateType_GetXml;
            }
            set
            {
                lstTemplateType_GetXml = value;
            }
        }
        public string SrcList
        {
            get
            {
                return srcList_GetXml;
            }
            set
            {
                srcList_GetXml = value;
            }
        }
        public string QueryType
        {
            get
            {
                return queryType_GetXml;
            }
            set
            {
                queryType_GetXml = value;
            }
        }
        /// <summary>
        /// The select text is returned word for word; this class neither parses it nor checks that
        /// it matches QueryType.
        /// </summary>
        public string SelectStatement
        {
            get
            {
                return selectStatement_GetXml;
            }
            set
            {
                selectStatement_GetXml = value;
            }
        }
        /// <summary>
        /// Held as a single string; any structure inside it is left to callers to interpret, as
        /// with PublishOverwriteConditions, ItemFilterSettings and MailItemSettings.
        /// </summary>
        public string OverWriteConditions
        {
            get
            {
                return overWriteConditions_GetXml;
            }
            set
            {
                overWriteConditions_GetXml = value;
            }
        }


        public string RdbDestination
        {
            get
            {
                return rdbDestination_GetXml;
            }
            set
            {
                rdbDestination_GetXml = value;
            }
        }

        public string RdbPublish
        {
            get
            {
                return rdbPublish_GetXml;
            }
            set
            {
                rdbPublish_GetXml = value;
            }
        }

        /// <summary>
        /// The publish settings form a third group alongside destination and source, again with the
        /// authentication type, credential type and user name kept as separate strings.
        /// </summary>
        public string PublishUrl
        {
            get
            {
                return publishUrl_GetXml;
            }
            set
            {
                publishUrl_GetXml = value;
            }
        }

        public string PublishListName
        {
            get
            {
                return publishListName_GetXml;
            }
            set
            {
                publishListName_GetXml = value;
            }
        }
        public string PublishFileName
        {
            get
            {
                return publishFileName_GetXml;
            }
            set
            {
                publishFileName_GetXml = value;
            }
        }

        public string PublishFileFormat
        {
            get
            {
                return publishFileFormat_GetXml;
            }
            set
            {
                publishFileFormat_GetXml = value;
            }
        }

        public string PublishWndCredType
        {
            get
            {
                return publishWndCredType_GetXml;
            }
            set
            {
                publishWndCredType_GetXml = value;
            }
        }

        public string PublishOverwriteConditions
        {
            get
            {
                return publishOverwriteConditions_GetXml;
            }
            set
            {
                publishOverwriteConditions_GetXml = value;
            }
        }
        public string PublishAuthType
        {
            get
            {
                return publishAuthType_GetXml;
            }
            set
            {
                publishAuthType_GetXml = value;
            }
        }
        public string PublishUserName
        {
            get
            {
                return publishUserName_GetXml;
            }
            set
            {
                publishUserName_GetXml = value;
            }
        }
        public bool AutoSync
        {
            get
            {
                return autoSync_GetXml;
            }
            set
            {
                autoSync_GetXml = value;
            }
        }
        public bool ExportChecked
        {
            get
            {
                return exportChecked_GetXml;
            }
            set
            {
                exportChecked_GetXml = value;
            }
        }

        /// <summary>
        /// ExportPath is kept even when ExportChecked is false; the two values are not tied
        /// together here.
        /// </summary>
        public string ExportPath
        {
            get
            {
                return exportPath_GetXml;
            }
            set
            {
                exportPath_GetXml = value;
            }
        }
        public string CompleteAction
        {
            get
            {
                return completeAction_GetXml;
            }
            set
            {
                completeAction_GetXml = value;
            }
        }
        public string AdName
        {
            get
            {
                return adName_GetXml;
            }
            set
            {
                adName_GetXml = value;
            }
        }
        /// <summary>
        /// Reads and writes adUserName_GetXml; the property and its field are spelled differently,
        /// so search for both names when tracing this value.
        /// </summary>
        public string AdUserNam
        {
            get
            {
                return adUserName_GetXml;
            }
            set
            {
                adUserName_GetXml = value;
            }
        }

        public bool PerformAdd
        {
            get
            {
                return performAdd_GetXml;
            }
            set
            {
                performAdd_GetXml = value;
            }
        }
        public bool PerformUpdate
        {
            get
            {
                return performUpdate_GetXml;
            }
            set
            {
                performUpdate_GetXml = value;
            }
        }
        public bool PerformDelete
        {
            get
            {
                return performDelete_GetXml;
            }
            set
            {
                performDelete_GetXml = value;
            }
        }
        /// <summary>
        /// Stored as one opaque string; any encoding of the individual filters inside it is decided
        /// by whoever sets it.
        /// </summary>
        public string ItemFilterSettings
        {
            get
            {
                return itemFilterSettings_GetXml;
            }
            set
            {
                itemFilterSettings_GetXml = value;
            }
        }
        public string SelectedFolderOption
        {
            get
            {
                return selectedFolderOption_GetXml;
            }
            set
            {
                selectedFolderOption_GetXml = value;
            }
        }
        /////Added for Mail Items
        public string MailItemSettings
        {
            get
            {
                return MailItemSettings_GetXml;
            }
            set
            {
                MailItemSettings_GetXml = value;
            }
        }
        /// <summary>
        /// A flag only: DestList and SrcList each still hold a single string, so this class keeps
        /// no collection of list names.
        /// </summary>
        public bool MultipleList
        {
            get
            {
                return multipleList_GetXml;
            }
            set
            {
                multipleList_GetXml = value;
            }
        }
        public string TemplateName
        {
            get
            {
                return templateName_GetXml;
            }
            set
            {
                templateName_GetXml = value;
            }

        }
        public string TaskDescription
        {
            get
            {
                return taskDescription_GetXml;
            }
            set
            {
                taskDescription_GetXml = value;
            }

        }

        /////Added For Email Migration
        public string MailBoxType
        {
            get
            {
                return MailBoxType_GetXml;
            }
            set
            {
                MailBoxType_GetXml = value;
            }
        }

        /// <summary>
        /// Returns the stored path as given; nothing here checks it against MailBoxType or
        /// TargetSpecificFolder.
        /// </summary>
        public string TargetFolderPath
        {
            get
            {
                return TargetFolderPath_GetXml;
            }
            set
            {
                TargetFolderPath_GetXml = value;
            }
        }

        public bool TargetSpecificFolder
        {
            get
            {
                return TargetSpecificFolder_GetXml;
            }
            set
            {
                TargetSpecificFolder_GetXml = value;
            }
        }
        /// <summary>
        /// SAPHost reads and writes sapHost_GetXml and, like the other strings, is null until it is
        /// set.
        /// </summary>
        public string SAPHost
        {
            get
            {
                return sapHost_GetXml;
            }
            set
            {
                sapHost_GetXml = value;
            }
        }
    }
}
