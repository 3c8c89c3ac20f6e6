#region All References
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Net.NetworkInformation;
using System.Net;
using System.Collections;
using Pelvera.Common.Logger;
using Microsoft.Exchange.WebServices.Data;
using System.Security.Cryptography.X509Certificates;
using Microsoft.SharePoint.Client;
using System.Net.Security;
using Folder = Microsoft.Exchange.WebServices.Data.Folder;
using Form = System.Windows.Forms.Form;
using File = System.IO.File;
using System.Xml.Serialization;
using Microsoft.SharePoint.Client.Taxonomy;
using  System.Xml.Linq;
using System.Collections.ObjectModel;
#endregion

namespace TaskRunner
{
    public partial class frmTaskRunner : Form
    {
        public int lstTemplateType(string selectTemplate)
        {
            int templateID = 0;
            switch (selectTemplate)
            {
                case "GenericList":
                    templateID = 100;
                    break;
                case "Announcements":
                    templateID = 104;
                    break;
                case "Contacts":
                    templateID = 105;
                    break;
                case "Tasks":
                    templateID = 107;
                    break;
                default:
                    templateID = 100;
                    break;
            }
            return templateID;
        }

        private bool ValidateServerCertificate( object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors sslPolicyErrors )
        {
            return sslPolicyErrors == SslPolicyErrors.None;
        }

        private string getAppDataFolderLocation()
        {
            string appDataFolder = string.Empty;
            string adfolder = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
            if (!Directory.Exists(adfolder))
            {
                Directory.CreateDirectory(adfolder);
            }
            string fileName = string.Format(@"{0}\settings.xml", adfolder);
            if (!File.Exists(fileName))
            {
                appDataFolder = string.Format(@"{0}\{1}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x");
            }
            else
            {
                XDocument xdoc = XDocument.Load(fileName);
                IEnumerable<XElement> nodes = xdoc.Descendants("AppdataFolder");
                foreach (XElement node in nodes)
                {
                    try
                    {
                        appDataFolder = string.Format(@"{0}", node.Element("Location").Value);
                    }
                    catch (Exception ex)
                    {
                        AlertHandler.GetInstance().WriteToLog("SPToDataSource", "AppDataFolderRead", ex.Message);
                    }
                }
            }
            historyPath = string.Format(@"{0}\{1}\{2}", appDataFolder, "TaskHistory", taskId);
            return historyPath;

        }
        
