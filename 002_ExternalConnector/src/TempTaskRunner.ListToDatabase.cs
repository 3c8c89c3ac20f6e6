using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using System.Data.OracleClient;
using System.Data.Odbc;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using System.ServiceModel;
using System.Xml.Linq;
using Microsoft.SharePoint.Client;
using System.Security;
using System.Net;
using Microsoft.SharePoint.Client.Taxonomy;
using System.Reflection;
using Microsoft.Exchange.WebServices;
using Microsoft.Win32;
using System.Xml.Schema;
using System.Management.Automation;
using System.Web.Services;
using Pelvera.ReportServices;

namespace ExternalConnector
{
    public partial class TempTaskRunner : System.Windows.Forms.Form
    {
        #region GetXmlDetailsFunctions

        private void fetchItemCollection(List<ColumnMapping> columnMappings, GetXmlDetails taskDetails)
        {
            bool Authenticationstatus = true;
            int DSProvider = 0;
            try
            {
                ClientContext cc = null;
                List list = null;
                string dbConnectionString = string.Empty;
                string strySQl = string.Empty;
                if (progressBar.InvokeRequired)
                {
                    progressBar.Invoke(new MethodInvoker(delegate()
                    {
                        progressBar.Style = ProgressBarStyle.Marquee;
                    }));
                    progressBar.Invoke(new MethodInvoker(delegate()
                    {
                        progressBar.MarqueeAnimationSpeed = 30;
                    }));
                    lblStatus.Invoke(new MethodInvoker(delegate()
                    {
                        lblStatus.Text = "Fetching records...";
                    }));
                }
                else
                {
                    progressBar.Style = ProgressBarStyle.Marquee;
                    progressBar.MarqueeAnimationSpeed = 30;
                    lblStatus.Text = "Fetching records...";
                }
                try
                {
                    if (taskDetails.DataSourceProvider == Convert.ToInt32(DataSource.MSSql))
                    {
                        try
                        {
                            Authenticationstatus = true;
                            if (taskDetails.DbAuthType.ToLower() == "windowsauthentication")
                            {
                                dbConnectionString = string.Format("Data Source={0}; Initial Catalog={1}; Integrated Security=True;", taskDetails.DataSource, taskDetails.DataBaseName);
                                if (taskDetails.DataSourceProvider == Convert.ToInt32(DataSource.Oracle))
                                {
                                    dbConnectionString = string.Format("Data Source={0}; Integrated Security=yes;", taskDetails.DataSource);
                                }
                            }
                            else if (taskDetails.DbAuthType.ToLower() == "sqlauthentication")
                            {
                                ProfileManager pm = new ProfileManager();
                                NetworkCredential dbNetcred = (NetworkCredential)pm.GetNetworkCredential(taskDetails.DbUserName);
                                dbConnectionString = new SqlConnectionStringBuilder { DataSource = taskDetails.DataSource, InitialCatalog = taskDetails.DataBaseName, UserID = dbNetcred.UserName, Password = dbNetcred.Password }.ConnectionString;
                                if (taskDetails.DataSourceProvider == Convert.ToInt32(DataSource.Oracle))
                                {
                                    dbConnectionString = string.Format("Data Source={0}; User ID={2}; Password={3};", taskDetails.DataSource, taskDetails.DataBaseName, dbNetcred.UserName, dbNetcred.Password);
                                }
                            }
                            strySQl = string.Format("select * from [{0}]", taskDetails.TableName);
                            if (strySQl.ToLower().Contains(@"[["))
                            {
                                strySQl = strySQl.Replace(@"[[", @"[");
                            }
                            if (strySQl.ToLower().Contains(@"]]"))
                            {
                                strySQl = strySQl.Replace(@"]]", @"]");
                            }
                        }
                        catch (Exception ex)
                        {
                            FennodexLoggerLib.Logger objLogger = FennodexLoggerLib.Logger.GetLogger();
                            objLogger.ErrorLogPath = logFolder + "\\ErrorLog";
                            objLogger.WriteToLog("LoadMappings", "LoadMappings_Index<=1", ex.Message);
                            return;
                        }
                    }
                    else if (taskDetails.DataSourceProvider == Convert.ToInt32(DataSource.Oracle))
                    {
                        try
                        {
                            Authenticationstatus = true;
                            if (taskDetails.DbAuthType.ToLower() == "windowsauthentication")
                            {
                                OracleConnectionStringBuilder dbBuilder = new OracleConnectionStringBuilder();
                                dbBuilder.DataSource = taskDetails.DataSource;
                                dbBuilder.IntegratedSecurity = true;
                                dbConnectionString = dbBuilder.ConnectionString;
                            }
                            else if (taskDetails.DbAuthType.ToLower() == "sqlauthentication")
                            {
                                ProfileManager pm = new ProfileManager();
                                NetworkCredential dbNetcred = (NetworkCredential)pm.GetNetworkCredential(taskDetails.DbUserName);
                                OracleConnectionStringBuilder dbBuilder = new OracleConnectionStringBuilder();
                                dbBuilder.DataSource = taskDetails.DataSource;
                                dbBuilder.IntegratedSecurity = false;
                                dbBuilder.UserID = dbNetcred.UserName;
                                dbBuilder.Password = dbNetcred.Password;
                                dbConnectionString = dbBuilder.ConnectionString;
                            }
                            strySQl = string.Format("select * from \"{0}\"", taskDetails.TableName);
                            if (strySQl.ToLower().Contains(@"[["))
                            {
                                strySQl = strySQl.Replace(@"[[", "\"");
                            }
                            if (strySQl.ToLower().Contains(@"]]"))
                            {
                                strySQl = strySQl.Replace(@"]]", "\"");
                            }
                            if (strySQl.ToLower().Contains(@"["))
                            {
                                strySQl = strySQl.Replace(@"[", "\"");
                            }
                            if (strySQl.ToLower().Contains(@"]"))
                            {
                                strySQl = strySQl.Replace(@"]", "\"");
                            }
                        }
                        catch (Exception ex)
                        {
                            FennodexLoggerLib.Logger objLogger = FennodexLoggerLib.Logger.GetLogger();
                            objLogger.ErrorLogPath = logFolder + "\\ErrorLog";
                            objLogger.WriteToLog("LoadMappings", "LoadMappings_Index<=1", ex.Message);
                            return;
                        }
                    }
                    else if (taskDetails.DataSourceProvider == Convert.ToInt32(DataSource.ODBC))
                    {
                        Authenticationstatus = true;
                        strySQl = string.Format("select * from [{0}]", taskDetails.TableName);
                        if (strySQl.ToLower().Contains(@"[["))
                        {
                            strySQl = strySQl.Replace(@"[[", @"[");
                        }
                        if (strySQl.ToLower().Contains(@"]]"))
                        {
                            strySQl = strySQl.Replace(@"]]", @"]");
                        }
                        dbConnectionString = ModifiedODBC(taskDetails.OdbcDriver, taskDetails);
                        //for excel and csv export using ODBC
                        if (taskDetails.OdbcDriver.ToLower().Contains(@"*.csv") || taskDetails.OdbcDriver.ToLower().Contains(@"*.xlsx") || taskDetails.OdbcDriver.ToLower().Contains(@"*.xls"))
                        {
                            Authenticationstatus = false;
                            if (taskDetails.OdbcDriver.ToLower().Contains(@"*.csv"))
                            {
                                DSProvider = 0;
                            }
                            if (taskDetails.OdbcDriver.ToLower().Contains(@"*.xlsx") || taskDetails.OdbcDriver.ToLower().Contains(@"*.xls"))
                            {
                                DSProvider = 1;
                            }
                        }
                    }
                    else if (taskDetails.DataSourceProvider == Convert.ToInt32(DataSource.Intranet))
                    {
                        Authenticationstatus = false;
                        DSProvider = 0;
                    }
                    else if (taskDetails.DataSourceProvider == Convert.ToInt32(DataSource.SNOW))
                    {
                        Authenticationstatus = false;
                        DSProvider = 1;
                    }

                    if (Authenticationstatus)
                    {
                        cc = new ClientContext(taskDetails.DestinationUrl);
                        if (taskDetails.DestSPAuthenticationType.ToLower() == "federatedauthentication")
                        {
                            cc.ExecutingWebRequest += (srcsender, eSrc) =>
                            {
                                eSrc.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                                eSrc.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                                foreach (Cookie cookies in coll)
                                {
                                    eSrc.WebRequestExecutor.WebRequest.CookieContainer.Add(cookies);
                                }
                            };
                        }
                        else if (taskDetails.DestSPAuthenticationType.ToLower() == "formsauthentication")
                        {
                            ProfileManager pm = new ProfileManager();
                            NetworkCredential fornsUserdetails = (NetworkCredential)pm.GetNetworkCredential(taskDetails.DestWndUserName);
                            cc.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                            cc.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(fornsUserdetails.UserName, fornsUserdetails.Password);
                        }
                        else if (taskDetails.DestSPAuthenticationType.ToLower() == "cloudauthentication")
                        {
                            ProfileManager pm = new ProfileManager();
                            NetworkCredential cloudCred = (NetworkCredential)pm.GetNetworkCredential(taskDetails.DestWndUserName);
                            SecureString password = new SecureString();
                            foreach (char c in cloudCred.Password)
                            {
                                password.AppendChar(c);
                            }
                            cc.Credentials = new SharePointOnlineCredentials(cloudCred.UserName, password);
                        }
                        else if (taskDetails.DestSPAuthenticationType.ToLower() == "windowsauthentication")
                        {
                            if (taskDetails.WndCredType.ToLower() == "default")
                            {
                                cc.Credentials = System.Net.CredentialCache.DefaultCredentials;
                            }
                            else
                            {
                                ProfileManager pm = new ProfileManager();
                                NetworkCredential WindowsUserdetails = (NetworkCredential)pm.GetNetworkCredential(taskDetails.DestWndUserName);
                                if (WindowsUserdetails.UserName.Contains("\\"))
                                {
                                    string[] array = WindowsUserdetails.UserName.Split('\\');
                                    cc.Credentials = new NetworkCredential(array[1], WindowsUserdetails.Password, array[0]);
                                }
                                else
                                {
                                    cc.Credentials = new NetworkCredential(WindowsUserdetails.UserName, WindowsUserdetails.Password);
                                }
                                #region Form based Authentication(SP 2013)

                                try
                                {
                                    cc.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>((objsender, obje) =>
                                    {
                                        obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                                    });
                                }
                                catch (Exception ex)
                                {
                                    FennodexLoggerLib.Logger objLogger = FennodexLoggerLib.Logger.GetLogger();

                                    objLogger.ErrorLogPath = logFolder + "\\ErrorLog";
                                    objLogger.WriteToLog("TempTaskRunner", "fetchItemCollection()", ex.Message);
                                }

                                #endregion
                            }
                        }

                        // The ClientContext.Load method loads the specified client object.
                        ListCollection listCollection = cc.Web.Lists;
                        cc.Load(listCollection);
                        // The ClientContext.ExecuteQuery executes all the pending object model requests.
                        cc.ExecuteQuery();
                        list = listCollection.GetByTitle(taskDetails.DestList);
                    }
                }
                catch (Exception ex)
                {
                    FennodexLoggerLib.Logger objLogger = FennodexLoggerLib.Logger.GetLogger();
                    objLogger.ErrorLogPath = logFolder + "\\ErrorLog";
                    objLogger.WriteToLog("ListItemCreation", "ListItemCreation()_SrcList", ex.Message);
                }
                if (Authenticationstatus)
                {
                    Microsoft.SharePoint.Client.Field titleField = null;
                    Microsoft.SharePoint.Client.Field titleRelatedField = null;
                    List<ColumnMapping> columndetails = new List<ColumnMapping>();

                    ListCollection lc = cc.Web.Lists;
                    cc.Load(lc);
                    cc.ExecuteQuery();
                    List l = lc.GetByTitle(taskDetails.DestList);
                    cc.Load(l);
                    cc.ExecuteQuery();
                    foreach (ColumnMapping desitemcolumns in columnMappings)
                    {
                        try
                        {
                            ColumnMapping drmapping = new ColumnMapping();
                            string listflds = string.Empty;
                            string listColumns = string.Empty;
                            string columns = string.Empty;
                            string refcolumns = string.Empty;
                            if (desitemcolumns.dbColumn != null && desitemcolumns.listColumn != null)
                            {
                                listColumns = desitemcolumns.listColumn;
                                columns = desitemcolumns.dbColumn;
                                var refcolumns1 = desitemcolumns.refColumn;
                                if (refcolumns1 != null)
                                {
                                    refcolumns = refcolumns1.ToString();
                                }
                                else { refcolumns = "false"; }
                            }
                            else
                            {
                                listColumns = null;
                                columns = null;
                                refcolumns = null;
                            }
                            l = lc.GetByTitle(taskDetails.DestList);
                            cc.Load(l);
                            cc.ExecuteQuery();
                            if (listColumns != null && columns != null)
                            {
                                listflds = listColumns.Split('(')[0].Trim();
                                titleField = l.Fields.GetByTitle(listflds);
                                cc.Load(titleField, related => related.Title, related => related.InternalName, related => related.TypeAsString, related => related.SchemaXml);
                                cc.ExecuteQuery();
                                if (titleField.TypeAsString == "BusinessData")
                                {
                                    XDocument ohhu = XDocument.Parse(titleField.SchemaXml);
                                    XElement element = ohhu.Root;
                                    XAttribute attribute = element.Attribute("RelatedField");
                                    string relatedField = attribute.Value.ToString();
                                    titleRelatedField = l.Fields.GetByInternalNameOrTitle(relatedField);
                                    cc.Load(titleRelatedField, related => related.InternalName);
                                    cc.ExecuteQuery();
                                }
                                drmapping.listColumn = titleField.InternalName;
                                drmapping.fldType = titleField.TypeAsString;
                                drmapping.dbColumn = columns.Split('(')[0].Trim();
                                drmapping.refColumn = refcolumns;
                                drmapping.dbfldtype = desitemcolumns.dbfldtype.TrimEnd(')');
                                columndetails.Add(drmapping);
                            }
                        }
                        catch (Exception ex)
                        {
                            FennodexLoggerLib.Logger objLogger = FennodexLoggerLib.Logger.GetLogger();
                            objLogger.ErrorLogPath = logFolder + "\\ErrorLog";
                            objLogger.WriteToLog("ListItemCreation", "ListItemCreation()_grdViewMappings", ex.Message);
                        }
                    }
                    CamlQuery camlQuery = new CamlQuery();
                    camlQuery.ViewXml = @"<View><RowLimit>1000</RowLimit></View>";
                    DataTable dtModifiedDest = new DataTable();
                    DataTable dtInsertDest = new DataTable();
                    DataTable dtDeleteDest = new DataTable();
                    ColumnMapping item = null;
                    foreach (ColumnMapping value in columndetails)
                    {
                        item = value;
                        try
                        {
                            dtModifiedDest.Columns.Add(item.dbColumn);
                            dtInsertDest.Columns.Add(item.dbColumn);
                            dtDeleteDest.Columns.Add(item.dbColumn);
                        }
                        catch (Exception ex)
                        {
                            FennodexLoggerLib.Logger objLogger = FennodexLoggerLib.Logger.GetLogger();
                            objLogger.ErrorLogPath = logFolder + "\\ErrorLog";
                            objLogger.WriteToLog("SPToDataSOurce", "fetchitemcollection()", ex.Message);
                        }
                    }
                    var refColumnName = from mappingColumn in columndetails.Cast<ColumnMapping>()
                                        where mappingColumn.refColumn.ToLower() == "true"
                                        select mappingColumn;


                    //Comparing destination list items to source items

                    do
                    {
                        ListItemCollection listItemCollection = l.GetItems(camlQuery);
                        cc.Load(listItemCollection);
                        cc.ExecuteQuery();

                        foreach (ListItem listItem in listItemCollection)
                        {
                            if (bgWorker.CancellationPending) break;

                            try
                            {
                                totalRecords += 1;
                                cc.Load(listItem, fldValueasText => fldValueasText.FieldValuesAsText);
                                cc.Load(l.Fields);
                                cc.ExecuteQuery();

                                titleField = l.Fields.GetByInternalNameOrTitle(refColumnName.ToList()[0].listColumn);
                                cc.Load(titleField);
                                cc.ExecuteQuery();
                                cc.Load(titleField, fldIntName => fldIntName.InternalName);
                                cc.ExecuteQuery();

                                string refItemValue = listItem.FieldValuesAsText[titleField.InternalName];

                                //Code Started For checking to available items in Destination

                                if (currentTaskDetails.DataSourceProvider == Convert.ToInt32(DataSource.MSSql))
                                {
                                    using (SqlConnection SqlConn1 = new SqlConnection(dbConnectionString))
                                    {
                                    strySQl = string.Format("select * from [{0}] where [{1}]=@refValue", taskDetails.TableName, refColumnName.ToList()[0].dbColumn);
                                    if (strySQl.ToLower().Contains(@"[["))
                                    {
                                        strySQl = strySQl.Replace(@"[[", @"[");
                                    }
                                    if (strySQl.ToLower().Contains(@"]]"))
                                    {
                                        strySQl = strySQl.Replace(@"]]", @"]");
                                    }
                                    SqlCommand cmd1 = new SqlCommand(strySQl, SqlConn1);
                                    cmd1.Parameters.AddWithValue("@refValue", refItemValue);
                                    SqlConn1.Open();
                                    SqlDataReader reader1 = cmd1.ExecuteReader();
                                    if (!reader1.HasRows)
                                    {
                                        DataRow itemRow = dtInsertDest.NewRow();
                                        foreach (ColumnMapping value in columndetails)
                                        {
                                            item = value;
                                            try
                                            {
                                                titleField = l.Fields.GetByInternalNameOrTitle(item.listColumn);
                                                cc.Load(titleField);
                                                cc.ExecuteQuery();
                                                cc.Load(titleField, fldIntName => fldIntName.InternalName);
                                                cc.ExecuteQuery();

                                                string itemValue = listItem.FieldValuesAsText[titleField.InternalName];
                                                itemRow[item.dbColumn] = itemValue;
                                            }
                                            catch (Exception ex)
                                            {
                                                FennodexLoggerLib.Logger objLogger = FennodexLoggerLib.Logger.GetLogger();
                                                objLogger.ErrorLogPath = logFolder + "\\ErrorLog";
                                                objLogger.WriteToLog("SPToDataSOurce", "fetchitemcollection()_addrow", ex.Message);
                                            }
                                        }
                                        dtInsertDest.Rows.Add(itemRow);
                                    }
                                    reader1.Close();
                                    SqlConn1.Close();
                                    }
                                }
                                else if (currentTaskDetails.DataSourceProvider == Convert.ToInt32(DataSource.Oracle))
                                {
                                    using (OracleConnection OracleConn1 = new OracleConnection(dbConnectionString))
                                    {
                                    strySQl = string.Format("select * from [{0}] where [{1}]=:refValue", taskDetails.TableName, refColumnName.ToList()[0].dbColumn);
                                    if (strySQl.ToLower().Contains(@"[["))
                                    {
                                        strySQl = strySQl.Replace(@"[[", "\"");
                                    }
                                    if (strySQl.ToLower().Contains(@"]]"))
                                    {
                                        strySQl = strySQl.Replace(@"]]", "\"");
                                    }
                                    if (strySQl.ToLower().Contains(@"["))
                                    {
                                        strySQl = strySQl.Replace(@"[", "\"");
                                    }
                                    if (strySQl.ToLower().Contains(@"]"))
                                    {
                                        strySQl = strySQl.Replace(@"]", "\"");
                                    }
                                    OracleCommand cmd1 = new OracleCommand(strySQl, OracleConn1);
                                    cmd1.Parameters.Add("refValue", refItemValue);
                                    OracleConn1.Open();
                                    OracleDataReader reader1 = cmd1.ExecuteReader();
                                    if (!reader1.HasRows)
                                    {
                                        DataRow itemRow = dtInsertDest.NewRow();
                                        foreach (ColumnMapping value in columndetails)
                                        {
                                            item = value;
                                            try
                                            {
                                                titleField = l.Fields.GetByInternalNameOrTitle(item.listColumn);
                                                cc.Load(titleField);
                                                cc.ExecuteQuery();
                                                cc.Load(titleField, fldIntName => fldIntName.InternalName);
                                                cc.ExecuteQuery();

                                                string itemValue = listItem.FieldValuesAsText[titleField.InternalName];
                                                itemRow[item.dbColumn] = itemValue;
                                            }
                                            catch (Exception ex)
                                            {
                                                FennodexLoggerLib.Logger objLogger = FennodexLoggerLib.Logger.GetLogger();
                                                objLogger.ErrorLogPath = logFolder + "\\ErrorLog";
                                                objLogger.WriteToLog("SPToDataSOurce", "fetchitemcollection()_addrow", ex.Message);
                                            }
                                        }
                                        dtInsertDest.Rows.Add(itemRow);
                                    }
                                    reader1.Close();
                                    OracleConn1.Close();
                                    }
                                }
                                else if (currentTaskDetails.DataSourceProvider == Convert.ToInt32(DataSource.ODBC))
                                {
                                    using (OdbcConnection OdbcConn1 = new OdbcConnection(dbConnectionString))
                                    {
                                    strySQl = string.Empty;
                                    if (dbConnectionString.ToLower().Contains("mysql odbc"))
                                    {
                                        strySQl = string.Format("select * from {0}.{1} where {2}.{3}.{4}=?", taskDetails.DataBaseName, taskDetails.TableName, taskDetails.DataBaseName, taskDetails.TableName, refColumnName.ToList()[0].dbColumn);
                                    }
                                    else
                                    {
                                        strySQl = string.Format("select * from [{0}] where [{1}]=?", taskDetails.TableName, refColumnName.ToList()[0].dbColumn);
                                        if (strySQl.ToLower().Contains(@"[["))
                                        {
                                            strySQl = strySQl.Replace(@"[[", @"[");
                                        }
                                        if (strySQl.ToLower().Contains(@"]]"))
                                        {
                                            strySQl = strySQl.Replace(@"]]", @"]");
                                        }
                                    }
                                    OdbcCommand cmd1 = new OdbcCommand(strySQl, OdbcConn1);
                                    cmd1.Parameters.AddWithValue("@refValue", refItemValue);
                                    OdbcConn1.Open();
                                    OdbcDataReader reader1 = cmd1.ExecuteReader();
                                    if (!reader1.HasRows)
                                    {
                                        DataRow itemRow = dtInsertDest.NewRow();
                                        foreach (ColumnMapping value in columndetails)
                                        {
                                            item = value;
                                            try
                                            {
                                                titleField = l.Fields.GetByInternalNameOrTitle(item.listColumn);
                                                cc.Load(titleField);
                                                cc.ExecuteQuery();
                                                cc.Load(titleField, fldIntName => fldIntName.InternalName);
                                                cc.ExecuteQuery();

                                                string itemValue = listItem.FieldValuesAsText[titleField.InternalName];
                                                itemRow[item.dbColumn] = itemValue;
                                            }
                                            catch (Exception ex)
                                            {
                                                FennodexLoggerLib.Logger objLogger = FennodexLoggerLib.Logger.GetLogger();
                                                objLogger.ErrorLogPath = logFolder + "\\ErrorLog";
                                                objLogger.WriteToLog("SPToDataSOurce", "fetchitemcollection()_addrow", ex.Message);
                                            }
                                        }
                                        dtInsertDest.Rows.Add(itemRow);
                                    }
                                    reader1.Close();
                                    OdbcConn1.Close();
                                    }
                                } //Code Ended For checking to available items in Destination
                            }
                            catch (Exception ex)
                            {
                                FennodexLoggerLib.Logger objLogger = FennodexLoggerLib.Logger.GetLogger();
                                objLogger.ErrorLogPath = logFolder + "\\ErrorLog";
                                objLogger.WriteToLog("SPToDataSource", "fetchItemCollection()", ex.Message);
                            }
                            camlQuery.ListItemCollectionPosition = listItemCollection.ListItemCollectionPosition;
                        }
                    }
                    while (camlQuery.ListItemCollectionPosition != null);

                    //Comparing source items to  Destination list items 

                    DataTable dtCompare = new DataTable();
                    if (currentTaskDetails.DataSourceProvider == Convert.ToInt32(DataSource.MSSql))
                    {
                        using (SqlConnection SqlConn1 = new SqlConnection(dbConnectionString))
                        {
                        strySQl = string.Format("select * from [{0}] ", taskDetails.TableName);
                        if (strySQl.ToLower().Contains(@"[["))
                        {
                            strySQl = strySQl.Replace(@"[[", @"[");
                        }
                        if (strySQl.ToLower().Contains(@"]]"))
                        {
                            strySQl = strySQl.Replace(@"]]", @"]");
                        }
                        SqlCommand cmd1 = new SqlCommand(strySQl, SqlConn1);
                        SqlConn1.Open();
                        SqlDataAdapter da = new SqlDataAdapter(cmd1);
                        da.Fill(dtCompare);
                        SqlConn1.Close();
                        da.Dispose();
                        }
                    }
                    else if (currentTaskDetails.DataSourceProvider == Convert.ToInt32(DataSource.Oracle))
                    {
                        using (OracleConnection OracleConn1 = new OracleConnection(dbConnectionString))
                        {
                        strySQl = string.Format("select * from [{0}] ", taskDetails.TableName);
                        if (strySQl.ToLower().Contains(@"[["))
                        {
                            strySQl = strySQl.Replace(@"[[", "\"");
                        }
                        if (strySQl.ToLower().Contains(@"]]"))
                        {
                            strySQl = strySQl.Replace(@"]]", "\"");
                        }
                        if (strySQl.ToLower().Contains(@"["))
                        {
                            strySQl = strySQl.Replace(@"[", "\"");
                        }
                        if (strySQl.ToLower().Contains(@"]"))
                        {
                            strySQl = strySQl.Replace(@"]", "\"");
                        }
                        OracleCommand cmd1 = new OracleCommand(strySQl, OracleConn1);
                        OracleConn1.Open();
                        OracleDataAdapter da = new OracleDataAdapter(cmd1);
                        da.Fill(dtCompare);
                        OracleConn1.Close();
                        da.Dispose();
                        }
                    }
                    else if (currentTaskDetails.DataSourceProvider == Convert.ToInt32(DataSource.ODBC))
                    {
                        using (OdbcConnection OdbcConn1 = new OdbcConnection(dbConnectionString))
                        {
                        strySQl = string.Empty;
                        if (dbConnectionString.ToLower().Contains("mysql odbc"))
                        {
                            strySQl = string.Format("select * from {0}.{1} ", taskDetails.DataBaseName, taskDetails.TableName);
                        }
                        else
                        {
                            strySQl = string.Format("select * from [{0}] ", taskDetails.TableName);
                            if (strySQl.ToLower().Contains(@"[["))
                            {
                                strySQl = strySQl.Replace(@"[[", @"[");
                            }
                            if (strySQl.ToLower().Contains(@"]]"))
                            {
                                strySQl = strySQl.Replace(@"]]", @"]");
                            }
                        }
                        OdbcCommand cmd1 = new OdbcCommand(strySQl, OdbcConn1);
                        OdbcConn1.Open();
                        OdbcDataAdapter da = new OdbcDataAdapter(cmd1);
                        da.Fill(dtCompare);
                        OdbcConn1.Close();
                        da.Dispose();
                        }
                    }
                    for (int rowIndex = 0; rowIndex <= dtCompare.Rows.Count - 1; rowIndex++)
                    {
                        if (bgWorker.CancellationPending) break;
                        try
                        {
                            string refItemValue = dtCompare.Rows[rowIndex][refColumnName.ToList()[0].dbColumn].ToString();
                            CamlQueryGenerator camlQueryGenerator = new CamlQueryGenerator();
                            List<CamlQueryElements> elements = new List<CamlQueryElements>();
                            CamlQuery caml = new CamlQuery();
                            CamlQueryElements element = camlQueryGenerator.GetDynamicQuery(refColumnName.ToList()[0], refItemValue);
                            elements.Add(element);
                            string viewxml = camlQueryGenerator.GenerateQuery(elements);
                            caml.ViewXml = viewxml;
                            ListItemCollection ll2 = l.GetItems(caml);
                            cc.Load(ll2);
                            cc.ExecuteQuery();
                            if (ll2.Count == 0)
                            {
                                DataRow itemRow = dtDeleteDest.NewRow();
                                foreach (ColumnMapping value in columndetails)
                                {
                                    item = value;
                                    itemRow[item.dbColumn] = dtCompare.Rows[rowIndex][item.dbColumn];
                                }
                                dtDeleteDest.Rows.Add(itemRow);
                            }
                        }
                        catch (Exception ex)
                        {
                            FennodexLoggerLib.Logger objLogger = FennodexLoggerLib.Logger.GetLogger();
                            objLogger.ErrorLogPath = logFolder + "\\ErrorLog";
                            objLogger.WriteToLog("SPToDataSOurce", "fetchitemcollection()_rowindex", ex.Message);
                        }
                    }
                    //Based on the highest item changed date item in History folder the dt will construct and update list
                    List<DateTime> dates = new List<DateTime>();

                    if (Directory.Exists(historyPath))
                    {
                        string[] folders = Directory.GetDirectories(historyPath);
                        foreach (string folder in folders)
                        {
                            string xmlfilePath = string.Format("{0}\\{1}.xml", folder, "TaskHistory");
                            if (System.IO.File.Exists(xmlfilePath))
                            {
                                XDocument XmlDoc = XDocument.Load(xmlfilePath);
                                var taskdetails = XmlDoc.Descendants("TaskHistory");
                                foreach (var FieldNames in taskdetails)
                                {
                                    try
                                    {
                                        DateTime sDate = Convert.ToDateTime(FieldNames.Element("EndTime").Value.ToString(), CultureInfo.InvariantCulture);
                                        dates.Add(sDate);
                                    }
                                    catch (Exception ex)
                                    {
                                        FennodexLoggerLib.Logger objLogger = FennodexLoggerLib.Logger.GetLogger();

                                        objLogger.ErrorLogPath = logFolder + "\\ErrorLog";
                                        objLogger.WriteToLog("SPToDataSOurce", "fetchitemcollection()_historyPath", ex.Message);
                                    }
                                }
                            }
                        }
                        CamlQuery camlQuery1 = new CamlQuery();
                        if (dates.Count > 0)
                        {
                            var maxdate = dates.Max();
                            DateTime utcdate = maxdate;

                            #region ZoneConversion

                            try
                            {
                                l.Context.Load(l, listSchema => listSchema.SchemaXml);
                                l.Context.ExecuteQuery();
                                string TZoffset = XElement.Parse(l.SchemaXml)
                                              .Descendants("RegionalSettings")
                                              .Descendants("TimeZone")
                                              .ElementAt(0).Value;
                                int TZOffsetValue = Int32.Parse(TZoffset);
                                utcdate = maxdate.ToUniversalTime().AddMinutes(-TZOffsetValue);
                            }
                            catch (Exception ex)
                            {
                                FennodexLoggerLib.Logger objLogger = FennodexLoggerLib.Logger.GetLogger();
                                objLogger.WriteToLog("TempTaskRunner", "fetchItemCollection_ZoneConversion()", ex.Message);
                            }

                            #endregion
                            string historyDate = utcdate.ToString("yyyy-MM-ddTHH:mm:ssZ");
                            camlQuery1.DatesInUtc = true;
                            camlQuery1.ViewXml = @"<View><Query><Where><And><Geq><FieldRef Name='Modified'/><Value IncludeTimeValue='TRUE' Type='DateTime'>" + historyDate + @"</Value></Geq><Leq><FieldRef Name='Created'/><Value IncludeTimeValue='TRUE' Type='DateTime'>" + historyDate + "</Value></Leq></And></Where></Query><RowLimit>1000</RowLimit></View>";
                        }
                        else
                        {
                            camlQuery1.ViewXml = @"<View><RowLimit>1000</RowLimit></View>";
                        }

                        //to get Modified items in SP list
                        do
                        {
                            ListItemCollection ll1 = l.GetItems(camlQuery1);
                            cc.Load(ll1);
                            cc.ExecuteQuery();

                            foreach (ListItem listitems in ll1)
                            {
                                if (bgWorker.CancellationPending) break;
                                cc.Load(listitems, fldValueasText => fldValueasText.FieldValuesAsText);
                                cc.Load(l.Fields);
                                cc.ExecuteQuery();
                                DataRow itemrows = dtModifiedDest.NewRow();
                                foreach (ColumnMapping value in columndetails)
                                {
                                    item = value;
                                    try
                                    {
                                        titleField = l.Fields.GetByInternalNameOrTitle(item.listColumn);
                                        cc.Load(titleField);
                                        cc.ExecuteQuery();
                                        cc.Load(titleField, fldIntName => fldIntName.InternalName);
                                        cc.ExecuteQuery();

                                        string itemValue = listitems.FieldValuesAsText[titleField.InternalName];

                                        itemrows[item.dbColumn] = itemValue;
                                    }
                                    catch (Exception ex)
                                    {
                                        FennodexLoggerLib.Logger objLogger = FennodexLoggerLib.Logger.GetLogger();
                                        objLogger.WriteToLog("SPToDataSOurce", "fetchitemcollection()_UpdateRow", ex.Message);
                                    }
                                }
                                dtModifiedDest.Rows.Add(itemrows);
                                camlQuery1.ListItemCollectionPosition = ll1.ListItemCollectionPosition;
                            }
                        } while (camlQuery1.ListItemCollectionPosition != null);
                    }
                    //Exporting Items to source

                    RecordstobeModified = dtModifiedDest.Rows.Count;
                    RecordsTobeAdded = dtInsertDest.Rows.Count;
                    RecordstobeDeleted = dtDeleteDest.Rows.Count;
                    updateRecords(dtModifiedDest, dtInsertDest, dtDeleteDest, columndetails, dbConnectionString, taskDetails);
                }
                else
                {
                    if (progressBar.InvokeRequired)
                    {
                        progressBar.Invoke(new MethodInvoker(delegate()
                        {
                            progressBar.Style = ProgressBarStyle.Marquee;
                        }));
                        progressBar.Invoke(new MethodInvoker(delegate()
                        {
                            progressBar.MarqueeAnimationSpeed = 30;
                        }));
                        lblStatus.Invoke(new MethodInvoker(delegate()
                        {
                            lblStatus.Text = "Exporting records...";
                        }));
                    }
                    else
                    {
                        progressBar.Style = ProgressBarStyle.Marquee;
                        progressBar.MarqueeAnimationSpeed = 30;
                        lblStatus.Text = "Exporting records...";
                    }
                    PublishFile destobjPublishPage = new PublishFile();
                    destobjPublishPage.listPublish(taskDetails.DestinationUrl, taskDetails.DestSPAuthenticationType, taskDetails.DestList, taskDetails.DestWndUserName, taskDetails.WndCredType, DSProvider, string.Empty, string.Empty, string.Empty, string.Empty, null, coll, true, taskDetails.ExportPath, false);
                }
            }
            catch (Exception ex)
            {
                FennodexLoggerLib.Logger objLogger = FennodexLoggerLib.Logger.GetLogger();
                objLogger.ErrorLogPath = logFolder + "\\ErrorLog";
                objLogger.WriteToLog("SPToDataSource", "fetchItemCollection()", ex.Message);
            }
        }

        #endregion
    }
}
