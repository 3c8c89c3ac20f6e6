using Microsoft.Exchange.WebServices.Data;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Data.Odbc;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Diagnostics.Eventing.Reader;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Windows.Forms;
using System.Xml.Linq;

namespace ExternalConnector
{
    public partial class TempTaskRunner : Form
    {

        #region Methods

        private void DeleteExportFolderItems()
        {
            try
            {
                string appDataFolder = string.Empty;
                string appDataFolderPath = string.Format(@"{0}\{1}\{2}\{3}\{4}",
                    Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera",
                    "ExternalDataConnector", "2x", "Config");
                if (!(Directory.Exists(appDataFolderPath)))
                {
                    Directory.CreateDirectory(appDataFolderPath);
                }
                string settingsFilePath = string.Format(@"{0}\settings.xml", appDataFolderPath);
                if (!(File.Exists(settingsFilePath)))
                {
                    appDataFolder = string.Format(@"{0}\{1}\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "Export");
                }
                else
                {
                    XDocument xDoc = XDocument.Load(settingsFilePath);
                    IEnumerable<XElement> nodes = xDoc.Descendants("AppdataFolder");
                    foreach (XElement node in nodes)
                    {
                        try
                        {
                            appDataFolder = string.Format(@"{0}\{1}", node.Element("Location").Value, "Export");
                        }
                        catch (Exception ex)
                        {
                            ExceptionLogger.GetExceptionLogger().WriteToLog("PublishFile", "AppDataFolderRead", ex.Message);
                        }
                    }
                }
                if (Directory.Exists(appDataFolder))
                {
                    DirectoryInfo directory = new DirectoryInfo(appDataFolder);
                    foreach (FileInfo file in directory.GetFiles())
                    {
                        try
                        {
                            file.Delete();
                        }
                        catch (Exception ex)
                        {
                            ExceptionLogger.GetExceptionLogger().ErrorLogPath = logFolder + @"\ErrorLog";
                            ExceptionLogger.GetExceptionLogger().WriteToLog("temptaskrunner", "DeleteExportFolderItems_foreach", ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionLogger.GetExceptionLogger().ErrorLogPath = logFolder + @"\ErrorLog";
                ExceptionLogger.GetExceptionLogger().WriteToLog("taskrunnerform", "DeleteExportFolderItems", ex.Message);
            }
        }

        private static WebProxy GetTestProxyFromRegistry()
        {
            WebProxy proxy = WebProxy.GetDefaultProxy();
            if (proxy.Address != null)
            {
                proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                WebRequest.DefaultWebProxy = new WebProxy(proxy.Address, proxy.BypassProxyOnLocal, proxy.BypassList, proxy.Credentials);
            }
            return proxy;
        }

        /// <summary>
        /// Getting task history path under the appdata folder from settings
        /// </summary>
        private string GetAppDataFolderForHistory()
        {
            string appDataFolder = string.Empty;
            string appDataFolderPath = string.Format(@"{0}\{1}\{2}\{3}\{4}",
                Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera",
                "ExternalDataConnector", "2x", "Config");
            if (!(Directory.Exists(appDataFolderPath)))
            {
                Directory.CreateDirectory(appDataFolderPath);
            }
            string settingsFilePath = string.Format(@"{0}\settings.xml", appDataFolderPath);
            if (!(File.Exists(settingsFilePath)))
            {
                appDataFolder = string.Format(@"{0}\{1}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x");
            }
            else
            {
                XDocument xDoc = XDocument.Load(settingsFilePath);
                IEnumerable<XElement> nodes = xDoc.Descendants("AppdataFolder");
                foreach (XElement node in nodes)
                {
                    try
                    {
                        appDataFolder = string.Format(@"{0}", node.Element("Location").Value);
                    }
                    catch (Exception ex)
                    {
                        ExceptionLogger.GetExceptionLogger().WriteToLog("SPToDataSource", "AppDataFolderRead", ex.Message);
                    }
                }
            }
            historyPath = string.Format(@"{0}\{1}\{2}\{3}", appDataFolder, "RunnowTasks", _TaskName, "TaskHistory");
            return historyPath;
        }

        /// <summary>
        /// Converts a row value to the column's type, to go to the statement as a command parameter;
        /// a value that does not convert goes as its text.
        /// </summary>
        public object ConvertValueToDbtype(string fieldValue, string dbfldType)
        {
            object strFldVal = fieldValue;
            try
            {
                switch (dbfldType)
                {
                    case "System.Int64":
                        {
                            if (fieldValue == null)
                            {
                                strFldVal = SqlInt64.Null;
                            }
                            else
                            {
                                if (fieldValue.Contains(","))
                                {
                                    fieldValue = fieldValue.Replace(",", "");
                                }
                                if (fieldValue.Contains("."))
                                {
                                    fieldValue = fieldValue.Substring(0, fieldValue.IndexOf("."));
                                }
                                strFldVal = (Convert.ToInt64(fieldValue));
                            }
                        }
                        break;
                    case "System.Byte[]":
                        {
                            if (fieldValue == null)
                            {
                                strFldVal = SqlBytes.Null;
                            }
                            else
                            {
                                strFldVal = System.Text.Encoding.ASCII.GetBytes(fieldValue);
                            }
                        }
                        break;
                    case "System.Boolean":
                        {
                            if (fieldValue == null)
                            {
                                strFldVal = SqlBoolean.Null;
                            }
                            else
                            {
                                if (fieldValue.ToLower() == "yes")
                                {
                                    fieldValue = "true";
                                }
                                if (fieldValue.ToLower() == "no")
                                {
                                    fieldValue = "false";
                                }
                                if (fieldValue.ToLower() == "1")
                                {
                                    fieldValue = "true";
                                }
                                if (fieldValue.ToLower() == "0")
                                {
                                    fieldValue = "false";
                                }
                                strFldVal = (Convert.ToBoolean(fieldValue));
                            }
                        }
                        break;
                    case "System.DateTime":
                        {
                            if (fieldValue != null)
                            {
                                strFldVal = Convert.ToDateTime(fieldValue, System.Globalization.CultureInfo.InvariantCulture);
                            }
                            else
                            {
                                strFldVal = SqlDateTime.Null;
                            }
                        }
                        break;
                    case "System.DateTimeOffset":
                        {
                            if (fieldValue == null)
                            {
                                strFldVal = SqlDateTime.Null;
                            }
                            else
                            {
                                strFldVal = Convert.ToDateTime(fieldValue, System.Globalization.CultureInfo.InvariantCulture);
                            }
                        }
                        break;
                    case "System.Decimal":
                        {
                            if (fieldValue == null)
                            {
                                strFldVal = SqlDecimal.Null;
                            }
                            else
                            {
                                if (fieldValue.Contains(","))
                                {
                                    fieldValue = fieldValue.Replace(",", "");
                                }
                                strFldVal = (Convert.ToDecimal(fieldValue));
                            }
                        }
                        break;
                    case "System.Double":
                        {
                            if (fieldValue == null)
                            {
                                strFldVal = SqlDouble.Null;
                            }
                            else
                            {
                                if (fieldValue.Contains(","))
                                {
                                    fieldValue = fieldValue.Replace(",", "");
                                }
                                strFldVal = (Convert.ToDouble(fieldValue));
                            }
                        }
                        break;
                    case "System.Int32":
                        {
                            if (fieldValue == null)
                            {
                                strFldVal = SqlInt32.Null;
                            }
                            else
                            {
                                if (fieldValue.Contains(","))
                                {
                                    fieldValue = fieldValue.Replace(",", "");
                                }
                                if (fieldValue.Contains("."))
                                {
                                    fieldValue = fieldValue.Substring(0, fieldValue.IndexOf("."));
                                }
                                strFldVal = (Convert.ToInt32(fieldValue));
                            }
                        }
                        break;
                    case "System.Single":
                        {
                            if (fieldValue == null)
                            {
                                strFldVal = SqlSingle.Null;
                            }
                            else
                            {
                                strFldVal = (Convert.ToSingle(fieldValue));
                            }
                        }
                        break;
                    case "System.Int16":
                        {
                            if (fieldValue == null)
                            {
                                strFldVal = SqlInt16.Null;
                            }
                            else
                            {
                                if (fieldValue.Contains(","))
                                {
                                    fieldValue = fieldValue.Replace(",", "");
                                }
                                if (fieldValue.Contains("."))
                                {
                                    fieldValue = fieldValue.Substring(0, fieldValue.IndexOf("."));
                                }
                                strFldVal = (Convert.ToInt16(fieldValue));
                            }
                        }
                        break;
                    case "System.TimeSpan":
                        {
                            if (fieldValue == null)
                            {
                                strFldVal = new TimeSpan();
                            }
                            else
                            {
                                strFldVal = (TimeSpan.Parse(fieldValue));
                            }
                        }
                        break;
                    case "System.Byte":
                        {
                            if (fieldValue == null)
                            {
                                strFldVal = SqlByte.Null;
                            }
                            else
                            {
                                strFldVal = (Convert.ToByte(fieldValue));
                            }
                        }
                        break;
                    case "System.Guid":
                        {
                            if (fieldValue == null)
                            {
                                strFldVal = SqlGuid.Null;
                            }
                            else
                            {
                                strFldVal = new Guid(fieldValue);
                            }
                        }
                        break;
                    default:
                        {
                            if (fieldValue == null)
                            {
                                strFldVal = SqlString.Null;
                            }
                            else
                            {
                                strFldVal = fieldValue;
                            }
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                ExceptionLogger.GetExceptionLogger().ErrorLogPath = logFolder + @"\ErrorLog";
                ExceptionLogger.GetExceptionLogger().WriteToLog("TempTaskRunner", "ConvertValueToDbType", ex.Message);
            }
            return strFldVal;
        }

        /// <summary>
        /// Records a row value for the statement and returns its placeholder: "@pN" for SQL Server,
        /// ":pN" for Oracle, "?" for ODBC.
        /// </summary>
        private static string Placeholder(List<object> values, object value, string marker)
        {
            values.Add(value);
            return marker == "?" ? marker : marker + "p" + values.Count;
        }

        /// <summary>
        /// Adds the recorded row values to the command as its parameters, in order; a null value goes as DBNull.
        /// </summary>
        private static void AddDbParameters(IDbCommand command, List<object> values)
        {
            for (int i = 0; i < values.Count; i++)
            {
                IDbDataParameter parameter = command.CreateParameter();
                parameter.ParameterName = (command is SqlCommand ? "@p" : "p") + (i + 1);
                parameter.Value = values[i] is INullable && ((INullable)values[i]).IsNull ? DBNull.Value : values[i];
                command.Parameters.Add(parameter);
            }
        }

        protected override CreateParams CreateParams
        {
            get
            {
                const int CP_NOCLOSE_BUTTON = 0x200;
                CreateParams myCp = base.CreateParams;
                myCp.ClassStyle = myCp.ClassStyle | CP_NOCLOSE_BUTTON;
                return myCp;
            }
        }

        private static bool ValidateServerCertificate(string hostName)
        {
            return true;
        }

        private LogicalOperator GetOperatorType(string operator_type)
        {
            switch (operator_type.ToLower())
            {
                case "and":
                    return LogicalOperator.And;
                case "or":
                    return LogicalOperator.Or;
                default:
                    return LogicalOperator.And;
            }
        }

        #region FolderType
        private WellKnownFolderName GetFolderType(string folderType)
        {
            switch (folderType.ToLower())
            {
                case "publicfolders":
                case "publicfoldersrecursive":
                    return WellKnownFolderName.PublicFoldersRoot;
                case "messagefolders":
                case "messagefoldersrecursive":
                    return WellKnownFolderName.MsgFolderRoot;
                case "inbox":
                    return WellKnownFolderName.Inbox;
                case "drafts":
                    return WellKnownFolderName.Drafts;
                case "sentitems":
                    return WellKnownFolderName.SentItems;
                case "deleteditems":
                    return WellKnownFolderName.DeletedItems;
                case "contacts":
                    return WellKnownFolderName.Contacts;
                case "tasks":
                    return WellKnownFolderName.Tasks;
                case "calendar":
                    return WellKnownFolderName.Calendar;
                case "journal":
                    return WellKnownFolderName.Journal;
                case "junk":
                    return WellKnownFolderName.JunkEmail;
                case "search":
                    return WellKnownFolderName.SearchFolders;
                case "sync":
                    return WellKnownFolderName.SyncIssues;
                case "notes":
                    return WellKnownFolderName.Notes;
                default:
                    return WellKnownFolderName.MsgFolderRoot;
            }
        }
        #endregion FolderType

        private Collection<Folder> GetFilterSubFolders(Folder inputFolder, Collection<Folder> inputFolderCollection, SearchFilter.SearchFilterCollection searchInputData)
        {
            try
            {
                FolderView folderViewValue = new FolderView(Int32.MaxValue);
                FindFoldersResults findData = inputFolder.FindFolders(searchInputData, folderViewValue);
                foreach (var subInputFolder in findData.Folders)
                {
                    try
                    {
                        inputFolderCollection.Add(subInputFolder);
                        if (subInputFolder.FindFolders(folderViewValue).TotalCount > 0)
                        {
                            GetFilterSubFolders(subInputFolder, inputFolderCollection, searchInputData);
                        }
                    }
                    catch (Exception ex)
                    {
                        ExceptionLogger.GetExceptionLogger().ErrorLogPath = logFolder + @"\ErrorLog";
                        ExceptionLogger.GetExceptionLogger().WriteToLog("TempTaskRunner", "GetFilterSubFOlders_foreach", ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionLogger.GetExceptionLogger().ErrorLogPath = logFolder + @"\ErrorLog";
                ExceptionLogger.GetExceptionLogger().WriteToLog("TempTaskRunner", "GetFilterSubFOlders", ex.Message);
            }
            return inputFolderCollection;
        }
        #endregion Methods
    }
}