        /// <summary>
        /// Converts a row value to the column's type, to go to the statement as a command parameter;
        /// a value that does not convert goes as its text.
        /// </summary>
        public object ConvertValueToDbtype(string fieldValue, string dbfldType)
        {
            object value = fieldValue;
            try
            {
                switch (dbfldType)
                {
                    case "System.Int64":
                        if (fieldValue == null)
                            value = System.Data.SqlTypes.SqlInt64.Null;
                        else
                        {
                            if (fieldValue.Contains(","))
                                fieldValue = fieldValue.Replace(",", "");
                            if (fieldValue.Contains("."))
                                fieldValue = fieldValue.Substring(0, fieldValue.IndexOf("."));
                            value = Int64.Parse(fieldValue);
                        }
                        break;
                    case "System.Byte[]":
                        if (fieldValue == null)
                            value = System.Data.SqlTypes.SqlBytes.Null;
                        else
                        {
                            value = Encoding.ASCII.GetBytes(fieldValue);
                        }
                        break;
                    case "System.Boolean":
                        if (fieldValue == null)
                            value = System.Data.SqlTypes.SqlBoolean.Null;
                        else
                        {
                            if (fieldValue.ToLower() == "yes")
                                fieldValue = "true";
                            if (fieldValue.ToLower() == "no")
                                fieldValue = "false";
                            if (fieldValue.ToLower() == "1")
                                fieldValue = "true";
                            if (fieldValue.ToLower() == "0")
                                fieldValue = "false";
                            value = Boolean.Parse(fieldValue);
                        }
                        break;
                    case "System.DateTime":
                        if (fieldValue == null)
                            value = System.Data.SqlTypes.SqlDateTime.Null;
                        else
                        {
                            value = Convert.ToDateTime(fieldValue, CultureInfo.InvariantCulture);
                        }
                        break;
                    case "System.DateTimeOffset":
                        if (fieldValue == null)
                            value = System.Data.SqlTypes.SqlDateTime.Null;
                        else
                        {
                            value = Convert.ToDateTime(fieldValue, CultureInfo.InvariantCulture);
                        }
                        break;
                    case "System.Decimal":
                        if (fieldValue == null)
                            value = System.Data.SqlTypes.SqlDecimal.Null;
                        else
                        {
                            if (fieldValue.Contains(","))
                                fieldValue = fieldValue.Replace(",", "");
                            value = Decimal.Parse(fieldValue);
                        }
                        break;
                    case "System.Double":
                        if (fieldValue == null)
                            value = System.Data.SqlTypes.SqlDouble.Null;
                        else
                        {
                            if (fieldValue.Contains(","))
                                fieldValue = fieldValue.Replace(",", "");
                            value = Double.Parse(fieldValue);
                        }
                        break;
                    case "System.Int32":
                        if (fieldValue == null)
                            value = System.Data.SqlTypes.SqlInt32.Null;
                        else
                        {
                            if (fieldValue.Contains(","))
                                fieldValue = fieldValue.Replace(",", "");
                            if (fieldValue.Contains("."))
                                fieldValue = fieldValue.Substring(0, fieldValue.IndexOf("."));
                            value = Int32.Parse(fieldValue);
                        }
                        break;
                    case "System.Single":
                        if (fieldValue == null)
                            value = System.Data.SqlTypes.SqlSingle.Null;
                        else
                        {
                            value = Single.Parse(fieldValue);
                        }
                        break;
                    case "System.Int16":
                        if (fieldValue == null)
                            value = System.Data.SqlTypes.SqlInt16.Null;
                        else
                        {
                            if (fieldValue.Contains(","))
                                fieldValue = fieldValue.Replace(",", "");
                            if (fieldValue.Contains("."))
                                fieldValue = fieldValue.Substring(0, fieldValue.IndexOf("."));
                            value = Int16.Parse(fieldValue);
                        }
                        break;
                    case "System.TimeSpan":
                        if (fieldValue == null)
                            value = TimeSpan.Zero;
                        else
                        {
                            value = TimeSpan.Parse(fieldValue);
                        }
                        break;
                    case "System.Byte":
                        if (fieldValue == null)
                            value = System.Data.SqlTypes.SqlByte.Null;
                        else
                        {
                            value = Byte.Parse(fieldValue);
                        }
                        break;
                    case "System.Guid":
                        if (fieldValue == null)
                            value = System.Data.SqlTypes.SqlGuid.Null;
                        else
                        {
                            value = Guid.Parse(fieldValue);
                        }
                        break;
                    default:
                        if (fieldValue == null)
                            value = System.Data.SqlTypes.SqlString.Null;
                        else
                        {
                            value = fieldValue;
                        }
                        break;
                }
            }
            catch (Exception exc)
            {
                EDCHandler obj = EDCHandler.GetInstance(logFolder);
                AlertHandler.GetInstance().ErrorLogPath = logFolder + @"\ErrorLog";
                AlertHandler.GetInstance().WriteToLog("taskrunnerform", "ConvertValueToDbType", exc.Message);

            }

