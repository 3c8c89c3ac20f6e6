/*
 * Copies the records of one scheduled task from its source into a SharePoint list. It opens a
 * reader for the configured source, or loads a table, then signs a client context in with the
 * stored credentials and resolves the column mapping against the destination list. Each record
 * then goes to ImportSourceRow, which finds matching items through a CAML query on the key columns
 * and skips, overwrites, updates or adds. Each row's query is kept in camlList so an optional sync
 * pass can delete unmatched items. Counters, readers and field-property caches are form fields,
 * and failures are logged and swallowed so the run continues.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.IO;
using System.IO.IsolatedStorage;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Xml.Linq;
using Microsoft.SharePoint.Client;
using SP = Microsoft.SharePoint.Client;
using System.Security.Cryptography;
using System.Net;
using ExternalConnector;
using System.Security;
using ExternalConnector.TaxonomyWebClient;
using System.Data.Odbc;
using OracleClient = System.Data.OracleClient;
using Microsoft.SharePoint.Client.Taxonomy;


namespace TaskRunner
{
    public partial class frmTaskRunner : Form
    {
        /// <summary>
        /// Module where a schedule task is completed
        /// </summary>  
        /// <param name="mappingDetails"></param>
        public void RunScheduledLibraryOperation(List<ColumnMapping> mappingDetails, TaskXmlDetails xmlDetails)
        {
            // Everything below runs inside one try, so any exception that escapes the inner
            // handlers is logged under ItemCreation() and the stopwatch and timer are still
            // stopped at the end.
            try
            {
                // When the background worker runs this method, it is off the UI thread, so control
                // changes are marshalled with Invoke. Blocks style lets the percentage reports
                // fill the bar.
                if (pbMain.InvokeRequired)
                {
                    pbMain.Invoke((MethodInvoker)delegate () { pbMain.Style = ProgressBarStyle.Blocks; });
                }
                else
                {
                    pbMain.Style = ProgressBarStyle.Blocks;
                }
                string connectionString = string.Empty;
                string selStatement = string.Empty;
                DataTable filteredTable = new DataTable();
                ClientContext clientContext = null;
                #region SQL Data
                // DataSourceProvider selects the source: 0 SQL Server, 1 Oracle, 2 or 3 a table
                // loaded by PullData, 4 ODBC. For 0, 1 and 4 an open reader is left in a form
                // field and consumed row by row further down.
                if (xmlDetails.DataSourceProvider == 0)
                {
                    try
                    {
                        // Windows authentication uses the identity the process runs as.
                        // SqlAuthentication fetches the user name and password saved through
                        // ProfileManager under DbUserName. Any other DbAuthType leaves
                        // connectionString empty, so Open throws and the failure is logged.
                        if (xmlDetails.DbAuthType == "WindowsAuthentication")
                        { connectionString = string.Format("Data Source={0}; Initial Catalog={1}; Integrated Security=True;", xmlDetails.DataSource, xmlDetails.DataBaseName); }
                        else
                            if (xmlDetails.DbAuthType == "SqlAuthentication")
                            {
                                // the following code is used to get username and pwd for the database
                                ProfileManager obj = new ProfileManager();
                                NetworkCredential dbCredential = (NetworkCredential)obj.GetNetworkCredential(xmlDetails.DbUserName);
                                connectionString = new SqlConnectionStringBuilder { DataSource = xmlDetails.DataSource, InitialCatalog = xmlDetails.DataBaseName, UserID = dbCredential.UserName, Password = dbCredential.Password }.ConnectionString;
                            }
                        selStatement = xmlDetails.SelectStatement;
                        sqlConnection = new SqlConnection(connectionString);
                        SqlCommand sqlCommand = new SqlCommand(selStatement, sqlConnection);
                        sqlConnection.Open();
                        // A CommandTimeout of 0 lets the query run without a time limit. The
                        // reader keeps sqlConnection busy for the whole import loop below, so the
                        // connection has to stay open until that loop ends.
                        sqlCommand.CommandTimeout = 0;
                        sqlReader = sqlCommand.ExecuteReader();
                    }
                    catch (Exception ex)
                    {
                        // A connection or query failure is only logged here. The method goes on to
                        // the SharePoint part, and the later loop for this provider reads from
                        // whatever sqlReader then holds.
                        ErrorLogPath = logFolder + @"\ErrorLog";
                        WriteToLog("RunScheduledOperation", "DataSourceProvider!4", ex.Message);
                    }
                }
                #endregion
                #region Oracle Data
                if (xmlDetails.DataSourceProvider == 1)
                {
                    try
                    {
                        if (xmlDetails.DbAuthType == "WindowsAuthentication")
                        {
                            // OracleConnectionStringBuilder quotes the values it is given, so a
                            // password containing ';' or '=' does not split the connection string.
                            // With IntegratedSecurity the operating-system login of the process is
                            // used.
                            OracleClient.OracleConnectionStringBuilder oracleBuilder = new OracleClient.OracleConnectionStringBuilder();
                            oracleBuilder.DataSource = xmlDetails.DataSource;
                            oracleBuilder.IntegratedSecurity = true;
                            connectionString = oracleBuilder.ConnectionString;
                        }
                        else
                            if (xmlDetails.DbAuthType == "SqlAuthentication")
                            {
                                ProfileManager obj = new ProfileManager();
                                NetworkCredential dbCredential = (NetworkCredential)obj.GetNetworkCredential(xmlDetails.DbUserName);
                                OracleClient.OracleConnectionStringBuilder oracleBuilder = new OracleClient.OracleConnectionStringBuilder();
                                oracleBuilder.DataSource = xmlDetails.DataSource;
                                oracleBuilder.IntegratedSecurity = false;
                                oracleBuilder.UserID = dbCredential.UserName;
                                oracleBuilder.Password = dbCredential.Password;
                                connectionString = oracleBuilder.ConnectionString;
                            }
                        selStatement = xmlDetails.SelectStatement;
                        oracleConnection = new OracleClient.OracleConnection(connectionString);
                        OracleClient.OracleCommand oracleCommand = new OracleClient.OracleCommand(selStatement, oracleConnection);
                        oracleConnection.Open();
                        oracleCommand.CommandTimeout = 0;
                        oracleReader = oracleCommand.ExecuteReader();
                    }
                    catch (Exception ex)
                    {
                        ErrorLogPath = logFolder + @"\ErrorLog";
                        WriteToLog("RunScheduledOperation", "DataSourceProvider!4", ex.Message);
                    }
                }
                #endregion
                #region Access, CSv
                else
                    if (xmlDetails.DataSourceProvider == 2 || xmlDetails.DataSourceProvider == 3)
                    {
                        // Access and CSV sources are read fully into filteredTable by PullData.
                        // connectionString is still empty at this point and is passed unchanged.
                        selStatement = xmlDetails.SelectStatement;
                        filteredTable = PullData(connectionString, selStatement, xmlDetails);
                    }
                #endregion
                #region ODBC
                    else
                        if (xmlDetails.DataSourceProvider == OdbcProvider(xmlDetails))
                        {
                            selStatement = xmlDetails.SelectStatement;
                            // The ODBC connection string comes from dbconnstring and the
                            // OdbcProvider setting. As with the other readers, odbcReader stays
                            // open for the import loop further down.
                            connectionString = dbconnstring(xmlDetails.OdbcProvider, xmlDetails);
                            odbcConnection = new OdbcConnection(connectionString);
                            OdbcCommand odbcCommand = new OdbcCommand(selStatement, odbcConnection);
                            odbcConnection.Open();
                            odbcCommand.CommandTimeout = 0;
                            odbcReader = odbcCommand.ExecuteReader();
                        }
                #endregion
                // The context targets DestinationUrl, and the branches below set up its sign-in
                // from DestSPAuthenticationType, compared case-insensitively. An unrecognised type
                // leaves the context with no credentials set.
                clientContext = new ClientContext(xmlDetails.DestinationUrl);
                if (xmlDetails.DestSPAuthenticationType.ToLower() == "federatedauthentication")
                {
                    try
                    {
                        // For federated sign-in, every outgoing request gets a new cookie
                        // container filled from the cookies in coll. coll is read each time a
                        // request is sent, not when the handler is attached, and the proxy is
                        // given the default network credentials.
                        clientContext.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>(delegate (object senderWebRequest, WebRequestEventArgs eWebRequest)
                        {
                            eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                            eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                            foreach (Cookie cookie in coll)
                            { eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie); }
                        });
                    }
                    catch (Exception Ex)
                    {
                        ErrorLogPath = logFolder + @"\ErrorLog";
                        WriteToLog("ListItemCreation", "ListItemCreation()_CookieColl", Ex.Message);
                    }
                }
                else
                    if (xmlDetails.DestSPAuthenticationType.ToLower() == "formsauthentication")
                    {
                        ProfileManager obj = new ProfileManager();
                        NetworkCredential formsCredential = (NetworkCredential)obj.GetNetworkCredential(xmlDetails.DestWndUserName);
                        // Forms sign-in takes the credential stored under DestWndUserName, and the
                        // context performs the forms login itself through
                        // FormsAuthenticationLoginInfo.
                        clientContext.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                        clientContext.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(formsCredential.UserName, formsCredential.Password);
                    }
                    else
                        if (xmlDetails.DestSPAuthenticationType.ToLower() == "cloudauthentication")
                        {
                            try
                            {
                                ProfileManager obj = new ProfileManager();
                                NetworkCredential userCredential = (NetworkCredential)obj.GetNetworkCredential(xmlDetails.DestWndUserName);
                                // SharePointOnlineCredentials takes the password as a
                                // SecureString, so the stored plain password is copied into one
                                // character by character.
                                var securePassword = new SecureString();
                                string password = userCredential.Password;
                                foreach (var c in password)
                                { securePassword.AppendChar(c); }
                                clientContext.Credentials = new SharePointOnlineCredentials(userCredential.UserName, securePassword);
                            }
                            catch (Exception Ex)
                            {
                                ErrorLogPath = logFolder + @"\ErrorLog";
                                WriteToLog("ListItemCreation", "ListItemCreation()_CookieColl", Ex.Message);
                            }

                        }
                        else
                            if (xmlDetails.DestSPAuthenticationType.ToLower() == "windowsauthentication")
                            {
                                try
                                {
                                    // A WndCredType of "default", in any case, uses the process
                                    // identity. Otherwise the stored credential is used, and a
                                    // name such as HQ\svc is split into user svc and domain HQ.
                                    if (xmlDetails.WndCredType.ToLower() == "default")
                                    {
                                        // get credentials from DefaultCredentials 
                                        clientContext.Credentials = CredentialCache.DefaultCredentials;
                                    }
                                    else
                                    {
                                        ProfileManager obj = new ProfileManager();
                                        NetworkCredential userCredentials = (NetworkCredential)obj.GetNetworkCredential(xmlDetails.DestWndUserName);

                                        if (userCredentials.UserName.Contains("\\"))
                                        {
                                            string[] splitUserName = userCredentials.UserName.Split('\\');
                                            clientContext.Credentials = new System.Net.NetworkCredential(splitUserName[1], userCredentials.Password, splitUserName[0]);
                                        }
                                        else
                                        { clientContext.Credentials = new System.Net.NetworkCredential(userCredentials.UserName, userCredentials.Password); }


                                        // ServicePointManager is static, so CertificateValidation
                                        // becomes the certificate check for every later HTTPS
                                        // request in the process, not only for this context.
                                        System.Net.ServicePointManager.ServerCertificateValidationCallback =
                                        new System.Net.Security.RemoteCertificateValidationCallback(CertificateValidation);
                                        // Adds the X-FORMS_BASED_AUTH_ACCEPTED header with value f
                                        // to every request this context sends. A site that offers
                                        // both forms and Windows login then uses the Windows
                                        // credentials set above.
                                        try
                                        { clientContext.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>(delegate (object objsender, WebRequestEventArgs obje) { obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f"); }); }
                                        catch (Exception ex)
                                        {
                                            ErrorLogPath = logFolder + @"\ErrorLog";
                                            WriteToLog("taskrunnerform", "RunScheduledOperation()", ex.Message);
                                        }

                                    }
                                }

                                catch (Exception Ex)
                                {
                                    ErrorLogPath = logFolder + @"\ErrorLog";
                                    WriteToLog("ListItemCreation", "ListItemCreation()_WindowsAuth", Ex.Message);
                                }
                            }
                // The list import runs only when RdbDestination is "true". This switch and the
                // publish, export and sync switches are read from the taskXmlDetails field, not
                // from the xmlDetails parameter.
                if (taskXmlDetails.RdbDestination.ToLower() == "true")
                {
                    ListCollection lists = clientContext.Web.Lists;
                    clientContext.Load(lists);
                    string destList = xmlDetails.DestList;
                    clientContext.ExecuteQuery();
                    List list = null;
                    List<ColumnMapping> listMapping = new List<ColumnMapping>();

                    // GetByTitle only builds a reference. The list is fetched by the Load and
                    // ExecuteQuery after CreateColumns, which is called when the task created the
                    // list or the task type is dbtosplibrary.
                    list = lists.GetByTitle(xmlDetails.DestList);
                    if (xmlDetails.ListCreated == "true" || xmlDetails.TaskType == "dbtosplibrary")
                    { CreateColumns(clientContext, xmlDetails.DestList, mappingDetails); }
                    clientContext.Load(list);
                    // If no list has the given title, this ExecuteQuery throws, the outer catch
                    // logs it, and the run ends without importing anything.
                    clientContext.ExecuteQuery();
                    SP.Field field = null;
                    SP.Field relatedField = null;

                    // The first pass turns the mapping rows into listMapping, holding each list
                    // column's internal name and type. A pair whose field lookup fails is logged
                    // and left out, so that column is never imported.
                    foreach (var mapping in mappingDetails)
                    {
                        #region Column Mappings
                        try
                        {
                            ColumnMapping mappingCol = new ColumnMapping();
                            string listColumnMapping = string.Empty;
                            string destdocType = string.Empty;
                            string srcdocType = string.Empty;
                            string srcdocType2 = string.Empty;


                            // refColumn marks a key column used to find existing items, and a null
                            // refColumn is stored as "false". Pairs that lack either side get null
                            // names and are passed over by the check below.
                            if (mapping.dbColumn != null && mapping.listColumn != null)
                            {
                                destdocType = mapping.listColumn;
                                srcdocType = mapping.dbColumn;
                                var refX = mapping.refColumn;

                                if (refX != null)
                                { srcdocType2 = refX.ToString(); }
                                else
                                { srcdocType2 = "false"; }
                            }
                            else
                            {
                                destdocType = null;
                                srcdocType = null;
                                srcdocType2 = null;
                            }

                            //Code to remove the badge from the destination.
                            //Kindly do note that, this badge symbol is displayed whenever the same column is mapped multiple times from source to destination.
                            if (destdocType != null && srcdocType != null)
                            {
                                // A duplicate mapping carries a suffix in parentheses, so "Title
                                // (2)" is cut to "Title" before the title lookup. The same cut is
                                // made on the source column name.
                                listColumnMapping = destdocType.Split('(')[0].Trim();
                                field = list.Fields.GetByTitle(listColumnMapping);
                                clientContext.Load(field, fldTitle => fldTitle.Title, fldTitle => fldTitle.InternalName, fldTitle => fldTitle.TypeAsString, fldTitle => fldTitle.SchemaXml);
                                clientContext.ExecuteQuery();
                                // For a BusinessData column, the RelatedField attribute in its
                                // schema names a companion field, and that field's internal name
                                // is loaded into relatedField.
                                if (field.TypeAsString == "BusinessData")
                                {
                                    var schemaXml = XDocument.Parse(field.SchemaXml);
                                    var root = schemaXml.Root;
                                    var astractname = root.Attribute("RelatedField");
                                    var testmethod = astractname.Value.ToString();
                                    relatedField = list.Fields.GetByInternalNameOrTitle(testmethod);
                                    clientContext.Load(relatedField, related => related.InternalName);
                                    clientContext.ExecuteQuery();
                                }

                                // The stored mapping keeps internal names, which the item indexer
                                // and the CAML conditions use. Trailing ')' characters are trimmed
                                // from dbfldtype.
                                mappingCol.listColumn = field.InternalName;
                                mappingCol.fldType = field.TypeAsString;
                                mappingCol.dbColumn = srcdocType.Split('(')[0].Trim();
                                mappingCol.refColumn = srcdocType2;
                                mappingCol.dbfldtype = mapping.dbfldtype.TrimEnd(')');
                                listMapping.Add(mappingCol);

                            }
                        }
                        catch (Exception Ex)
                        {
                            ErrorLogPath = logFolder + @"\ErrorLog";
                            WriteToLog("ListItemCreation", "ListItemCreation()_grdViewMappings", Ex.Message);
                        }
                        #endregion
                    }
                    // Site.Url is loaded here because CreateTaxonomyService builds the web service
                    // address from it during the import. The property lists below are re-created
                    // for each run.
                    clientContext.Load(list.Fields);
                    clientContext.ExecuteQuery();
                    clientContext.Load(clientContext.Site, siteUrl => siteUrl.Url);
                    clientContext.ExecuteQuery();
                    camlList = new List<string>();
                    List<SP.Field> fldList = new List<SP.Field>();
                    numFldMinMaxPropertyItems = new List<FldMinMax>();
                    currFldMinMaxPropertyItems = new List<FldCurrMinMax>();
                    choiceFldPropertyItems = new List<FldChoiceList>();

                    // The second pass loads each mapped field and keeps the properties that
                    // constrain values: number and currency limits, choice options and lookup
                    // targets. fldList collects the loaded fields and is searched by internal name
                    // when values are converted.
                    foreach (var mapping in listMapping)
                    {
                        try
                        {
                            SP.Field mappedField = list.Fields.GetByInternalNameOrTitle(mapping.listColumn);
                            clientContext.Load(mappedField,
                                f => f.FieldTypeKind, f => f.Title, f => f.InternalName, f => f.TypeAsString, f => f.SchemaXml);
                            clientContext.ExecuteQuery();
                            fldList.Add(mappedField);
                            #region Number type field
                            if (mappedField.FieldTypeKind == FieldType.Number)
                            {
                                // CastTo gives typed access so MinimumValue and MaximumValue can
                                // be loaded. The limits are kept per internal name in
                                // numFldMinMaxPropertyItems.
                                FieldNumber fldNumberMinValueProperty = clientContext.CastTo<FieldNumber>(list.Fields.GetByInternalNameOrTitle(mappedField.InternalName));
                                clientContext.Load(fldNumberMinValueProperty, fldminValue => fldminValue.MinimumValue, fldminValue => fldminValue.MaximumValue);
                                clientContext.ExecuteQuery();

                                FldMinMax fieldItem = new FldMinMax();
                                fieldItem.FldInternalName = mappedField.InternalName;
                                fieldItem.FldMinValue = fldNumberMinValueProperty.MinimumValue;
                                fieldItem.FldMaxValue = fldNumberMinValueProperty.MaximumValue;

                                numFldMinMaxPropertyItems.Add(fieldItem);
                            }
                            #endregion
                            #region Currency Type Field
                            else if (mappedField.FieldTypeKind == FieldType.Currency)
                            {
                                // Currency limits are loaded the same way as number limits, but
                                // are kept separately in currFldMinMaxPropertyItems.
                                FieldCurrency fldCurrMinValueProperty = clientContext.CastTo<FieldCurrency>(list.Fields.GetByInternalNameOrTitle(mappedField.InternalName));
                                clientContext.Load(fldCurrMinValueProperty, fldminValue => fldminValue.MinimumValue, fldminValue => fldminValue.MaximumValue);
                                clientContext.ExecuteQuery();

                                FldCurrMinMax fieldCurfiItem = new FldCurrMinMax();
                                fieldCurfiItem.FldInternalName = mappedField.InternalName;
                                fieldCurfiItem.FldMinValue = fldCurrMinValueProperty.MinimumValue;
                                fieldCurfiItem.FldMaxValue = fldCurrMinValueProperty.MaximumValue;
                                currFldMinMaxPropertyItems.Add(fieldCurfiItem);
                            }
                            #endregion
                            #region Choice type / Multi Choice Type
                            else if (mappedField.FieldTypeKind == FieldType.Choice || mappedField.FieldTypeKind == FieldType.MultiChoice)
                            {
                                // Choice and multi-choice columns both cast to FieldChoice, whose
                                // Choices array lists the allowed options.
                                FieldChoice fldChoicesProperty = clientContext.CastTo<FieldChoice>(list.Fields.GetByInternalNameOrTitle(mappedField.InternalName));
                                clientContext.Load(fldChoicesProperty, fieldToUpdate => fieldToUpdate.Choices);
                                clientContext.ExecuteQuery();

                                FldChoiceList fieldChoicesItem = new FldChoiceList();
                                fieldChoicesItem.FldInternamName = mappedField.InternalName;
                                fieldChoicesItem.FldChoices = fldChoicesProperty.Choices;
                                choiceFldPropertyItems.Add(fieldChoicesItem);
                            }
                            #endregion
                            #region LookUp Type Field
                            else if (mappedField.FieldTypeKind == FieldType.Lookup)
                            {
                                FieldLookup fldLookupProperty = clientContext.CastTo<FieldLookup>(mappedField);
                                clientContext.Load(fldLookupProperty);
                                clientContext.ExecuteQuery();

                                // LookupList holds the target list's id as a GUID string. The
                                // target list and its LookupField are fetched and kept together in
                                // lookUpFldPropertyItems.
                                var LookUpList = clientContext.Web.Lists.GetById(new Guid(fldLookupProperty.LookupList));
                                clientContext.Load(LookUpList);
                                clientContext.ExecuteQuery();

                                SP.Field LookUpFldProperty = LookUpList.Fields.GetByInternalNameOrTitle(fldLookupProperty.LookupField);
                                clientContext.Load(LookUpFldProperty, lookupProperty => lookupProperty.InternalName);
                                clientContext.ExecuteQuery();

                                FldLookup fieldLookupItem = new FldLookup();
                                fieldLookupItem.FldInternalName = mappedField.InternalName;
                                fieldLookupItem.LookUpList = LookUpList;
                                fieldLookupItem.LookUpField = LookUpFldProperty;
                                lookUpFldPropertyItems.Add(fieldLookupItem);
                            }
                            #endregion
                        }
                        catch (Exception Ex)
                        {
                            ErrorLogPath = logFolder + @"\ErrorLog";
                            WriteToLog("ListItemCreation", "ListItemCreation()_mapping", Ex.Message);
                        }
                    }
                    #region Access, CSV
                    // For each provider the import loop counts the records, resets the counters,
                    // and passes each record to ImportSourceRow. A delegate reads a column by name
                    // as text, and the CAML query is passed by ref so it carries over from row to
                    // row.
                    if (xmlDetails.DataSourceProvider == 2 || xmlDetails.DataSourceProvider == 3)
                    {
                        totalRecords = 0;
                        // creating Query for library
                        CamlQuery camlQueryMapping = new CamlQuery();
                        // For table sources with 11 rows, row index 5 reports 5 * 100 / 10 = 50
                        // and index 10 reports 100. Index 0 is skipped, which also avoids dividing
                        // by zero for a one-row table.
                        itemsCount = filteredTable.Rows.Count;
                        totalRecords = itemsCount;
                        ResetRecordCounters();
                        for (int rowIndex = 0; rowIndex <= filteredTable.Rows.Count - 1 && !bgWorker.CancellationPending; rowIndex++)
                        {
                            try
                            {
                                DataRow sourceRow = filteredTable.Rows[rowIndex];
                                // false makes ImportSourceRow count a to-be-modified record once
                                // per result page, not once per matched item.
                                ImportSourceRow(clientContext, list, listMapping, fldList, field, xmlDetails, column => sourceRow[column].ToString(), false, ref camlQueryMapping);
                                totalRecords = filteredTable.Rows.Count;
                                if (rowIndex != 0)
                                {
                                    int percentage = rowIndex * 100 / (filteredTable.Rows.Count - 1);
                                    if (percentage > 100)
                                    {
                                        percentage = 100;
                                    }
                                    // ReportProgress raises the worker's ProgressChanged event, so
                                    // the loop itself never touches the progress bar.
                                    backgroundWorker1.ReportProgress(percentage);
                                }
                            }
                            catch (Exception Ex)
                            {
                                ErrorLogPath = logFolder + @"\ErrorLog";
                                WriteToLog("taskrunnerform", "EachRowIndex()", Ex.Message);
                            }
                        }
                    }
                    #endregion
                    #region SQL Data
                    else
                        if (xmlDetails.DataSourceProvider == 0)
                        {
                            CamlQuery camlQueryMapping = new CamlQuery();
                            int rowIndex = 0;
                            ExternalConnector.interfaceclass countProvider = new ExternalConnector.interfaceclass();
                            try
                            {
                                // The total comes from a separate count query through
                                // interfaceclass.returnCount. If that fails, itemsCount keeps
                                // whatever value it held before, which then drives the totals and
                                // progress.
                                itemsCount = countProvider.returnCount(selStatement, connectionString, xmlDetails.DataSourceProvider);
                            }
                            catch (Exception ex)
                            {
                                ErrorLogPath = logFolder + @"\ErrorLog";
                                WriteToLog("taskrunnerform", "RunOp_GetitemCount", ex.Message);
                            }
                            totalRecords = itemsCount;
                            ResetRecordCounters();
                            // Reader sources count a row after importing it. With itemsCount 11
                            // the first row reports 1 * 100 / 10 = 10 and the eleventh reports
                            // 110, capped to 100. Math.Max keeps the divisor at least 1 when the
                            // count is 0 or 1.
                            while (!bgWorker.CancellationPending && sqlReader.Read())
                            {
                                try
                                {
                                    // true counts each matched item as a record to be modified.
                                    ImportSourceRow(clientContext, list, listMapping, fldList, field, xmlDetails, column => sqlReader[column].ToString(), true, ref camlQueryMapping);
                                    rowIndex++;
                                    if (rowIndex != 0)
                                    {
                                        int percentage = rowIndex * 100 / Math.Max(itemsCount - 1, 1);
                                        if (percentage > 100)
                                        {
                                            percentage = 100;
                                        }
                                        backgroundWorker1.ReportProgress(percentage);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    ErrorLogPath = logFolder + @"\ErrorLog";
                                    WriteToLog("taskrunnerform", "EachRowIndex()", ex.Message);
                                }
                            }
                        }
                    #endregion
                    #region Oracle Data
                        else
                            if (xmlDetails.DataSourceProvider == 1)
                            {
                                CamlQuery camlQueryMapping = new CamlQuery();
                                int rowIndex = 0;
                                ExternalConnector.interfaceclass countProvider = new ExternalConnector.interfaceclass();
                                try
                                {
                                    itemsCount = countProvider.returnCount(selStatement, connectionString, xmlDetails.DataSourceProvider);
                                }
                                catch (Exception ex)
                                {
                                    ErrorLogPath = logFolder + @"\ErrorLog";
                                    WriteToLog("taskrunnerform", "RunOp_GetitemCount", ex.Message);
                                }
                                totalRecords = itemsCount;
                                ResetRecordCounters();
                                // Oracle follows the same pattern as SQL Server, reading from the
                                // open oracleReader.
                                while (!bgWorker.CancellationPending && oracleReader.Read())
                                {
                                    try
                                    {
                                        ImportSourceRow(clientContext, list, listMapping, fldList, field, xmlDetails, column => oracleReader[column].ToString(), true, ref camlQueryMapping);
                                        rowIndex++;
                                        if (rowIndex != 0)
                                        {
                                            int percentage = rowIndex * 100 / Math.Max(itemsCount - 1, 1);
                                            if (percentage > 100)
                                            {
                                                percentage = 100;
                                            }
                                            backgroundWorker1.ReportProgress(percentage);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLogPath = logFolder + @"\ErrorLog";
                                        WriteToLog("taskrunnerform", "EachRowIndex()", ex.Message);
                                    }
                                }
                            }
                    #endregion
                    #region ODBC Database
                            else
                                if (xmlDetails.DataSourceProvider == OdbcProvider(xmlDetails))
                                {
                                    CamlQuery camlQueryMapping = new CamlQuery();
                                    int rowIndex = 0;
                                    ExternalConnector.interfaceclass countProvider = new ExternalConnector.interfaceclass();
                                    try
                                    {
                                        itemsCount = countProvider.returnCount(selStatement, connectionString, xmlDetails.DataSourceProvider);
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLogPath = logFolder + @"\ErrorLog";
                                        WriteToLog("taskrunnerform", "RunOp_GetitemCount", ex.Message);
                                    }
                                    totalRecords = itemsCount;
                                    ResetRecordCounters();
                                    // ODBC follows the same pattern, and the count query is sent
                                    // with the ODBC connection string and provider 4.
                                    while (!bgWorker.CancellationPending && odbcReader.Read())
                                    {
                                        try
                                        {
                                            ImportSourceRow(clientContext, list, listMapping, fldList, field, xmlDetails, column => odbcReader[column].ToString(), true, ref camlQueryMapping);
                                            rowIndex++;
                                            if (rowIndex != 0)
                                            {
                                                int percentage = rowIndex * 100 / Math.Max(itemsCount - 1, 1);
                                                if (percentage > 100)
                                                {
                                                    percentage = 100;
                                                }
                                                backgroundWorker1.ReportProgress(percentage);
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            ErrorLogPath = logFolder + @"\ErrorLog";
                                            WriteToLog("taskrunnerform", "EachRowIndex()", ex.Message);
                                        }
                                    }
                                }
                    #endregion
                    // The completion entry is written once the provider loop ends, even if some
                    // rows failed and were only logged.
                    ErrorLogPath = logFolder + @"\ErrorLog";
                    WriteToLog("ListItemCreation", "ItemCreation()", "List items created / modified, Schedule task completed");
                    #region Autosync - DB Sources
                    try
                    {
                        // The sync pass deletes list items that none of this run's rows matched.
                        // RecordstobeDeleted and DeletedRecords are reset here because
                        // ResetRecordCounters does not touch them.
                        if (taskXmlDetails.AutoSync && !bgWorker.CancellationPending)
                        {
                            RecordstobeDeleted = 0; DeletedRecords = 0;
                            if (pbMain.InvokeRequired)
                            {
                                pbMain.Invoke((MethodInvoker)delegate () { pbMain.Style = ProgressBarStyle.Marquee; });
                                pbMain.Invoke((MethodInvoker)delegate () { pbMain.MarqueeAnimationSpeed = 30; });
                                lblControl.Invoke((MethodInvoker)delegate () { lblControl.Text = "Synchronizing..."; });
                            }
                            else
                            {
                                pbMain.Style = ProgressBarStyle.Marquee; pbMain.MarqueeAnimationSpeed = 30;
                                lblControl.Text = "Synchronizing...";
                            }
                            List<int> existingItemsCaml = new List<int>();
                            // Every query saved in camlList is run again and the ids it returns
                            // are collected. A query that fails is logged and skipped, and the
                            // items it would have matched are then not in the keep set.
                            foreach (var query in camlList)
                            {
                                try
                                {
                                    CamlQuery camlQuery3 = new CamlQuery();
                                    camlQuery3.ViewXml = query;
                                    // The queries run after all adds and overwrites, so the ids
                                    // collected are those of the items as they stand at the end of
                                    // the import.
                                    ListItemCollection existingItem = list.GetItems(camlQuery3);
                                    clientContext.Load(existingItem);
                                    clientContext.ExecuteQuery();
                                    foreach (ListItem item in existingItem)
                                    {
                                        existingItemsCaml.Add(item.Id);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    ErrorLogPath = logFolder + @"\ErrorLog";
                                    WriteToLog("TempTaskRuner", "AutoSync_List_Queries", ex.Message);
                                }
                            }
                            CamlQuery camlQuery2 = new CamlQuery();
                            // Recursive scope reaches items inside folders, and RowLimit caps each
                            // fetch at 1000 items.
                            camlQuery2.ViewXml = "<View Scope='Recursive'><RowLimit>1000</RowLimit></View>";
                            List<int> allItemFromList = new List<int>();
                            do
                            {
                                //get all items from the list
                                ListItemCollection listItemRe = list.GetItems(camlQuery2);
                                clientContext.Load(listItemRe);
                                clientContext.ExecuteQuery();
                                foreach (ListItem existItem in listItemRe)
                                {
                                    try
                                    {
                                        // Id, DisplayName and FileSystemObjectType are loaded with
                                        // a round trip per item. Folders are never queued for
                                        // deletion.
                                        clientContext.Load(existItem, existingItemId => existingItemId.Id, existingItemId => existingItemId.DisplayName, existingItemId => existingItemId.FileSystemObjectType);
                                        clientContext.ExecuteQuery();

                                        if (existItem.FileSystemObjectType != FileSystemObjectType.Folder)
                                        {
                                            // existingItemsCaml is a List, so each Contains is a
                                            // linear scan. The cost grows with the number of
                                            // matched ids times the number of list items.
                                            if (!existingItemsCaml.Contains(existItem.Id))
                                            {
                                                allItemFromList.Add(existItem.Id);
                                                RecordstobeDeleted++;
                                            }
                                        }
                                        camlQuery2.ListItemCollectionPosition = listItemRe.ListItemCollectionPosition;
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLogPath = logFolder + @"\ErrorLog";
                                        WriteToLog("TempTaskRuner", "AutoSync_List_Recycle", ex.Message);
                                    }
                                }
                                // Each queued id is deleted with its own ExecuteQuery, so one
                                // failed delete is logged without stopping the rest.
                                // DeletedRecords counts only the deletes that succeed.
                                foreach (var items in allItemFromList)
                                {
                                    try
                                    {
                                        ListItem itemToDelete = list.GetItemById(items);
                                        itemToDelete.DeleteObject();
                                        clientContext.ExecuteQuery();
                                        DeletedRecords++;
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLogPath = logFolder + @"\ErrorLog";
                                        WriteToLog("TempTaskRuner", "AutoSync_List_Recycle", ex.Message);
                                    }
                                }

                            } while (camlQuery2.ListItemCollectionPosition != null);
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLogPath = logFolder + @"\ErrorLog";
                        WriteToLog("TempTaskRuner", "AutoSync_OtherSrc_Queries", ex.Message);
                    }
                    #endregion
                }
                // Publishing runs after the list import, or on its own when RdbDestination is
                // "false". In that case the counters are zeroed so the run reports no record
                // totals.
                if (taskXmlDetails.RdbPublish.ToLower() == "true")
                {
                    #region Publish file (Only publishing)
                    try
                    {
                        if (taskXmlDetails.RdbDestination.ToLower() == "false")
                        {
                            totalRecords = 0;
                            ResetRecordCounters();
                        }
                        if (pbMain.InvokeRequired)
                        {
                            pbMain.Invoke((MethodInvoker)delegate () { pbMain.Style = ProgressBarStyle.Marquee; });
                            pbMain.Invoke((MethodInvoker)delegate () { pbMain.MarqueeAnimationSpeed = 30; });
                            lblControl.Invoke((MethodInvoker)delegate () { lblControl.Text = "Publishing..."; });
                        }
                        else
                        {
                            pbMain.Style = ProgressBarStyle.Marquee; pbMain.MarqueeAnimationSpeed = 30;
                            lblControl.Text = "Publishing...";
                        }
                        PublishAuthTypes authType = new PublishAuthTypes();
                        // PublishAuthType must be numeric, since int.Parse throws otherwise and
                        // the publish is logged as failed. Credentials come from the profile saved
                        // under PublishUserName.
                        authType.AuthType = int.Parse(taskXmlDetails.PublishAuthType);
                        ProfileManager obj = new ProfileManager();
                        NetworkCredential userCredential = (NetworkCredential)obj.GetNetworkCredential(taskXmlDetails.PublishUserName);
                        PublishFile objPublish = new PublishFile();
                        authType.UserName = userCredential.UserName;
                        authType.PassWord = userCredential.Password;
                        authType.PublishWndCredType = taskXmlDetails.PublishWndCredType;
                        // With the Default credential type, the literal StoredCredentials is
                        // passed in place of the stored password.
                        if (authType.PublishWndCredType == "Default")
                        {
                            authType.PassWord = "StoredCredentials";
                        }
                        #region Calling Publish file functions
                        // Providers other than 4 publish by passing SelectStatement and
                        // connectionString to publish. Provider 4 goes through listPublish with
                        // the Src* SharePoint source settings and srcCollection.
                        if (taskXmlDetails.DataSourceProvider != 4)
                        {
                            objPublish.publish(taskXmlDetails.DataSource, connectionString, taskXmlDetails.SelectStatement, taskXmlDetails.DataSourceProvider, mimeType(taskXmlDetails.PublishFileFormat), taskXmlDetails.PublishUrl, taskXmlDetails.PublishListName, taskXmlDetails.PublishFileName, taskXmlDetails.PublishOverwriteConditions, authType, false, taskXmlDetails.ExportPath, bool.Parse(taskXmlDetails.RdbPublish));
                        }
                        else
                        {
                            objPublish.listPublish(taskXmlDetails.SrcSPUrl, taskXmlDetails.SrcSpAuthType, taskXmlDetails.SrcList, taskXmlDetails.SrcWndUserName, taskXmlDetails.SrcWndCredType, mimeType(taskXmlDetails.PublishFileFormat), taskXmlDetails.PublishUrl, taskXmlDetails.PublishListName, taskXmlDetails.PublishFileName, taskXmlDetails.PublishOverwriteConditions, authType, srcCollection, false, taskXmlDetails.ExportPath, bool.Parse(taskXmlDetails.RdbPublish));
                        }
                        #endregion
                        ErrorLogPath = logFolder + @"\ErrorLog";
                        WriteToLog("ListItemCreation", "ItemCreation()", "List items created / modified, Schedule task completed");
                    }
                    catch (Exception ex)
                    {
                        ErrorLogPath = logFolder + @"\ErrorLog";
                        WriteToLog("taskrunnerform", "RunScheduledOperation_Publish", ex.Message);
                    }
                    #endregion
                }
                // Export reuses PublishFile. The format comes from the extension of ExportPath, no
                // publish credentials are passed, the export flag is set and the final publish
                // flag is false.
                if (taskXmlDetails.ExportChecked == true)
                {
                    #region Export file (Only exporting)
                    try
                    {
                        if (taskXmlDetails.RdbDestination.ToLower() == "false")
                        {
                            totalRecords = 0;
                            ResetRecordCounters();
                        }

                        if (pbMain.InvokeRequired)
                        {
                            pbMain.Invoke((MethodInvoker)delegate () { pbMain.Style = ProgressBarStyle.Marquee; });
                            pbMain.Invoke((MethodInvoker)delegate () { pbMain.MarqueeAnimationSpeed = 30; });
                            lblControl.Invoke((MethodInvoker)delegate () { lblControl.Text = "Exporting..."; });
                        }
                        else
                        {
                            pbMain.Style = ProgressBarStyle.Marquee; pbMain.MarqueeAnimationSpeed = 30;
                            lblControl.Text = "Exporting...";
                        }
                        PublishFile objPublish = new PublishFile();
                        if (taskXmlDetails.DataSourceProvider != 4)
                        {
                            objPublish.publish(taskXmlDetails.DataSource, connectionString, taskXmlDetails.SelectStatement, taskXmlDetails.DataSourceProvider, mimeType(System.IO.Path.GetExtension(taskXmlDetails.ExportPath)), taskXmlDetails.PublishUrl, taskXmlDetails.PublishListName, taskXmlDetails.PublishFileName, taskXmlDetails.PublishOverwriteConditions, null, taskXmlDetails.ExportChecked, taskXmlDetails.ExportPath, false);
                        }
                        else
                        {
                            objPublish.listPublish(taskXmlDetails.SrcSPUrl, taskXmlDetails.SrcSpAuthType, taskXmlDetails.SrcList, taskXmlDetails.SrcWndUserName, taskXmlDetails.SrcWndCredType, mimeType(System.IO.Path.GetExtension(taskXmlDetails.ExportPath)), taskXmlDetails.PublishUrl, taskXmlDetails.PublishListName, taskXmlDetails.PublishFileName, taskXmlDetails.PublishOverwriteConditions, null, srcCollection, taskXmlDetails.ExportChecked, taskXmlDetails.ExportPath, false);
                        }
                        ErrorLogPath = logFolder + @"\ErrorLog";
                        WriteToLog("ListItemCreation", "ItemCreation()", "List items created / modified, Schedule task completed");
                    }
                    catch (Exception ex)
                    {
                        ErrorLogPath = logFolder + @"\ErrorLog";
                        WriteToLog("taskrunnerform", "RunScheduledOperation_Publish", ex.Message);
                    }
                    #endregion
                }
            }
            catch (Exception Ex)
            {
                ErrorLogPath = logFolder + @"\ErrorLog";
                WriteToLog("ListItemCreation", "ItemCreation()", Ex.Message);
            }
            // This is reached after success and after a logged failure alike, because the outer
            // catch does not rethrow.
            sw.Stop();
            timer1.Stop();
        }

        /// <summary>
        /// Resets the counters of skipped, overwritten, modified and added records
        /// </summary>
        private void ResetRecordCounters()
        {
            // Clears the per-run tallies before an import loop starts. totalRecords and the
            // deletion counters are set elsewhere.
            SkippedRecords = 0;
            RecordstobeOverwritten = 0;
            RecordstobeModified = 0;
            ModifiedRecords = 0;
            RecordsTobeAdded = 0;
            AddedRecords = 0;
            OverWrittenRecords = 0;
        }

        /// <summary>
        /// Imports one source record into the destination list (skip / overwrite / update / add)
        /// </summary>
        private void ImportSourceRow(ClientContext clientContext, List list, List<ColumnMapping> listMapping, List<SP.Field> fldList, SP.Field field, TaskXmlDetails xmlDetails, Func<string, string> readValue, bool countModifiedPerItem, ref CamlQuery camlQueryMapping)
        {
            // updatekeys buffers converted non-taxonomy values and writes them after the mapping
            // loop. On the add path it collects values for the one new item; on the update path it
            // is replaced for each matched item.
            Dictionary<string, object> updatekeys = new Dictionary<string, object>();
            // The label update always goes through Invoke, which marshals it onto the thread that
            // owns the control.
            lblControl.Invoke((MethodInvoker)delegate () { lblControl.Text = "Job Progress"; });
            // itemDeleted and addItems together decide how this row is counted and whether a new
            // item is created. itemDeleted is a form field, so it is cleared for each row.
            itemDeleted = false;
            bool addItems = true;
            CamlQueryGenerator enqueryGenerator = new CamlQueryGenerator();
            List<CamlQueryElements> columnMappinglst = new List<CamlQueryElements>();
            #region For getting the query
            foreach (var mapping in listMapping)
            {
                try
                {
                    // Each key column adds the element from GetDynamicQuery to columnMappinglst,
                    // and GenerateQuery is rerun over all of them, so the final ViewXml covers
                    // every key. Without a key column, camlQueryMapping keeps the query passed in
                    // by ref, which is the previous row's.
                    if (mapping.refColumn.ToLower() == "true")
                    {
                        string keyValue = readValue(mapping.dbColumn);
                        camlQueryMapping = new CamlQuery();
                        CamlQueryElements camlQueryelement = enqueryGenerator.GetDynamicQuery(mapping, keyValue);
                        columnMappinglst.Add(camlQueryelement);
                        string generatedQuery = enqueryGenerator.GenerateQuery(columnMappinglst);
                        camlQueryMapping.ViewXml = generatedQuery;
                    }
                }
                catch (Exception Ex)
                {
                    ErrorLogPath = logFolder + @"\ErrorLog";
                    WriteToLog("ListItemCreation", "ListItemCreation()_mapping", Ex.Message);
                }
            }
            #endregion
            // The query text is saved for the sync pass, which keeps every item this query
            // matches.
            camlList.Add(camlQueryMapping.ViewXml);
            #region camlQueryMapping Logic
            // Matches are read page by page. The branch order makes Skip win over Overwrite, and
            // Overwrite over Update, when OverWriteConditions names more than one, and these
            // Contains checks are case-sensitive.
            do
            {
                // With no match, none of the three branches runs and addItems stays true, so the
                // row is added below.
                ListItemCollection listItem = list.GetItems(camlQueryMapping);
                clientContext.Load(listItem);
                clientContext.ExecuteQuery();
                // With Skip, any match stops the add, and SkippedRecords rises once per page that
                // has matches.
                if (listItem.ToList().Count != 0 && xmlDetails.OverWriteConditions.Contains("Skip"))
                {
                    addItems = false;
                    SkippedRecords++;
                }
                else
                    if (listItem.ToList().Count != 0 && xmlDetails.OverWriteConditions.Contains("Overwrite"))
                    {
                        // With Overwrite, every match is deleted one call at a time and the add
                        // below recreates the row. itemDeleted marks it as an overwrite for the
                        // counters.
                        foreach (ListItem existItem in listItem.ToList())
                        {
                            existItem.DeleteObject();
                            clientContext.ExecuteQuery();
                            RecordstobeOverwritten++;
                            itemDeleted = true;
                        }
                        addItems = true;
                    }
                    else
                        if (listItem.ToList().Count != 0 && xmlDetails.OverWriteConditions.Contains("Update"))
                        {
                            #region Update Items
                            // With Update, matches are edited in place and never added.
                            // countModifiedPerItem chooses between one count per page and one per
                            // matched item.
                            addItems = false;
                            if (!countModifiedPerItem)
                                RecordstobeModified++;
                            foreach (ListItem existItem in listItem)
                            {
                                try
                                {
                                    updatekeys = new Dictionary<string, object>();
                                    if (countModifiedPerItem)
                                        RecordstobeModified++;
                                    foreach (var mapping in listMapping)
                                    {
                                        try
                                        {
                                            string keyValue = readValue(mapping.dbColumn);
                                            // Taxonomy values are written straight to the item,
                                            // and the server version picks the route. For 14.0
                                            // (SharePoint 2010), term|guid text is built through
                                            // the taxonomy web service; otherwise
                                            // GetTaxonomyFieldValueSingle or
                                            // GetTaxonomyFieldValueMulti is called with the list
                                            // id and column.
                                            if (mapping.fldType == "TaxonomyFieldType")
                                            {
                                                try
                                                {
                                                    // ServerVersion is filled in once the context has
                                                    // executed a request, which has already happened by
                                                    // the time rows are imported.
                                                    if (clientContext.ServerVersion.ToString().StartsWith("14.0"))
                                                    {
                                                        try
                                                        {
                                                            // this will be triggered when the SP server is 2010
                                                            existItem[mapping.listColumn] = GetTaxonomyValueV14(clientContext, fldList.Find(f => f.InternalName == mapping.listColumn), xmlDetails, keyValue);
                                                        }
                                                        catch (Exception Ex)
                                                        {
                                                            ErrorLogPath = logFolder + @"\ErrorLog";
                                                            WriteToLog("ListItemCreation", "TaxUpdate_V14()", Ex.Message);
                                                        }
                                                    }
                                                    else
                                                    {
                                                        // this will be triggered when the SP server is not 2010
                                                        var strValue = GetTaxonomyFieldValueSingle(list.Id, mapping.listColumn, keyValue, xmlDetails);
                                                        existItem[mapping.listColumn] = strValue;
                                                    }
                                                }
                                                catch (Exception Ex)
                                                {
                                                    ErrorLogPath = logFolder + @"\ErrorLog";
                                                    WriteToLog("ListItemCreation", "ListItemCreation()", Ex.Message);
                                                }
                                            }
                                            else if (mapping.fldType == "TaxonomyFieldTypeMulti")
                                            {
                                                if (clientContext.ServerVersion.ToString().StartsWith("14.0"))
                                                {
                                                    try
                                                    {
                                                        string multiValue = GetTaxonomyMultiValueV14(clientContext, fldList.Find(f => f.InternalName == mapping.listColumn), xmlDetails, keyValue, "RunScheduledOperation()");
                                                        // A null result means no term resolved, so the
                                                        // column keeps its current value.
                                                        if (multiValue != null)
                                                            existItem[mapping.listColumn] = multiValue;
                                                    }
                                                    catch (Exception Ex)
                                                    {
                                                        ErrorLogPath = logFolder + @"\ErrorLog";
                                                        WriteToLog("ListItemCreation", "TaxMultiUpdate_V14()", Ex.Message);
                                                    }
                                                }
                                                else
                                                {
                                                    // this will be triggered when the SP server is not 2010
                                                    try
                                                    {
                                                        string fetchVal = GetTaxonomyFieldValueMulti(list.Id, mapping.listColumn, keyValue, xmlDetails);
                                                        existItem[mapping.listColumn] = fetchVal;
                                                    }
                                                    catch (Exception Ex)
                                                    {
                                                        ErrorLogPath = logFolder + @"\ErrorLog";
                                                        WriteToLog("ListItemCreation", "TaxMultiupdate_V15()", Ex.Message);
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                #region Other than taxonomy field
                                                try
                                                {
                                                    // Empty source values are left out, so an update
                                                    // never clears a column. A value is converted only
                                                    // when its column is among the loaded fields in
                                                    // fldList.
                                                    if (keyValue != "")
                                                    {
                                                        var fldLstMappingquery = from SP.Field items in fldList
                                                                                 where items.InternalName == mapping.listColumn
                                                                                 select items;

                                                        if (fldLstMappingquery.ToList().Count > 0)
                                                        {
                                                            // ConvertValueToFieldType receives the target item
                                                            // as well as the field. Its result is buffered, not
                                                            // assigned at once.
                                                            object res = ConvertValueToFieldType(clientContext, list, fldLstMappingquery.ToList()[0], keyValue, existItem, xmlDetails);
                                                            updatekeys.Add(mapping.listColumn, res);
                                                        }
                                                    }
                                                }
                                                catch (Exception Ex)
                                                {
                                                    ErrorLogPath = logFolder + @"\ErrorLog";
                                                    WriteToLog("ListItemCreation", "ItemUpdateLast()", Ex.Message);
                                                }
                                                #endregion
                                            }
                                        }
                                        catch (Exception Ex)
                                        {
                                            ErrorLogPath = logFolder + @"\ErrorLog";
                                            WriteToLog("ListItemCreation", "ListItemCreation()", Ex.Message);
                                        }
                                    }
                                    // Buffered values are assigned one at a time, so a value the
                                    // field rejects is logged with its key and value and the
                                    // others still apply. Update and the Id load then go in a
                                    // single round trip.
                                    foreach (var key in updatekeys)
                                    {
                                        try
                                        {
                                            existItem[key.Key] = key.Value;
                                        }
                                        catch (Exception Ex)
                                        {
                                            ErrorLogPath = logFolder + @"\ErrorLog";
                                            WriteToLog("ListItemCreation", "ListItemCreation()updatekeys_" + key.Key + "_" + key.Value, Ex.Message);
                                        }
                                    }
                                    existItem.Update();
                                    clientContext.Load(existItem, existingitemId => existingitemId.Id);
                                    clientContext.ExecuteQuery();
                                    ModifiedRecords++;
                                }
                                catch (Exception Ex)
                                {
                                    ErrorLogPath = logFolder + @"\ErrorLog";
                                    WriteToLog("ListItemCreation", "ListItemCreation()", Ex.Message);
                                }
                            }
                            #endregion
                        }
                // Carries the page position forward; the loop ends when the server reports no
                // further page.
                camlQueryMapping.ListItemCollectionPosition = listItem.ListItemCollectionPosition;
            }
            while (camlQueryMapping.ListItemCollectionPosition != null);
            #endregion

            // For dbtosplibrary tasks no item is created, and a row that would have been added is
            // counted as skipped.
            if (addItems && xmlDetails.TaskType.ToLower() == "dbtosplibrary")
                SkippedRecords++;
            if (addItems && xmlDetails.TaskType.ToLower() != "dbtosplibrary")
            {
                #region addItems
                // AddItem only prepares the new item; nothing exists on the server until the
                // ExecuteQuery after Update.
                ListItemCreationInformation ListItemCreationInformation = new ListItemCreationInformation();
                ListItem newItem = list.AddItem(ListItemCreationInformation);
                // RecordsTobeAdded counts every row about to be created, except one that replaces
                // a deleted match in Overwrite mode. In that mode the count rises only when
                // itemDeleted is false.
                if (xmlDetails.OverWriteConditions.ToLower().Contains("add") || xmlDetails.OverWriteConditions.ToLower().Contains("skip") || xmlDetails.OverWriteConditions.ToLower().Contains("update") || itemDeleted == false)
                { RecordsTobeAdded++; }
                foreach (var mapping in listMapping)
                {
                    try
                    {
                        // This is the same per-column routine as the update path, applied to the
                        // new item. Empty source values leave the column unset.
                        string keyValue = readValue(mapping.dbColumn);
                        if (mapping.fldType == "TaxonomyFieldType")
                        {
                            try
                            {
                                if (clientContext.ServerVersion.ToString().StartsWith("14.0")) // SP2010
                                {
                                    try
                                    {
                                        newItem[mapping.listColumn] = GetTaxonomyValueV14(clientContext, fldList.Find(f => f.InternalName == mapping.listColumn), xmlDetails, keyValue);
                                    }
                                    catch (Exception Ex)
                                    {
                                        ErrorLogPath = logFolder + @"\ErrorLog";
                                        WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", Ex.Message);
                                    }
                                }
                                else
                                {
                                    var strValue = GetTaxonomyFieldValueSingle(list.Id, mapping.listColumn, keyValue, xmlDetails);
                                    newItem[mapping.listColumn] = strValue;
                                }
                            }
                            catch (Exception Ex)
                            {
                                ErrorLogPath = logFolder + @"\ErrorLog";
                                WriteToLog("ListItemCreation_TaxUpdate", "ItemCreate=True()", Ex.Message);
                            }
                        }
                        else
                            if (mapping.fldType == "TaxonomyFieldTypeMulti")
                            {
                                try
                                {
                                    if (clientContext.ServerVersion.ToString().StartsWith("14.0")) // SP2010
                                    {
                                        string multiValue = GetTaxonomyMultiValueV14(clientContext, fldList.Find(f => f.InternalName == mapping.listColumn), xmlDetails, keyValue, "RunScheduledOperation");
                                        if (multiValue != null)
                                        {
                                            try
                                            {
                                                newItem[mapping.listColumn] = multiValue;
                                            }
                                            catch (Exception Ex)
                                            {
                                                ErrorLogPath = logFolder + @"\ErrorLog";
                                                WriteToLog("taskrunnerform", "RunScheduledOperation()", Ex.Message);
                                            }
                                        }
                                    }
                                    else
                                    {
                                        try
                                        {
                                            string fetchVal = GetTaxonomyFieldValueMulti(list.Id, mapping.listColumn, keyValue, xmlDetails);
                                            newItem[mapping.listColumn] = fetchVal;
                                        }
                                        catch (Exception Ex)
                                        {
                                            ErrorLogPath = logFolder + @"\ErrorLog";
                                            WriteToLog("taskrunnerform", "RunScheduledOperation()", Ex.Message);
                                        }
                                    }
                                }
                                catch (Exception Ex)
                                {
                                    ErrorLogPath = logFolder + @"\ErrorLog";
                                    WriteToLog("ListItemCreation_TaxMultiUpdate", "ItemCreate=True()", Ex.Message);
                                }
                            }
                            else
                            {
                                #region Other than taxonomy field
                                try
                                {
                                    if (keyValue != "")
                                    {
                                        var fldLstMappingquery = from SP.Field items in fldList
                                                                 where items.InternalName == mapping.listColumn
                                                                 select items;

                                        if (fldLstMappingquery.ToList().Count > 0)
                                        {
                                            object res = ConvertValueToFieldType(clientContext, list, fldLstMappingquery.ToList()[0], keyValue, newItem, xmlDetails);
                                            updatekeys.Add(mapping.listColumn, res);
                                        }
                                    }
                                }
                                catch (Exception Ex)
                                {
                                    ErrorLogPath = logFolder + @"\ErrorLog";
                                    WriteToLog("taskrunnerform", "RunScheduledOperation()", Ex.Message);
                                }
                                #endregion
                            }
                    }
                    catch (Exception Ex)
                    {
                        ErrorLogPath = logFolder + @"\ErrorLog";
                        WriteToLog("ListItemCreation_Last", "ItemCreate=True()", Ex.Message);
                    }
                }
                foreach (var key in updatekeys)
                {
                    try
                    {
                        newItem[key.Key] = key.Value;
                    }
                    catch (Exception Ex)
                    {
                        ErrorLogPath = logFolder + @"\ErrorLog";
                        WriteToLog("ListItemCreation", "ListItemCreation()updatekeys_" + key.Key + "_" + key.Value, Ex.Message);
                    }
                }
                // The item is created on the server only at this ExecuteQuery. If it throws, the
                // caller's per-row catch logs it and no added count is recorded.
                newItem.Update();
                clientContext.Load(newItem, existingitemId => existingitemId.Id);
                clientContext.ExecuteQuery();
                // In Overwrite mode a created row counts as overwritten when a match was deleted
                // above, and as added otherwise. In the other modes every created row counts as
                // added.
                if (xmlDetails.OverWriteConditions.ToLower().Contains("overwrite"))
                {
                    if (itemDeleted == true)
                    { OverWrittenRecords++; }
                    else
                    { AddedRecords++; }
                }
                else if (xmlDetails.OverWriteConditions.ToLower().Contains("add") || xmlDetails.OverWriteConditions.ToLower().Contains("skip") || xmlDetails.OverWriteConditions.ToLower().Contains("update"))
                {
                    if (addItems == true)
                    { AddedRecords++; }
                }
                #endregion
            }
        }

        /// <summary>
        /// Creates the taxonomy web service client with the credential saved for the task
        /// </summary>
        private Taxonomywebservice CreateTaxonomyService(ClientContext clientContext, TaskXmlDetails xmlDetails)
        {
            Taxonomywebservice taxonomymanSrv = new Taxonomywebservice();
            // The service address is the site collection URL plus the taxonomy client service
            // path, so clientContext.Site.Url must already be loaded, as
            // RunScheduledLibraryOperation does before the import.
            taxonomymanSrv.Url = clientContext.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
            // this code block will get the credential used while creating the task
            ProfileManager objGetCredential = new ProfileManager();
            NetworkCredential networkCredentialSrv = (NetworkCredential)objGetCredential.GetNetworkCredential(xmlDetails.DestWndUserName);
            if (networkCredentialSrv.UserName.Contains("\\"))
            {
                string[] credSeprated = networkCredentialSrv.UserName.Split('\\');
                taxonomymanSrv.Credentials = new System.Net.NetworkCredential(credSeprated[1], networkCredentialSrv.Password, credSeprated[0]);
            }
            else
            { taxonomymanSrv.Credentials = new System.Net.NetworkCredential(networkCredentialSrv.UserName, networkCredentialSrv.Password); }
            return taxonomymanSrv;
        }

        /// <summary>
        /// Reads the SspId and TermSetId properties from the schema of a taxonomy field
        /// </summary>
        private void ReadTermSetProperties(SP.Field field, out string sspIdName, out string TermSetId)
        {
            sspIdName = string.Empty;
            TermSetId = string.Empty;
            // Scans every Property element in the field's SchemaXml for Name and Value child
            // pairs. A later SspId or TermSetId overrides an earlier one, one that is not found
            // stays empty, and a malformed entry is logged while the scan continues.
            var parse = XElement.Parse(field.SchemaXml);
            foreach (var p in parse.Descendants("Property"))
            {
                try
                {
                    var nameattr = p.Element("Name");
                    var valueattr = p.Element("Value");
                    if (nameattr != null && valueattr != null)
                    {
                        switch (nameattr.Value)
                        {
                            case "SspId": sspIdName = valueattr.Value;
                                break;
                            case "TermSetId": TermSetId = valueattr.Value;
                                break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogPath = logFolder + @"\ErrorLog";
                    WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                }
            }
        }

        /// <summary>
        /// Builds the value of a single taxonomy field for SharePoint 2010 (term|guid)
        /// </summary>
        private string GetTaxonomyValueV14(ClientContext clientContext, SP.Field field, TaskXmlDetails xmlDetails, string keyValue)
        {
            Taxonomywebservice taxonomymanSrv = CreateTaxonomyService(clientContext, xmlDetails);
            string sspIdName;
            string TermSetId;
            ReadTermSetProperties(field, out sspIdName, out TermSetId);
            // getTermValue is called with the two ids and its reply is parsed as XML. FindTermGuid
            // looks the source text up in it, and the result joins the text and the id with '|'.
            string valXmlResult = getTermValue(taxonomymanSrv, sspIdName, TermSetId);
            XElement xeleResult = XElement.Parse(valXmlResult);
            // look for the source value among the terms and fetch the corresponding term id
            string fetchGUIDforTerm = FindTermGuid(xeleResult, keyValue);
            return keyValue + "|" + fetchGUIDforTerm;
        }

        /// <summary>
        /// Builds the value of a multi taxonomy field for SharePoint 2010 (term|guid;term|guid)
        /// Returns null when no term value was resolved.
        /// </summary>
        private string GetTaxonomyMultiValueV14(ClientContext clientContext, SP.Field field, TaskXmlDetails xmlDetails, string keyValue, string valueErrorMethod)
        {
            // Source text such as "A;B" is split on ';' and each part is resolved separately.
            Taxonomywebservice taxonomymanSrv = CreateTaxonomyService(clientContext, xmlDetails);
            // if the Meta data info consist multiple values. we get them as text Cloud;SharePoint
            // inorder to parse the values we use the following code
            string str = keyValue;
            string[] valExplode = str.Split(';');
            string strFinal = string.Empty;
            List<string> lstStr = new List<string>();
            foreach (var val in valExplode)
            {
                try
                {
                    string sspIdName;
                    string TermSetId;
                    // The term set is looked up again for every part. A part whose lookup throws
                    // is logged and dropped.
                    ReadTermSetProperties(field, out sspIdName, out TermSetId);
                    string valXmlResult = getTermValue(taxonomymanSrv, sspIdName, TermSetId);
                    XElement xeleResult = XElement.Parse(valXmlResult);
                    string fetchGUIDforTerm = FindTermGuid(xeleResult, val);
                    // Each part becomes "text|guid;", keeping the source text as the label.
                    lstStr.Add(val + "|" + fetchGUIDforTerm + ";");
                }
                catch (Exception ex)
                {
                    ErrorLogPath = logFolder + @"\ErrorLog";
                    WriteToLog("taskrunnerform", valueErrorMethod, ex.Message);
                }
            }
            // A null return tells callers to leave the column unchanged when no part resolved.
            if (lstStr.Count == 0)
                return null;
            // Each entry is put in front of the ones before it, so the order is reversed. "A|g1;"
            // and "B|g2;" become "B|g2;A|g1;", and then the trailing ';' is trimmed.
            foreach (var v in lstStr)
            {
                strFinal = v + strFinal;
            }
            return strFinal.TrimEnd(';');
        }
    }
}