            return value;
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
                parameter.ParameterName = (command is System.Data.SqlClient.SqlCommand ? "@p" : "p") + (i + 1);
                parameter.Value = values[i] is System.Data.SqlTypes.INullable && ((System.Data.SqlTypes.INullable)values[i]).IsNull ? DBNull.Value : values[i];
                command.Parameters.Add(parameter);
            }
        }

        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams cp = base.CreateParams;
                cp.ClassStyle = cp.ClassStyle | 0x200;
                return cp;
            }
        }

        static WebProxy GetProxy()
        {
            WebProxy wp = WebProxy.GetDefaultProxy();
            if ( wp.Address != null )
            {
                wp.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
                WebRequest.DefaultWebProxy = new WebProxy( wp.Address, wp.BypassProxyOnLocal, wp.BypassList, wp.Credentials );
            }
            return wp;
        }

        private static bool isPuplicFolder( string folderName )
        {
            return true;
        }

        private LogicalOperator ConvertToConditionType( string ConditionType )
        {
            switch ( ConditionType.ToLower() )
            {
                case "and":
                    return LogicalOperator.And;

                case "or":
                    return LogicalOperator.Or;
                
                default:
                    return LogicalOperator.And;
            }
        }

        private Collection<Folder> AddSubFolders( Folder parentFolder, Collection<Folder> folderlist )
        {
            try
            {
                FolderView view = new FolderView( Int32.MaxValue );
                FindFoldersResults results = parentFolder.FindFolders( view );
                foreach ( Folder childFolders in results.Folders )
                {
                    try
                    {
                        folderlist.Add( childFolders );
                        if ( childFolders.FindFolders( view ).TotalCount > 0 )
                        {
                            AddSubFolders( childFolders, folderlist );
                        }
                    }
                    catch ( Exception subFolderErr )
                    {
                        AlertHandler.GetInstance().ErrorLogPath = logFolder + @"\ErrorLog";
                        AlertHandler.GetInstance().WriteToLog( "taskrunnerform", "AddSubFolders_childFolders", subFolderErr.Message );
                    }
                }
            }
            catch ( Exception folderErr )
            {
                AlertHandler.GetInstance().ErrorLogPath = logFolder + @"\ErrorLog";
                AlertHandler.GetInstance().WriteToLog( "taskrunnerform", "AddSubFolders", folderErr.Message );
            }
            return folderlist;
        }

        private Collection<Folder> GetSubFolders( Folder parentFolder, Collection<Folder> folderlist, SearchFilter.SearchFilterCollection searchFolderCondition )
        {
            try
            {
                FolderView view = new FolderView( Int32.MaxValue );
                FindFoldersResults results = parentFolder.FindFolders( searchFolderCondition, view );
                foreach ( Folder childFolders in results.Folders )
                {
                    try
                    {
                        folderlist.Add( childFolders );
                        if ( childFolders.FindFolders( view ).TotalCount > 0 )
                        {
                            GetSubFolders( childFolders, folderlist, searchFolderCondition );
                        }
                    }
                    catch ( Exception subFolderErr )
                    {
                        AlertHandler.GetInstance().ErrorLogPath = logFolder + @"\ErrorLog";
                        AlertHandler.GetInstance().WriteToLog( "taskrunnerform", "GetSubFolders_childFolders", subFolderErr.Message );
                    }
                }
            }
            catch ( Exception folderErr )
            {
                AlertHandler.GetInstance().ErrorLogPath = logFolder + @"\ErrorLog";
                AlertHandler.GetInstance().WriteToLog( "taskrunnerform", "GetSubFolders", folderErr.Message );
            }
            return folderlist;
        }

        private ExchangeVersion ConvertToExchangeVersion( string serverVersion )
        {
            switch ( serverVersion.ToLower() )
            {
                case "exchange 2010":
                    return ExchangeVersion.Exchange2010_SP2;
                case "exchange 2013":
                    return ExchangeVersion.Exchange2013;
                case "exchange 2007":
                    return ExchangeVersion.Exchange2007_SP1;
                default:
                    return ExchangeVersion.Exchange2010;
            }
        }

        private WellKnownFolderName ConvertToWellKnownFolderName( string folderType )
        {
            switch ( folderType.ToLower() )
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

        private bool ValidateServerCertificate1( object sender, System.Security.Cryptography.X509Certificates.X509Certificate certificate, System.Security.Cryptography.X509Certificates.X509Chain chain, System.Net.Security.SslPolicyErrors sslPolicyErrors )
        {
            return sslPolicyErrors == System.Net.Security.SslPolicyErrors.None;
        }
    }
}
