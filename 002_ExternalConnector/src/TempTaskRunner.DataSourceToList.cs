/*
 * Copies rows from a SQL Server, Oracle, ODBC or file source into a SharePoint list on a schedule.
 * Each row is matched against existing items by its key columns and then skipped, overwritten,
 * updated or added according to the task settings. RunScheduledLibraryOperation opens the source,
 * authenticates one ClientContext, resolves the mapped list fields and their type limits, then
 * sends every source row through the same match-and-write sequence. Results go to form-level
 * counters, a status label and BackgroundWorker progress. Afterwards it can delete list items no
 * source row matched, and hand the source to PublishFile for publishing or export.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Microsoft.SharePoint.Client;
using System.Net;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Data.Odbc;
using System.IO;
using System.Collections;
using System.Xml.Linq;
using System.Xml.XPath;
using System.IO.Compression;
using System.Security.Principal;
using System.Xml.Serialization;
using System.Runtime.InteropServices;
using Microsoft.SharePoint.Client.Taxonomy;
using DirectoryServices = System.DirectoryServices;
using System.Data.OracleClient;
using System.Data.Common;
using System.Management.Automation.Runspaces;
using System.Management.Automation;
using System.Net.Mail;

using MailMessageProp = System.Net.Mail.MailMessage;
using MicrosoftExchange = Microsoft.Exchange.WebServices.Data;
using Microsoft.Exchange.WebServices.Data;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography;
using System.Security;
using Microsoft.Win32;
using System.Runtime.InteropServices.ComTypes;


namespace ExternalConnector
{
    public partial class TempTaskRunner : System.Windows.Forms.Form
    {
        #region TaskRunnerMethods

		
        /// <summary>
        /// Runs one complete scheduled transfer. mappingDetails pairs source columns with list
        /// columns and marks the key columns used for matching. xmlDetails carries the source,
        /// destination and overwrite settings; the readerSetting field holds the destination, sync,
        /// publish and export switches. The phases run in a fixed order: open the source,
        /// authenticate, resolve fields, process rows, sync deletions, publish, export. Almost
        /// every step catches and logs its own exceptions, so a failing row, column or phase is
        /// written to the error log and the run continues. Nothing is rethrown to the caller.
        /// </summary>
        public void RunScheduledLibraryOperation(List<ColumnMapping> mappingDetails, GetXmlDetails xmlDetails)
        {
            // connectionString is kept at method scope because the publish and export phases at
            // the end reuse the string the source branch built. For the file providers 2 and 3 it
            // stays empty.
            string connectionString = string.Empty;
            string commandText = string.Empty;
            // ctx and list are declared outside the try so the row loops and the AutoSync pass
            // share one authenticated context and one resolved list object.
            ClientContext ctx = null;
            List list = null;
            try
            {
                // Progress is reported through bgWorker, so this method is expected to run off the
                // UI thread. Control changes are marshalled with Invoke when required and set
                // directly only when already on the UI thread.
                if (progMain.InvokeRequired)
                {
                    progMain.Invoke((MethodInvoker)delegate
                    {
                        progMain.Style = ProgressBarStyle.Blocks;
                    });
                }
                else
                {
                    progMain.Style = ProgressBarStyle.Blocks;
                }
               
                // Both strings are cleared again before the provider branches, so each provider
                // starts from an empty connection string and command.
                connectionString = "";
                commandText = "";
                // Only the file providers 2 and 3 fill this table. The database providers stream
                // rows through readers held in form fields, so for them the table stays empty.
                DataTable filteredTable = new DataTable();
                // Provider 0 is SQL Server. The reader opened here is stored in the readsqlData
                // field and consumed much later by the provider 0 row loop, so the connection has
                // to stay open until that loop finishes.
                if (xmlDetails.DataSourceProvider == 0)
                {
                    try
                    {
                        // Windows authentication uses the identity the process runs under, so no
                        // stored credential is read and the string carries Integrated Security
                        // only.
                        if (xmlDetails.DbAuthType == "WindowsAuthentication")
                        {
                            connectionString = string.Format("Data Source={0}; Initial Catalog={1}; Integrated Security=True;", xmlDetails.DataSource, xmlDetails.DataBaseName);
                        }
                        else if (xmlDetails.DbAuthType == "SqlAuthentication")
                        {
                            // SQL logins come from ProfileManager, looked up by the stored
                            // DbUserName, so the task settings hold only the profile name. The
                            // user name and password then go through a builder into the
                            // connection string.
                            ProfileManager prof = new ProfileManager();
                            NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DbUserName);
                            connectionString = new SqlConnectionStringBuilder { DataSource = xmlDetails.DataSource, InitialCatalog = xmlDetails.DataBaseName, UserID = nc.UserName, Password = nc.Password }.ConnectionString;
                        }
                        commandText = xmlDetails.SelectStatement;
                        // sqlConn and readsqlData are form fields rather than locals. This is what
                        // lets the provider 0 row loop further down read from them after this
                        // block has ended.
                        sqlConn = new SqlConnection(connectionString);
                        SqlCommand sqlCmd = new SqlCommand(commandText, sqlConn);
                        sqlConn.Open();
                        // A CommandTimeout of 0 makes ADO.NET wait without limit, so a
                        // long-running SELECT is not cut off by the default 30-second timeout.
                        sqlCmd.CommandTimeout = 0;
                        readsqlData = sqlCmd.ExecuteReader();
                    }
                    catch (Exception ex)
                    {
                        // A failed connect or query is only logged here. Execution continues into
                        // the SharePoint phase.
                        ErrorLog objError = new ErrorLog();
                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                        objError.WriteToLog("RunScheduledOperation", "DataSourceProvider!4", ex.Message);
                    }
                }
                // Provider 1 is Oracle through System.Data.OracleClient. This if starts a new
                // else-if chain, so for provider 0 none of the branches below match and only the
                // SQL Server block above has run.
                if (xmlDetails.DataSourceProvider == 1)
                {
                    try
                    {
                        if (xmlDetails.DbAuthType == "WindowsAuthentication")
                        {
                            // With integrated security the builder sets only the data source and
                            // the Integrated Security flag; no user name or password goes into the
                            // string.
                            OracleConnectionStringBuilder builder;
                            builder = new OracleConnectionStringBuilder();
                            builder.DataSource = xmlDetails.DataSource;
                            builder.IntegratedSecurity = true;
                            connectionString = builder.ConnectionString;
                        }
                        else if (xmlDetails.DbAuthType == "SqlAuthentication")
                        {
                            // Uses the same ProfileManager lookup as the SQL Server path. Here the
                            // credential is written through OracleConnectionStringBuilder, which
                            // escapes values that contain separator characters instead of pasting
                            // them into a format string.
                            ProfileManager prof = new ProfileManager();
                            NetworkCredential networkCredentials = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DbUserName);
                            OracleConnectionStringBuilder builder;
                            builder = new OracleConnectionStringBuilder();
                            builder.DataSource = xmlDetails.DataSource;
                            builder.IntegratedSecurity = false;
                            builder.UserID = networkCredentials.UserName;
                            builder.Password = networkCredentials.Password;
                            connectionString = builder.ConnectionString;
                        }
                        commandText = xmlDetails.SelectStatement;
                        // oraclesqlConn and readoraclesqlData are form fields read later by the
                        // provider 1 row loop, so the connection stays open past this block.
                        oraclesqlConn = new OracleConnection(connectionString);
                        OracleCommand oraclesqlCmd = new OracleCommand(commandText, oraclesqlConn);
                        oraclesqlConn.Open();
                        oraclesqlCmd.CommandTimeout = 0;
                        readoraclesqlData = oraclesqlCmd.ExecuteReader();
                    }
                    catch (Exception ex)
                    {
                        // An Oracle connect or query failure is logged under the same tags as the
                        // SQL Server one, and the run continues.
                        ErrorLog objError = new ErrorLog();
                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                        objError.WriteToLog("RunScheduledOperation", "DataSourceProvider!4", ex.Message);
                    }
                }
                else if (xmlDetails.DataSourceProvider == 2 || xmlDetails.DataSourceProvider == 3)
                {
                    // Providers 2 and 3 load the entire source into filteredTable in one call to
                    // PullData. connectionString is still empty when it is passed, and xmlDetails
                    // is handed over with it.
                    commandText = xmlDetails.SelectStatement;
                    filteredTable = this.PullData(connectionString, commandText, xmlDetails);
                }
                else if (xmlDetails.DataSourceProvider == OdbcProvider(xmlDetails))
                {
                    // ODBC (provider 5 in a DB-to-list task, 4 in a library task). Unlike the SQL Server and Oracle blocks this one has no
                    // local try, so a connection failure jumps to the outer catch and ends the run
                    // before any SharePoint, publish or export work.
                    commandText = xmlDetails.SelectStatement;
                    connectionString = BuildOdbcConnectionString(xmlDetails.OdbcDriver, xmlDetails);
                    odbcConn = new OdbcConnection(connectionString);
                    OdbcCommand odbcCmd = new OdbcCommand(commandText, odbcConn);
                    odbcConn.Open();
                    odbcCmd.CommandTimeout = 0;
                    // readodbcData is a form field consumed by the ODBC row loop, so the
                    // ODBC connection also has to stay open until then.
                    readodbcData = odbcCmd.ExecuteReader();
                }
				// One ClientContext serves the whole run. The authentication type is compared in
				// lower case, so any casing in the task settings matches. An unrecognised type
				// leaves the context with no authentication set up here.
				ctx = new ClientContext(xmlDetails.DestinationUrl);
                if (xmlDetails.DestSPAuthenticationType.ToLower() == "federatedauthentication")
                {
                    try
                    {
                        // The handler runs before every request the context sends. Each request
                        // gets a new cookie container filled from the cookies held in the coll
                        // field, and its proxy uses the default network credentials. The cookies
                        // must already be in coll before the first ExecuteQuery.
                        ctx.ExecutingWebRequest += delegate(object senderWebRequest, WebRequestEventArgs eWebRequest)
                        {
                            eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                            eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                            // The container is rebuilt for each request, so only the cookies in
                            // coll are sent. Cookies the server sets in a response are not carried
                            // into the next request.
                            foreach (Cookie c in coll)
                            {
                                eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(c);
                            }
                        };
                    }
                    catch (Exception ex)
                    {
                        // Attaching the handler is logged on failure and the context carries on
                        // without the cookie hook.
                        ErrorLog objError = new ErrorLog();
                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                        objError.WriteToLog("ListItemCreation", "ListItemCreation()_CookieColl", ex.Message);
                    }
                }
                else if (xmlDetails.DestSPAuthenticationType.ToLower() == "formsauthentication")
                {
                    // Forms sign-in uses the destination profile's user name and password. The
                    // context signs in with them when it first contacts the server.
                    ProfileManager prof = new ProfileManager();
                    NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                    ctx.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                    ctx.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(nc.UserName, nc.Password);
                }
                else if (xmlDetails.DestSPAuthenticationType.ToLower() == "cloudauthentication")
                {
                    try
                    {
                        // SharePoint Online sign-in takes the password only as a SecureString, so
                        // the plain-text password from the profile is copied into one character by
                        // character.
                        ProfileManager prof = new ProfileManager();
                        NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                        SecureString password = new SecureString();
                        foreach (char c in nc.Password) password.AppendChar(c);
                        ctx.Credentials = new SharePointOnlineCredentials(nc.UserName, password);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog objError = new ErrorLog();
                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                        objError.WriteToLog("ListItemCreation", "ListItemCreation()_CookieColl", ex.Message);
                    }
                }
                else if (xmlDetails.DestSPAuthenticationType.ToLower() == "windowsauthentication")
                {
                    try
                    {
                        // "default" (any casing) uses the credentials of the account running the
                        // scheduler. Any other value loads a stored profile by DestWndUserName.
                        if (xmlDetails.WndCredType.ToLower() == "default")
                        {
                            ctx.Credentials = System.Net.CredentialCache.DefaultCredentials;
                        }
                        else
                        {
                            ProfileManager prof = new ProfileManager();
                            NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                            if (nc.UserName.Contains("\\"))
                            {
                                string[] domainwithuser = nc.UserName.Split('\\');
                                ctx.Credentials = new System.Net.NetworkCredential(domainwithuser[1], nc.Password, domainwithuser[0]);
                            }
                            else
                            {
                                ctx.Credentials = new System.Net.NetworkCredential(nc.UserName, nc.Password);
                            }
                            // ServicePointManager is process-wide. From here on every HTTPS call
                            // in the process, not just this context, uses
                            // ValidateServerCertificate to decide whether a server certificate is
                            // accepted.
                            System.Net.ServicePointManager.ServerCertificateValidationCallback = ValidateServerCertificate;
                            try
                            {
                                // The header is added to every request. It tells a server offering
                                // both Windows and forms sign-in that this client does not accept
                                // the forms login, so the Windows credential set above is used.
                                ctx.ExecutingWebRequest += delegate(object objsender, WebRequestEventArgs obje)
                                {
                                    obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                                };
                            }
                            catch (Exception ex)
                            {
                                ErrorLog objError = new ErrorLog();
                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                objError.WriteToLog("TempTaskRunner", "RunScheduledOperation()", ex.Message);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any failure while preparing Windows credentials is logged and the
                        // context is used as it stands.
                        ErrorLog objError = new ErrorLog();
                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                        objError.WriteToLog("ListItemCreation", "ListItemCreation()_WindowsAuth", ex.Message);
                    }
                }

                // The list-writing phase runs only when the destination switch in readerSetting is
                // the text "true" in any casing. Otherwise the method goes straight to publish and
                // export with the source reader still open.
                if (readerSetting.RdbDestination.ToLower() == "true")
                {
                    // The list collection is loaded first so the GetByTitle call below resolves
                    // against this web's lists.
                    ListCollection listCollection = ctx.Web.Lists;
                    ctx.Load(listCollection);
                    string DestListName = xmlDetails.DestList;
                    ctx.ExecuteQuery();
                    list = null;
                    List<ColumnMapping> maplist = new List<ColumnMapping>();
                    // GetByTitle is lazy. A wrong title only surfaces at the ExecuteQuery after
                    // ctx.Load(list), which is outside any inner try, so the outer catch logs it
                    // and the rest of the run, including publish and export, is skipped.
                    list = listCollection.GetByTitle(xmlDetails.DestList);
                    // Newly created lists and library tasks get their columns created from the
                    // mapping before the list is loaded, so the field lookups that follow can find
                    // them. ListCreated is compared as the exact lower-case text "true".
                    if (xmlDetails.ListCreated == "true" || xmlDetails.TaskType == "dbtosplibrary")
                    {
                        CreateColumns(ctx, xmlDetails.DestList, mappingDetails);
                    }
                    ctx.Load(list);
                    ctx.ExecuteQuery();
                    // fld is reused across the mapping loop, so after the loop it still refers to
                    // the field loaded for the last mapping that got that far.
                    Microsoft.SharePoint.Client.Field fld = null;
                    Microsoft.SharePoint.Client.Field relatedfield = null;
                    // First pass over the mapping. Each mapped list column title is resolved to
                    // its internal name and type string, producing maplist, which every later step
                    // uses instead of mappingDetails.
                    foreach (ColumnMapping item in mappingDetails)
                    {
                        try
                        {
                            ColumnMapping clmapping = new ColumnMapping();
                            string colAppnded = string.Empty;
                            string listCol = string.Empty;
                            string dbCol = string.Empty;
                            string refcol = string.Empty;
                            // A mapping with either side missing is carried forward as all nulls
                            // and then dropped by the check below, so half-filled grid rows are
                            // ignored rather than failing.
                            if (item.dbColumn != null && item.listColumn != null)
                            {
                                listCol = item.listColumn;
                                dbCol = item.dbColumn;
                                string refColumn = item.refColumn;
                                if (refColumn != null)
                                {
                                    refcol = refColumn.ToString();
                                }
                                else
                                {
                                    // A missing key flag defaults to "false", so that column is
                                    // written but never used for matching.
                                    refcol = "false";
                                }
                            }
                            else
                            {
                                listCol = null;
                                dbCol = null;
                                refcol = null;
                            }
                            if (listCol != null && dbCol != null)
                            {
                                // Everything from the first "(" onward is cut off and the rest
                                // trimmed before lookup. For example "Amount (Currency)" becomes
                                // "Amount". A column title that itself contains "(" is cut at its
                                // first bracket.
                                colAppnded = listCol.Split('(')[0].Trim();
                                fld = list.Fields.GetByTitle(colAppnded);
                                // Only the four needed properties are requested. Each mapped
                                // column costs one round trip here, so the number of server calls
                                // grows with the mapping size.
                                ctx.Load(fld, fldTitle => fldTitle.Title, fldTitle => fldTitle.InternalName, fldTitle => fldTitle.TypeAsString, fldTitle => fldTitle.SchemaXml);
                                ctx.ExecuteQuery();
                                // For BusinessData (external data) columns, the schema's
                                // RelatedField attribute names a companion field whose internal
                                // name is loaded. A schema without that attribute throws on
                                // .Value, and the catch drops the column from maplist.
                                if (fld.TypeAsString == "BusinessData")
                                {
                                    XDocument schemastr = XDocument.Parse(fld.SchemaXml);
                                    XElement root = schemastr.Root;
                                    XAttribute RelatedField = root.Attribute("RelatedField");
                                    string titleInt = RelatedField.Value.ToString();
                                    relatedfield = list.Fields.GetByInternalNameOrTitle(titleInt);
                                    ctx.Load(relatedfield, related => related.InternalName);
                                    ctx.ExecuteQuery();
                                }
                                // From here on listColumn holds the internal name and fldType the
                                // type string. The row loops compare fldType against
                                // "TaxonomyFieldType" and "TaxonomyFieldTypeMulti" to choose how
                                // to write a value.
                                clmapping.listColumn = fld.InternalName;
                                clmapping.fldType = fld.TypeAsString;
                                // The source column name gets the same bracket cut, so "OrderId
                                // (int)" becomes "OrderId". This is the name used to index the
                                // DataRow or reader in every row loop. dbfldtype only loses
                                // trailing ")" characters.
                                clmapping.dbColumn = dbCol.Split('(')[0].Trim();
                                clmapping.refColumn = refcol;
                                clmapping.dbfldtype = item.dbfldtype.TrimEnd(')');
                                maplist.Add(clmapping);
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog objError = new ErrorLog();
                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                            // A column that fails to resolve is logged and left out of maplist, so
                            // it is neither matched nor written for any row.
                            objError.WriteToLog("ListItemCreation", "ListItemCreation()_grdViewMappings", ex.Message);
                        }
                    }
                    // The full field collection and the site URL are loaded next. Site.Url is
                    // needed later to build the taxonomy web service address for servers reporting
                    // version 14.0.
                    ctx.Load(list.Fields);
                    ctx.ExecuteQuery();
                    ctx.Load(ctx.Site, siteUrl => siteUrl.Url);
                    ctx.ExecuteQuery();
                    // queries is a form field rebuilt on every run. The row loops add one CAML
                    // string per processed row, and AutoSync replays them to find the items the
                    // source still covers.
                    queries = new List<string>();
                    // fields holds the loaded Field objects for the mapped columns. The
                    // plain-field branches of the row loops pick the matching one by internal name
                    // and pass it to ConvertValueToFieldType; the taxonomy branches read its SchemaXml.
                    List<Microsoft.SharePoint.Client.Field> fields = new List<Microsoft.SharePoint.Client.Field>();
                    // numberFields, currencyFields and choiceFields are recreated here so they
                    // hold only this run's limits and choices, filled by the loop below.
                    numberFields = new List<NumFld>();
                    currencyFields = new List<SiteNumFld>();
                    choiceFields = new List<Fld>();
                    foreach (ColumnMapping item in maplist)
                    {
                        try
                        {
                            // Second pass over maplist. Each field is loaded with its kind, and
                            // typed details are fetched for the kinds that limit values. A column
                            // that fails here is logged and left out of fields, so the plain-field
                            // branches later find no match and skip its values.
                            Microsoft.SharePoint.Client.Field field = list.Fields.GetByInternalNameOrTitle(item.listColumn);
                            ctx.Load(field, f => f.FieldTypeKind, f => f.Title, f => f.InternalName, f => f.TypeAsString, f => f.SchemaXml);
                            ctx.ExecuteQuery();
                            fields.Add(field);
                            if (field.FieldTypeKind == FieldType.Number)
                            {
                                // CastTo gives a typed proxy over the same field so MinimumValue
                                // and MaximumValue can be requested. Each number field costs one
                                // more round trip.
                                FieldNumber fieldNumber = ctx.CastTo<FieldNumber>(list.Fields.GetByInternalNameOrTitle(field.InternalName));
                                ctx.Load(fieldNumber, fldminValue => fldminValue.MinimumValue, fldminValue => fldminValue.MaximumValue);
                                ctx.ExecuteQuery();
                                NumFld numberInfo = new NumFld();
                                numberInfo.FldInternalName = field.InternalName;
                                numberInfo.FldMinValue = fieldNumber.MinimumValue;
                                numberInfo.FldMaxValue = fieldNumber.MaximumValue;
                                numberFields.Add(numberInfo);
                            }
                            else if (field.FieldTypeKind == FieldType.Currency)
                            {
                                // Currency fields get the same minimum and maximum capture as
                                // number fields, stored separately in currencyFields.
                                FieldCurrency fieldCurrency = ctx.CastTo<FieldCurrency>(list.Fields.GetByInternalNameOrTitle(field.InternalName));
                                ctx.Load(fieldCurrency, fldminValue => fldminValue.MinimumValue, fldminValue => fldminValue.MaximumValue);
                                ctx.ExecuteQuery();
                                SiteNumFld currencyInfo = new SiteNumFld();
                                currencyInfo.FldInternalName = field.InternalName;
                                currencyInfo.FldMinValue = fieldCurrency.MinimumValue;
                                currencyInfo.FldMaxValue = fieldCurrency.MaximumValue;
                                currencyFields.Add(currencyInfo);
                            }
                            else if (field.FieldTypeKind == FieldType.Choice || field.FieldTypeKind == FieldType.MultiChoice)
                            {
                                // Choice and MultiChoice share this branch. FieldChoice derives
                                // from FieldMultiChoice, so reading Choices through the base type
                                // works for both kinds.
                                FieldChoice fieldChoice = ctx.CastTo<FieldChoice>(list.Fields.GetByInternalNameOrTitle(field.InternalName));
                                ctx.Load(fieldChoice, fieldToUpdate => fieldToUpdate.Choices);
                                ctx.ExecuteQuery();
                                Fld choiceInfo = new Fld();
                                choiceInfo.FldInternamName = field.InternalName;
                                choiceInfo.FldChoices = ((FieldMultiChoice)fieldChoice).Choices;
                                choiceFields.Add(choiceInfo);
                            }
                            else if (field.FieldTypeKind == FieldType.Lookup)
                            {
                                // A lookup field's LookupList holds the target list's GUID as
                                // text, and LookupField names the target column. Both are resolved
                                // with extra round trips and stored together in lookupFields.
                                FieldLookup lookupfd = ctx.CastTo<FieldLookup>(field);
                                ctx.Load(lookupfd);
                                ctx.ExecuteQuery();
                                List lookuplst = ctx.Web.Lists.GetById(new Guid(lookupfd.LookupList));
                                ctx.Load(lookuplst);
                                ctx.ExecuteQuery();
                                Microsoft.SharePoint.Client.Field Lookupfield = lookuplst.Fields.GetByInternalNameOrTitle(lookupfd.LookupField);
                                ctx.Load(Lookupfield, lookupProperty => lookupProperty.InternalName);
                                ctx.ExecuteQuery();
                                Lookup_Info lookupInfo = new Lookup_Info();
                                lookupInfo.FldInternalName = field.InternalName;
                                lookupInfo.LookUpList = lookuplst;
                                lookupInfo.LookUpField = Lookupfield;
                                lookupFields.Add(lookupInfo);
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog objError = new ErrorLog();
                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                            objError.WriteToLog("ListItemCreation", "ListItemCreation()_mapping", ex.Message);
                        }
                    }
                    // File sources are walked by row index over filteredTable, which PullData
                    // filled completely. The three reader branches below do the same work over
                    // forward-only readers, so a change to the matching or writing rules here
                    // usually has to be repeated in all four.
                    if (xmlDetails.DataSourceProvider == 2 || xmlDetails.DataSourceProvider == 3)
                    {
                        // All run counters are zeroed so the totals reported after the run cover
                        // this run only.
                        totalRecords = 0;
                        CamlQuery camlQuery = new CamlQuery();
                        // olItems and totalRecords both take the table's row count, used later for
                        // progress and for the totals shown after the run.
                        olItems = filteredTable.Rows.Count;
                        totalRecords = olItems;
                        SkippedRecords = 0;
                        RecordstobeOverwritten = 0;
                        RecordstobeModified = 0;
                        ModifiedRecords = 0;
                        RecordsTobeAdded = 0;
                        AddedRecords = 0;
                        OverWrittenRecords = 0;
                        int rowIndex = 0;
                        // Equivalent to rowIndex < Rows.Count. With an empty table the body never
                        // runs and all counters stay at zero.
                        while (!(rowIndex > filteredTable.Rows.Count - 1))
                        {
                            if (bgWorker.CancellationPending) break;
                            // dictVals collects converted values for plain fields so they can be
                            // assigned after all mappings are read. Assigning each key separately
                            // means one rejected value does not stop the others.
                            Dictionary<string, Object> dictVals = new Dictionary<string, Object>();
                            try
                            {
                                // Shows the zero-based index of the row being processed. Invoke
                                // runs the change on the UI thread and waits for it.
                                lblStatus.Invoke((MethodInvoker)delegate
                                {
                                    lblStatus.Text = rowIndex.ToString();
                                });
                                // itemCreate starts true and is cleared when a match is skipped or
                                // updated. The itemDeleted field records whether an overwrite
                                // removed matches, which decides which counter a newly created
                                // item is tallied under.
                                bool itemCreate = true;
                                itemDeleted = false;
                                // A new generator and element list for each row keep one row's key
                                // values from leaking into the next row's query.
                                CamlQueryGenerator camlQueryGenerator = new CamlQueryGenerator();
                                List<CamlQueryElements> camlqueryfinal = new List<CamlQueryElements>();
                                foreach (ColumnMapping item in maplist)
                                {
                                    try
                                    {
                                        // Only key columns take part in matching. After each key
                                        // column the whole query is regenerated from every element
                                        // collected so far, so the last query built covers all key
                                        // columns of the row.
                                        if (item.refColumn.ToLower() == "true")
                                        {
                                            // The DataRow indexer throws when the named column is
                                            // not in the table. The catch logs it, and that key
                                            // column is left out of the row's query.
                                            string ValueColumn = filteredTable.Rows[rowIndex][item.dbColumn].ToString();
                                            camlQuery = new CamlQuery();
                                            CamlQueryElements camlqueryreturn = camlQueryGenerator.GetDynamicQuery(item, ValueColumn);
                                            camlqueryfinal.Add(camlqueryreturn);
                                            string generatequery = camlQueryGenerator.GenerateQuery(camlqueryfinal);
                                            camlQuery.ViewXml = generatequery;
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog objError = new ErrorLog();
                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                        objError.WriteToLog("ListItemCreation", "ListItemCreation()_mapping", ex.Message);
                                    }
                                }
                                // The row's query is saved for AutoSync, which reruns every saved
                                // query to learn which list items the source still covers.
                                queries.Add(camlQuery.ViewXml);
                                // Matching items are fetched page by page while the server returns
                                // a continuation position. Each page is decided on its own, so a
                                // row whose matches span several pages is skipped, overwritten or
                                // updated once per page.
                                do
                                {
                                    ListItemCollection camlQueryListItems = list.GetItems(camlQuery);
                                    ctx.Load(camlQueryListItems);
                                    ctx.ExecuteQuery();
                                    // Mode names are matched case-sensitively here and tested in
                                    // the order Skip, Overwrite, Update. A condition string naming
                                    // more than one mode acts on the first found. A page with no
                                    // matches runs none of these branches and leaves itemCreate
                                    // true.
                                    if (camlQueryListItems.ToList<ListItem>().Count != 0 && xmlDetails.OverWriteConditions.Contains("Skip"))
                                    {
                                        itemCreate = false;
                                        SkippedRecords++;
                                    }
                                    else if (camlQueryListItems.ToList<ListItem>().Count != 0 && xmlDetails.OverWriteConditions.Contains("Overwrite"))
                                    {
                                        // Overwrite deletes every matching item on the page, one
                                        // ExecuteQuery per delete, and then lets the row fall
                                        // through to item creation below, so the row replaces its
                                        // matches.
                                        foreach (ListItem oListItem in camlQueryListItems.ToList())
                                        {
                                            oListItem.DeleteObject();
                                            ctx.ExecuteQuery();
                                            RecordstobeOverwritten++;
                                            itemDeleted = true;
                                        }
                                        itemCreate = true;
                                    }
                                    else if (camlQueryListItems.ToList<ListItem>().Count != 0 && xmlDetails.OverWriteConditions.Contains("Update"))
                                    {
                                        // Update edits every matching item in place and suppresses
                                        // creation. In this file-source branch RecordstobeModified
                                        // rises once per page that has matches, whereas the reader
                                        // branches raise it once per matched item.
                                        itemCreate = false;
                                        RecordstobeModified++;
                                        foreach (ListItem existingitem in camlQueryListItems)
                                        {
                                            try
                                            {
                                                // Reset for each existing item so one item's
                                                // converted values are not carried over to the next.
                                                dictVals = new Dictionary<string, Object>();
                                                foreach (ColumnMapping mapping in maplist)
                                                {
                                                    try
                                                    {
                                                        // The cell as text. A DBNull cell becomes an empty
                                                        // string, which the plain-field branch below treats
                                                        // as leave unchanged.
                                                        string ReadColumn = filteredTable.Rows[rowIndex][mapping.dbColumn].ToString();
                                                        // Managed metadata columns need a "label|term GUID"
                                                        // value rather than plain text, so the label is
                                                        // resolved against the term store before it is
                                                        // assigned.
                                                        if (mapping.fldType == "TaxonomyFieldType")
                                                        {
                                                            try
                                                            {
                                                                // ServerVersion is filled in by an earlier
                                                                // ExecuteQuery. Servers reporting 14.0 are handled
                                                                // through the taxonomy ASMX service; all others go
                                                                // through GetTaxonomyFieldValueSingle.
                                                                if (ctx.ServerVersion.ToString().StartsWith("14.0"))
                                                                {
                                                                    try
                                                                    {
                                                                        // A web service proxy is built for every value and
                                                                        // pointed at taxonomyclientservice.asmx under the
                                                                        // site's _vti_bin path, using the Site.Url loaded
                                                                        // before the row loop.
                                                                        TaxonomyWebClient.Taxonomywebservice taxClient = new TaxonomyWebClient.Taxonomywebservice();
                                                                        taxClient.Url = ctx.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                                        ProfileManager prof = new ProfileManager();
                                                                        NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                                                                        // The ASMX proxy does not share the ClientContext's
                                                                        // credentials, so the stored destination credential
                                                                        // is split into domain and user the same way as for
                                                                        // the Windows sign-in.
                                                                        if (nc.UserName.Contains("\\"))
                                                                        {
                                                                            string[] domainuser = nc.UserName.Split('\\');
                                                                            taxClient.Credentials = new System.Net.NetworkCredential(domainuser[1], nc.Password, domainuser[0]);
                                                                        }
                                                                        else
                                                                        {
                                                                            taxClient.Credentials = new System.Net.NetworkCredential(nc.UserName, nc.Password);
                                                                        }
                                                                        // The term store and term set IDs are read from the
                                                                        // Property elements of the schema XML of the mapped field.
                                                                        // Each Property has Name and Value children, and
                                                                        // only SspId, TermSetId and TextField are kept.
                                                                        string fldxml14 = fields.Find(f => f.InternalName == mapping.listColumn).SchemaXml;
                                                                        string guidSSPID14 = string.Empty;
                                                                        string guidtermsetID14 = string.Empty;
                                                                        string guidtext14 = string.Empty;
                                                                        XElement propertiesXml14 = XElement.Parse(fldxml14);
                                                                        foreach (var propertiesXelement14 in propertiesXml14.Descendants("Property"))
                                                                        {
                                                                            try
                                                                            {
                                                                                XElement parameter14 = propertiesXelement14.Element("Name");
                                                                                XElement parametervalue14 = propertiesXelement14.Element("Value");
                                                                                if (parameter14 != null && parametervalue14 != null)
                                                                                {
                                                                                    // Property entries lacking a Name or a Value are
                                                                                    // ignored, and any name other than the three handled
                                                                                    // falls to default and is ignored too.
                                                                                    switch (parameter14.Value)
                                                                                    {
                                                                                        case "SspId":
                                                                                            guidSSPID14 = parametervalue14.Value;
                                                                                            break;
                                                                                        case "TermSetId":
                                                                                            guidtermsetID14 = parametervalue14.Value;
                                                                                            break;
                                                                                        case "TextField":
                                                                                            guidtext14 = parametervalue14.Value;
                                                                                            break;
                                                                                        default:
                                                                                            break;
                                                                                    }
                                                                                }
                                                                            }
                                                                            catch (Exception ex)
                                                                            {
                                                                                ErrorLog objError = new ErrorLog();
                                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                                objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                                            }
                                                                        }
                                                                        // GetTermSetsForGroup returns the term set as XML,
                                                                        // which is parsed here. FindTermGuid then looks up
                                                                        // the source text as a term label inside it.
                                                                        string returnsubtree14 = GetTermSetsForGroup(taxClient, guidSSPID14, guidtermsetID14);
                                                                        XElement outty14 = XElement.Parse(returnsubtree14);
                                                                        string returnval14 = FindTermGuid(outty14, ReadColumn);
                                                                        // The value is written as label, pipe, term GUID, in
                                                                        // the form "Finance|<term GUID>". It is set on the
                                                                        // item directly, not queued in dictVals.
                                                                        existingitem[mapping.listColumn] = ReadColumn + "|" + returnval14;
                                                                    }
                                                                    catch (Exception ex)
                                                                    {
                                                                        ErrorLog objError = new ErrorLog();
                                                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                        objError.WriteToLog("ListItemCreation", "TaxUpdate_V14()", ex.Message);
                                                                    }
                                                                }
                                                                else
                                                                {
                                                                    // On other server versions
                                                                    // GetTaxonomyFieldValueSingle works from the list ID
                                                                    // and the column's internal name, and its returned
                                                                    // string is written to the item unchanged.
                                                                    string val = GetTaxonomyFieldValueSingle(list.Id, mapping.listColumn, ReadColumn, xmlDetails);
                                                                    existingitem[mapping.listColumn] = val;
                                                                }
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                ErrorLog objError = new ErrorLog();
                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                objError.WriteToLog("ListItemCreation", "ListItemCreation()", ex.Message);
                                                            }
                                                        }
                                                        else if (mapping.fldType == "TaxonomyFieldTypeMulti")
                                                        {
                                                            // Multi-value managed metadata. The source cell
                                                            // holds several labels separated by ";", and each is
                                                            // resolved to its own term.
                                                            if (ctx.ServerVersion.ToString().StartsWith("14.0"))
                                                            {
                                                                try
                                                                {
                                                                    TaxonomyWebClient.Taxonomywebservice taxClient = new TaxonomyWebClient.Taxonomywebservice();
                                                                    taxClient.Url = ctx.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                                    ProfileManager prof = new ProfileManager();
                                                                    NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                                                                    if (nc.UserName.Contains("\\"))
                                                                    {
                                                                        string[] domainuser = nc.UserName.Split('\\');
                                                                        taxClient.Credentials = new System.Net.NetworkCredential(domainuser[1], nc.Password, domainuser[0]);
                                                                    }
                                                                    else
                                                                    {
                                                                        taxClient.Credentials = new System.Net.NetworkCredential(nc.UserName, nc.Password);
                                                                    }
                                                                    // "Tax;Audit" splits into "Tax" and "Audit". An
                                                                    // empty cell splits into one empty label, and a
                                                                    // trailing ";" adds an empty label at the end.
                                                                    string[] strValue = ReadColumn.Split(';');
                                                                    string finalStr = string.Empty;
                                                                    List<string> strList = new List<string>();
                                                                    foreach (string stastr in strValue)
                                                                    {
                                                                        try
                                                                        {
                                                                            string fldxml = fields.Find(f => f.InternalName == mapping.listColumn).SchemaXml;
                                                                            string guidSSPID = string.Empty;
                                                                            string guidtermsetID = string.Empty;
                                                                            string guidtext = string.Empty;
                                                                            XElement propertiesXml = XElement.Parse(fldxml);
                                                                            foreach (var propertiesXelement in propertiesXml.Descendants("Property"))
                                                                            {
                                                                                try
                                                                                {
                                                                                    XElement parameter = propertiesXelement.Element("Name");
                                                                                    XElement parametervalue = propertiesXelement.Element("Value");
                                                                                    if (parameter != null && parametervalue != null)
                                                                                    {
                                                                                        switch (parameter.Value)
                                                                                        {
                                                                                            case "SspId":
                                                                                                guidSSPID = parametervalue.Value;
                                                                                                break;
                                                                                            case "TermSetId":
                                                                                                guidtermsetID = parametervalue.Value;
                                                                                                break;
                                                                                            case "TextField":
                                                                                                guidtext = parametervalue.Value;
                                                                                                break;
                                                                                            default:
                                                                                                break;
                                                                                        }
                                                                                    }
                                                                                }
                                                                                catch (Exception ex)
                                                                                {
                                                                                    ErrorLog objError = new ErrorLog();
                                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                                    objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                                                }
                                                                            }
                                                                            // Each label is looked up in the term set on its
                                                                            // own. An exception while resolving one label is
                                                                            // logged and drops only that label; the others are
                                                                            // still written.
                                                                            string returnsubtree = GetTermSetsForGroup(taxClient, guidSSPID, guidtermsetID);
                                                                            XElement outty = XElement.Parse(returnsubtree);
                                                                            string returnval = FindTermGuid(outty, stastr);
                                                                            // Every entry already ends in ";", for example
                                                                            // "Tax|g1;".
                                                                            strList.Add(stastr + "|" + returnval + ";");
                                                                        }
                                                                        catch (Exception ex)
                                                                        {
                                                                            ErrorLog objError = new ErrorLog();
                                                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                            objError.WriteToLog("TempTaskRunner", "RunScheduledOperation()", ex.Message);
                                                                        }
                                                                    }
                                                                    // Prepending reverses the order. Entries "Tax|g1;"
                                                                    // and "Audit|g2;" give "Audit|g2;Tax|g1;", and
                                                                    // TrimEnd removes the final ";" to leave
                                                                    // "Audit|g2;Tax|g1". When every label failed, the
                                                                    // column is left untouched.
                                                                    if (strList.Count != 0)
                                                                    {
                                                                        foreach (string strelement in strList)
                                                                        {
                                                                            finalStr = strelement + finalStr;
                                                                        }
                                                                        existingitem[mapping.listColumn] = finalStr.TrimEnd(';');
                                                                    }
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ErrorLog objError = new ErrorLog();
                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                    objError.WriteToLog("ListItemCreation", "TaxMultiUpdate_V14()", ex.Message);
                                                                }
                                                            }
                                                            else
                                                            {
                                                                try
                                                                {
                                                                    // Servers not reporting 14.0 pass the whole
                                                                    // ";"-separated cell to GetTaxonomyFieldValueMulti
                                                                    // and write its result as it is.
                                                                    string val = GetTaxonomyFieldValueMulti(list.Id, mapping.listColumn, ReadColumn, xmlDetails);
                                                                    existingitem[mapping.listColumn] = val;
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ErrorLog objError = new ErrorLog();
                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                    objError.WriteToLog("ListItemCreation", "TaxMultiupdate_V15()", ex.Message);
                                                                }
                                                            }
                                                        }
                                                        else
                                                        {
                                                            try
                                                            {
                                                                // An empty source value leaves the list column as it
                                                                // was on the existing item.
                                                                if (ReadColumn != "")
                                                                {
                                                                    // Picks the loaded Field for this column. If the
                                                                    // field failed to load in the second mapping pass
                                                                    // there is no match, and the value is skipped.
                                                                    IEnumerable<Microsoft.SharePoint.Client.Field> filteredFields = fields.Cast<Microsoft.SharePoint.Client.Field>().Where(f => f.InternalName == mapping.listColumn);
                                                                    if (filteredFields.ToList().Count > 0)
                                                                    {
                                                                        // ConvertValueToFieldType turns the text into the
                                                                        // value the field type expects, given the context,
                                                                        // list, field, target item and settings. The result
                                                                        // is queued in dictVals rather than assigned at
                                                                        // once.
                                                                        object objValue = ConvertValueToFieldType(ctx, list, filteredFields.ToList()[0], ReadColumn, existingitem, xmlDetails);
                                                                        dictVals.Add(mapping.listColumn, objValue);
                                                                    }
                                                                }
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                ErrorLog objError = new ErrorLog();
                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                objError.WriteToLog("ListItemCreation", "ItemUpdateLast()", ex.Message);
                                                            }
                                                        }
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        ErrorLog objError = new ErrorLog();
                                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                        objError.WriteToLog("ListItemCreation", "ListItemCreation()", ex.Message);
                                                    }
                                                }
                                                // Queued values are applied one key at a time. A
                                                // rejected value is logged with its key and value,
                                                // and the item is still saved with the rest.
                                                foreach (KeyValuePair<string, Object> updatekeys in dictVals)
                                                {
                                                    try
                                                    {
                                                        existingitem[updatekeys.Key] = updatekeys.Value;
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        ErrorLog objError = new ErrorLog();
                                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                        objError.WriteToLog("ListItemCreation", "ListItemCreation()updatekeys_" + updatekeys.Key + "_" + updatekeys.Value, ex.Message);
                                                    }
                                                }

                                                // Update stages the changes and ExecuteQuery sends
                                                // them, with the Id load riding along in the same
                                                // request. A server-side rejection lands in the
                                                // per-item catch, so ModifiedRecords counts only
                                                // successful saves.
                                                existingitem.Update();
                                                ctx.Load(existingitem, existingitemId => existingitemId.Id);
                                                ctx.ExecuteQuery();

                                                
                                                ModifiedRecords++;
                                            }
                                            catch (Exception ex)
                                            {
                                                ErrorLog objError = new ErrorLog();
                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                objError.WriteToLog("ListItemCreation", "ListItemCreation()", ex.Message);
                                            }
                                        }
                                    }
                                    // Copying the continuation position onto the query makes the
                                    // next GetItems call fetch the following page. A null position
                                    // ends the loop.
                                    camlQuery.ListItemCollectionPosition = camlQueryListItems.ListItemCollectionPosition;
                                }
                                while (camlQuery.ListItemCollectionPosition != null);
                                // Library tasks never create items. A row with no match, or whose
                                // matches were just overwritten, is counted as skipped instead.
                                if (itemCreate == true && xmlDetails.TaskType.ToLower() == "dbtosplibrary")
                                {
                                    SkippedRecords++;
                                }
                                // For every other task type, a row that was neither skipped nor
                                // updated becomes a new list item.
                                if (itemCreate == true && xmlDetails.TaskType.ToLower() != "dbtosplibrary")
                                {
                                    ListItemCreationInformation itemCreateInfo = new ListItemCreationInformation();
                                    ListItem oListItem = list.AddItem(itemCreateInfo);
                                    // Checked in lower case. RecordsTobeAdded rises when the mode
                                    // is add, skip or update, or when nothing was deleted. In
                                    // overwrite mode after a delete it does not rise, because that
                                    // row was already counted in RecordstobeOverwritten.
                                    if (xmlDetails.OverWriteConditions.ToLower().Contains("add") || xmlDetails.OverWriteConditions.ToLower().Contains("skip") || xmlDetails.OverWriteConditions.ToLower().Contains("update") || itemDeleted == false)
                                    {
                                        RecordsTobeAdded++;
                                    }
                                    // Fields of the new item are filled the same way as on update,
                                    // but assigned to oListItem.
                                    foreach (ColumnMapping mapping in maplist)
                                    {
                                        try
                                        {
                                            string ReadColumn = filteredTable.Rows[rowIndex][mapping.dbColumn].ToString();
                                            if (mapping.fldType == "TaxonomyFieldType")
                                            {
                                                try
                                                {
                                                    // Single managed metadata on a new item follows the
                                                    // same version split as on update, resolving the
                                                    // label through the ASMX service on 14.0 servers.
                                                    if (ctx.ServerVersion.ToString().StartsWith("14.0"))
                                                    {
                                                        try
                                                        {
                                                            TaxonomyWebClient.Taxonomywebservice taxClient = new TaxonomyWebClient.Taxonomywebservice();
                                                            taxClient.Url = ctx.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                            ProfileManager prof = new ProfileManager();
                                                            NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                                                            if (nc.UserName.Contains("\\"))
                                                            {
                                                                string[] domainuser = nc.UserName.Split('\\');
                                                                taxClient.Credentials = new System.Net.NetworkCredential(domainuser[1], nc.Password, domainuser[0]);
                                                            }
                                                            else
                                                            {
                                                                taxClient.Credentials = new System.Net.NetworkCredential(nc.UserName, nc.Password);
                                                            }
                                                            string fldxml14 = fields.Find(f => f.InternalName == mapping.listColumn).SchemaXml;
                                                            string guidSSPID14 = string.Empty;
                                                            string guidtermsetID14 = string.Empty;
                                                            string guidtext14 = string.Empty;
                                                            XElement propertiesXml14 = XElement.Parse(fldxml14);
                                                            foreach (var propertiesXelement14 in propertiesXml14.Descendants("Property"))
                                                            {
                                                                try
                                                                {
                                                                    XElement parameter14 = propertiesXelement14.Element("Name");
                                                                    XElement parametervalue14 = propertiesXelement14.Element("Value");
                                                                    if (parameter14 != null && parametervalue14 != null)
                                                                    {
                                                                        switch (parameter14.Value)
                                                                        {
                                                                            case "SspId":
                                                                                guidSSPID14 = parametervalue14.Value;
                                                                                break;
                                                                            case "TermSetId":
                                                                                guidtermsetID14 = parametervalue14.Value;
                                                                                break;
                                                                            case "TextField":
                                                                                guidtext14 = parametervalue14.Value;
                                                                                break;
                                                                            default:
                                                                                break;
                                                                        }
                                                                    }
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ErrorLog objError = new ErrorLog();
                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                    objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                                }
                                                            }
                                                            string returnsubtree14 = GetTermSetsForGroup(taxClient, guidSSPID14, guidtermsetID14);
                                                            XElement outty14 = XElement.Parse(returnsubtree14);
                                                            string returnval14 = FindTermGuid(outty14, ReadColumn);
                                                            // Written directly as "label|guid", the same form
                                                            // used when updating.
                                                            oListItem[mapping.listColumn] = ReadColumn + "|" + returnval14;
                                                        }
                                                        catch (Exception ex)
                                                        {
                                                            ErrorLog objError = new ErrorLog();
                                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                            objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                        }
                                                    }
                                                    else
                                                    {
                                                        // Other server versions resolve through
                                                        // GetTaxonomyFieldValueSingle. There is no separate
                                                        // try here, so a failure is caught by the enclosing
                                                        // one and the column stays unset.
                                                        string val = GetTaxonomyFieldValueSingle(list.Id, mapping.listColumn, ReadColumn, xmlDetails);
                                                        oListItem[mapping.listColumn] = val;
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    ErrorLog objError = new ErrorLog();
                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                    objError.WriteToLog("ListItemCreation_TaxUpdate", "ItemCreate=True()", ex.Message);
                                                }
                                            }
                                            else if (mapping.fldType == "TaxonomyFieldTypeMulti")
                                            {
                                                try
                                                {
                                                    if (ctx.ServerVersion.ToString().StartsWith("14.0"))
                                                    {
                                                        TaxonomyWebClient.Taxonomywebservice taxClient = new TaxonomyWebClient.Taxonomywebservice();
                                                        taxClient.Url = ctx.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                        ProfileManager prof = new ProfileManager();
                                                        NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                                                        if (nc.UserName.Contains("\\"))
                                                        {
                                                            string[] domainuser = nc.UserName.Split('\\');
                                                            taxClient.Credentials = new System.Net.NetworkCredential(domainuser[1], nc.Password, domainuser[0]);
                                                        }
                                                        else
                                                        {
                                                            taxClient.Credentials = new System.Net.NetworkCredential(nc.UserName, nc.Password);
                                                        }
                                                        // Each ";"-separated label is resolved on its own,
                                                        // as in the update path.
                                                        string[] strValue = ReadColumn.Split(';');
                                                        string finalStr = string.Empty;
                                                        List<string> strList = new List<string>();
                                                        foreach (string stastr in strValue)
                                                        {
                                                            try
                                                            {
                                                                string fldxml = fields.Find(f => f.InternalName == mapping.listColumn).SchemaXml;
                                                                string guidSSPID = string.Empty;
                                                                string guidtermsetID = string.Empty;
                                                                string guidtext = string.Empty;
                                                                XElement propertiesXml = XElement.Parse(fldxml);
                                                                foreach (var propertiesXelement in propertiesXml.Descendants("Property"))
                                                                {
                                                                    try
                                                                    {
                                                                        XElement parameter = propertiesXelement.Element("Name");
                                                                        XElement parametervalue = propertiesXelement.Element("Value");
                                                                        if (parameter != null && parametervalue != null)
                                                                        {
                                                                            switch (parameter.Value)
                                                                            {
                                                                                case "SspId":
                                                                                    guidSSPID = parametervalue.Value;
                                                                                    break;
                                                                                case "TermSetId":
                                                                                    guidtermsetID = parametervalue.Value;
                                                                                    break;
                                                                                case "TextField":
                                                                                    guidtext = parametervalue.Value;
                                                                                    break;
                                                                                default:
                                                                                    break;
                                                                            }
                                                                        }
                                                                    }
                                                                    catch (Exception ex)
                                                                    {
                                                                        ErrorLog objError = new ErrorLog();
                                                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                        objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                                    }
                                                                }
                                                                string returnsubtree = GetTermSetsForGroup(taxClient, guidSSPID, guidtermsetID);
                                                                XElement outty = XElement.Parse(returnsubtree);
                                                                string returnval = FindTermGuid(outty, stastr);
                                                                strList.Add(stastr + "|" + returnval + ";");
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                ErrorLog objError = new ErrorLog();
                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                objError.WriteToLog("TempTaskRunner", "RunScheduledOperation", ex.Message);
                                                            }
                                                        }
                                                        // Same reversal as on update: "A|g1;" and "B|g2;"
                                                        // give "B|g2;A|g1".
                                                        if (strList.Count != 0)
                                                        {
                                                            foreach (string strelement in strList)
                                                            {
                                                                try
                                                                {
                                                                    finalStr = strelement + finalStr;
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ErrorLog objError = new ErrorLog();
                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                    objError.WriteToLog("TempTaskRunner", "RunScheduledOperation", ex.Message);
                                                                }
                                                            }
                                                            try
                                                            {
                                                                oListItem[mapping.listColumn] = finalStr.TrimEnd(';');
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                ErrorLog objError = new ErrorLog();
                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                objError.WriteToLog("TempTaskRunner", "RunScheduledOperation()", ex.Message);
                                                            }
                                                        }

                                                    }
                                                    else
                                                    {
                                                        try
                                                        {
                                                            // Other server versions hand the whole cell to
                                                            // GetTaxonomyFieldValueMulti.
                                                            string val = GetTaxonomyFieldValueMulti(list.Id, mapping.listColumn, ReadColumn, xmlDetails);
                                                            oListItem[mapping.listColumn] = val;
                                                        }
                                                        catch (Exception ex)
                                                        {
                                                            ErrorLog objError = new ErrorLog();
                                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                            objError.WriteToLog("TempTaskRunner", "RunScheduledOperation()", ex.Message);
                                                        }
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    ErrorLog objError = new ErrorLog();
                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                    objError.WriteToLog("ListItemCreation_TaxMultiUpdate", "ItemCreate=True()", ex.Message);
                                                }
                                            }
                                            else
                                            {
                                                try
                                                {
                                                    // Empty values are not queued, so the new item keeps
                                                    // the list's default for that column.
                                                    if (ReadColumn != "")
                                                    {
                                                        IEnumerable<Microsoft.SharePoint.Client.Field> filteredFields = fields.Cast<Microsoft.SharePoint.Client.Field>().Where(f => f.InternalName == mapping.listColumn);
                                                        if (filteredFields.ToList().Count > 0)
                                                        {
                                                            object objValue = ConvertValueToFieldType(ctx, list, filteredFields.ToList()[0], ReadColumn, oListItem, xmlDetails);
                                                            dictVals.Add(mapping.listColumn, objValue);
                                                        }
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    ErrorLog objError = new ErrorLog();
                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                    objError.WriteToLog("TempTaskRunner", "RunScheduledOperation()", ex.Message);
                                                }
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            ErrorLog objError = new ErrorLog();
                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                            objError.WriteToLog("ListItemCreation_Last", "ItemCreate=True()", ex.Message);
                                        }
                                    }
                                    // Queued plain-field values are applied to the new item, each
                                    // inside its own try, so one bad value does not block the
                                    // save.
                                    foreach (KeyValuePair<string, Object> updatekeys in dictVals)
                                    {
                                        try
                                        {
                                            oListItem[updatekeys.Key] = updatekeys.Value;
                                        }
                                        catch (Exception ex)
                                        {
                                            ErrorLog objError = new ErrorLog();
                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                            objError.WriteToLog("ListItemCreation", "ListItemCreation()updatekeys_" + updatekeys.Key + "_" + updatekeys.Value, ex.Message);
                                        }
                                    }
                                    // The new item only exists on the server after this
                                    // ExecuteQuery. If it throws, the row's catch logs it and
                                    // neither added nor overwritten counters move.
                                    oListItem.Update();
                                    ctx.Load(oListItem, existingitemId => existingitemId.Id);
                                    ctx.ExecuteQuery();

                                    
                                    // After a successful save, overwrite mode counts a row that
                                    // deleted matches as overwritten and any other row as added.
                                    // In add, skip or update mode every created row counts as
                                    // added.
                                    if (xmlDetails.OverWriteConditions.ToLower().Contains("overwrite"))
                                    {
                                        if (itemDeleted == true)
                                        {
                                            OverWrittenRecords++;
                                        }
                                        else
                                        {
                                            AddedRecords++;
                                        }
                                    }
                                    else if ((xmlDetails.OverWriteConditions.ToLower().Contains("add") || xmlDetails.OverWriteConditions.ToLower().Contains("skip") || xmlDetails.OverWriteConditions.ToLower().Contains("update")) && itemCreate == true)
                                    {
                                        AddedRecords++;
                                    }
                                }
                                // Kept equal to the table size after every row.
                                totalRecords = filteredTable.Rows.Count;
                                // Progress maps the last index to 100. With 5 rows, index 2 gives
                                // 2*100/4 = 50 and index 4 gives 100. Row 0 is not reported, which
                                // also means a one-row table never divides by zero.
                                if (rowIndex != 0)
                                {
                                    int percentage = rowIndex * 100 / (filteredTable.Rows.Count - 1);
                                    if (percentage > 100)
                                    {
                                        percentage = 100;
                                    }
                                    bgWorker.ReportProgress(percentage);
                                }
                            }
                            catch (Exception ex)
                            {
                                ErrorLog objError = new ErrorLog();
                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                objError.WriteToLog("TempTaskRunner", "EachRowIndex()", ex.Message);
                            }
                            // The increment sits outside the try, so a row that throws still moves
                            // the loop forward instead of being retried forever.
                            rowIndex++;
                        }
                    }
                    else if (xmlDetails.DataSourceProvider == 0)
                    {
                        // SQL Server rows come from the readsqlData reader opened at the start.
                        // Each Read moves forward one row, and values are fetched by column name.
                        int rowIndex = 0;
                        // The delegate captures rowIndex by reference, so each Invoke shows its
                        // current value.
                        MethodInvoker eachRowIndex = new MethodInvoker(delegate
                        {
                            lblStatus.Text = rowIndex.ToString();
                        });
                        CamlQuery camlQuery = new CamlQuery();
                        string ValueColumn = string.Empty;
                        // totalRecords first takes whatever olItems holds, then is set again after
                        // the count below.
                        totalRecords = olItems;
                        SkippedRecords = 0;
                        RecordstobeOverwritten = 0;
                        RecordstobeModified = 0;
                        ModifiedRecords = 0;
                        RecordsTobeAdded = 0;
                        AddedRecords = 0;
                        OverWrittenRecords = 0;
                        // interfaceclass.returnCount is asked for a row count for the same command
                        // and connection, because a forward-only reader cannot report its size. If
                        // the call fails, olItems keeps its earlier value and progress is based on
                        // that.
                        interfaceclass intf = new interfaceclass();
                        try
                        {
                            olItems = intf.returnCount(commandText, connectionString, xmlDetails.DataSourceProvider);
                        }
                        catch (Exception ex)
                        {
                            ErrorLog objError = new ErrorLog();
                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                            objError.WriteToLog("TempTaskRunner", "RunOp_GetitemCount", ex.Message);
                        }
                        // The counters are zeroed after the count so the totals cover this run
                        // only.
                        totalRecords = olItems;
                        SkippedRecords = 0;
                        RecordstobeOverwritten = 0;
                        RecordstobeModified = 0;
                        ModifiedRecords = 0;
                        RecordsTobeAdded = 0;
                        AddedRecords = 0;
                        OverWrittenRecords = 0;
                        // The loop ends when the reader has no more rows. An empty result leaves
                        // every counter at zero.
                        while (readsqlData.Read())
                        {
                            if (bgWorker.CancellationPending) break;
                            Dictionary<string, Object> dictVals = new Dictionary<string, Object>();
                            try
                            {
                                // Shows the value of rowIndex before this row's increment.
                                lblStatus.Invoke(eachRowIndex);
                                bool itemCreate = true;
                                itemDeleted = false;
								CamlQueryGenerator camlQueryGenerator = new CamlQueryGenerator();
                                List<CamlQueryElements> camlqueryfinal = new List<CamlQueryElements>();
                                // Key columns build the row's CAML query incrementally, as in the
                                // file-source branch.
                                foreach (ColumnMapping item in maplist)
                                {
                                    try
                                    {
                                        if (item.refColumn.ToLower() == "true")
                                        {
                                            // SqlDataReader's name indexer throws for an unknown
                                            // column. The catch logs it, and that key column is
                                            // left out of the query.
                                            ValueColumn = readsqlData[item.dbColumn].ToString();
                                            camlQuery = new CamlQuery();
                                            CamlQueryElements camlqueryreturn = camlQueryGenerator.GetDynamicQuery(item, ValueColumn);
                                            camlqueryfinal.Add(camlqueryreturn);
                                            string generatequery = camlQueryGenerator.GenerateQuery(camlqueryfinal);
                                            camlQuery.ViewXml = generatequery;
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog objError = new ErrorLog();
                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                        objError.WriteToLog("ListItemCreation", "ListItemCreation()_mapping", ex.Message);
                                    }
                                }
                                // As with file sources, every row's query is saved for AutoSync.
                                queries.Add(camlQuery.ViewXml);
                                // Same page-by-page loop over the matching items, ending when no
                                // continuation position comes back.
                                do
                                {
                                    ListItemCollection camlQueryListItems = list.GetItems(camlQuery);
                                    ctx.Load(camlQueryListItems);
                                    ctx.ExecuteQuery();
                                    // Tested in the order Skip, Overwrite, Update,
                                    // case-sensitively, and only when the page has matches.
                                    if (camlQueryListItems.ToList<ListItem>().Count != 0 && xmlDetails.OverWriteConditions.Contains("Skip"))
                                    {
                                        itemCreate = false;
                                        SkippedRecords++;
                                    }
                                    else if (camlQueryListItems.ToList<ListItem>().Count != 0 && xmlDetails.OverWriteConditions.Contains("Overwrite"))
                                    {
                                        // Each match is deleted with its own ExecuteQuery before
                                        // the row is written again as a new item.
                                        foreach (ListItem oListItem in camlQueryListItems.ToList())
                                        {
                                            oListItem.DeleteObject();
                                            ctx.ExecuteQuery();
                                            RecordstobeOverwritten++;
                                            itemDeleted = true;
                                        }
                                        itemCreate = true;
                                    }
                                    else if (camlQueryListItems.ToList<ListItem>().Count != 0 && xmlDetails.OverWriteConditions.Contains("Update"))
                                    {
                                        // Matches are edited in place and no new item is created
                                        // for this row.
                                        itemCreate = false;
                                        foreach (ListItem existingitem in camlQueryListItems)
                                        {
                                            try
                                            {
                                                dictVals = new Dictionary<string, Object>();
                                                // In the reader branches the to-be-modified counter
                                                // rises once per matched item, before its values are
                                                // converted.
                                                RecordstobeModified++;
                                                foreach (ColumnMapping mapping in maplist)
                                                {
                                                    try
                                                    {
                                                        // Values are read again from the current reader row
                                                        // for each matched item. A NULL cell gives an empty
                                                        // string.
                                                        ValueColumn = readsqlData[mapping.dbColumn].ToString();
                                                        if (mapping.fldType == "TaxonomyFieldType")
                                                        {
                                                            try
                                                            {
                                                                // Same version split as in the file-source branch:
                                                                // 14.0 servers use the taxonomy ASMX service.
                                                                if (ctx.ServerVersion.ToString().StartsWith("14.0"))
                                                                {
                                                                    try
                                                                    {
                                                                        TaxonomyWebClient.Taxonomywebservice taxClient = new TaxonomyWebClient.Taxonomywebservice();
                                                                        taxClient.Url = ctx.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                                        ProfileManager prof = new ProfileManager();
                                                                        NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                                                                        if (nc.UserName.Contains("\\"))
                                                                        {
                                                                            string[] domainuser = nc.UserName.Split('\\');
                                                                            taxClient.Credentials = new System.Net.NetworkCredential(domainuser[1], nc.Password, domainuser[0]);
                                                                        }
                                                                        else
                                                                        {
                                                                            taxClient.Credentials = new System.Net.NetworkCredential(nc.UserName, nc.Password);
                                                                        }
                                                                        // Term store and term set IDs come from the Property
                                                                        // elements of the schema XML of the mapped field.
                                                                        string fldxml14 = fields.Find(f => f.InternalName == mapping.listColumn).SchemaXml;
                                                                        string guidSSPID14 = string.Empty;
                                                                        string guidtermsetID14 = string.Empty;
                                                                        string guidtext14 = string.Empty;
                                                                        XElement propertiesXml14 = XElement.Parse(fldxml14);
                                                                        foreach (var propertiesXelement14 in propertiesXml14.Descendants("Property"))
                                                                        {
                                                                            try
                                                                            {
                                                                                XElement parameter14 = propertiesXelement14.Element("Name");
                                                                                XElement parametervalue14 = propertiesXelement14.Element("Value");
                                                                                if (parameter14 != null && parametervalue14 != null)
                                                                                {
                                                                                    switch (parameter14.Value)
                                                                                    {
                                                                                        case "SspId":
                                                                                            guidSSPID14 = parametervalue14.Value;
                                                                                            break;
                                                                                        case "TermSetId":
                                                                                            guidtermsetID14 = parametervalue14.Value;
                                                                                            break;
                                                                                        case "TextField":
                                                                                            guidtext14 = parametervalue14.Value;
                                                                                            break;
                                                                                        default:
                                                                                            break;
                                                                                    }
                                                                                }
                                                                            }
                                                                            catch (Exception ex)
                                                                            {
                                                                                ErrorLog objError = new ErrorLog();
                                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                                objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                                            }
                                                                        }
                                                                        // The returned term set XML is searched for the
                                                                        // cell's text by FindTermGuid.
                                                                        string returnsubtree14 = GetTermSetsForGroup(taxClient, guidSSPID14, guidtermsetID14);
                                                                        XElement outty14 = XElement.Parse(returnsubtree14);
                                                                        string returnval14 = FindTermGuid(outty14, ValueColumn);
                                                                        existingitem[mapping.listColumn] = ValueColumn + "|" + returnval14;
                                                                    }
                                                                    catch (Exception ex)
                                                                    {
                                                                        ErrorLog objError = new ErrorLog();
                                                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                        objError.WriteToLog("ListItemCreation", "TaxUpdate_V14()", ex.Message);
                                                                    }
                                                                }
                                                                else
                                                                {
                                                                    // Other versions use GetTaxonomyFieldValueSingle and
                                                                    // write its result unchanged.
                                                                    string val = GetTaxonomyFieldValueSingle(list.Id, mapping.listColumn, ValueColumn, xmlDetails);
                                                                    existingitem[mapping.listColumn] = val;
                                                                }
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                ErrorLog objError = new ErrorLog();
                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                objError.WriteToLog("ListItemCreation", "ListItemCreation()", ex.Message);
                                                            }
                                                        }
                                                        else if (mapping.fldType == "TaxonomyFieldTypeMulti")
                                                        {
                                                            // Multi-value terms from a SQL Server cell,
                                                            // separated by ";".
                                                            if (ctx.ServerVersion.ToString().StartsWith("14.0"))
                                                            {
                                                                try
                                                                {
                                                                    TaxonomyWebClient.Taxonomywebservice taxClient = new TaxonomyWebClient.Taxonomywebservice();
                                                                    taxClient.Url = ctx.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                                    ProfileManager prof = new ProfileManager();
                                                                    NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                                                                    if (nc.UserName.Contains("\\"))
                                                                    {
                                                                        string[] domainuser = nc.UserName.Split('\\');
                                                                        taxClient.Credentials = new System.Net.NetworkCredential(domainuser[1], nc.Password, domainuser[0]);
                                                                    }
                                                                    else
                                                                    {
                                                                        taxClient.Credentials = new System.Net.NetworkCredential(nc.UserName, nc.Password);
                                                                    }
                                                                    // Each label is resolved separately, so one failing
                                                                    // label does not block the others.
                                                                    string[] strValue = ValueColumn.Split(';');
                                                                    string finalStr = string.Empty;
                                                                    List<string> strList = new List<string>();
                                                                    foreach (string stastr in strValue)
                                                                    {
                                                                        try
                                                                        {
                                                                            string fldxml = fields.Find(f => f.InternalName == mapping.listColumn).SchemaXml;
                                                                            string guidSSPID = string.Empty;
                                                                            string guidtermsetID = string.Empty;
                                                                            string guidtext = string.Empty;
                                                                            XElement propertiesXml = XElement.Parse(fldxml);
                                                                            foreach (var propertiesXelement in propertiesXml.Descendants("Property"))
                                                                            {
                                                                                try
                                                                                {
                                                                                    XElement parameter = propertiesXelement.Element("Name");
                                                                                    XElement parametervalue = propertiesXelement.Element("Value");
                                                                                    if (parameter != null && parametervalue != null)
                                                                                    {
                                                                                        switch (parameter.Value)
                                                                                        {
                                                                                            case "SspId":
                                                                                                guidSSPID = parametervalue.Value;
                                                                                                break;
                                                                                            case "TermSetId":
                                                                                                guidtermsetID = parametervalue.Value;
                                                                                                break;
                                                                                            case "TextField":
                                                                                                guidtext = parametervalue.Value;
                                                                                                break;
                                                                                            default:
                                                                                                break;
                                                                                        }
                                                                                    }
                                                                                }
                                                                                catch (Exception ex)
                                                                                {
                                                                                    ErrorLog objError = new ErrorLog();
                                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                                    objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                                                }
                                                                            }
                                                                            string returnsubtree = GetTermSetsForGroup(taxClient, guidSSPID, guidtermsetID);
                                                                            XElement outty = XElement.Parse(returnsubtree);
                                                                            string returnval = FindTermGuid(outty, stastr);
                                                                            strList.Add(stastr + "|" + returnval + ";");
                                                                        }
                                                                        catch (Exception ex)
                                                                        {
                                                                            ErrorLog objError = new ErrorLog();
                                                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                            objError.WriteToLog("TempTaskRunner", "RunScheduledOperation()", ex.Message);
                                                                        }
                                                                    }
                                                                    // The prepend loop reverses label order before the
                                                                    // trailing ";" is trimmed.
                                                                    if (strList.Count != 0)
                                                                    {
                                                                        foreach (string strelement in strList)
                                                                        {
                                                                            finalStr = strelement + finalStr;
                                                                        }
                                                                        existingitem[mapping.listColumn] = finalStr.TrimEnd(';');
                                                                    }
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ErrorLog objError = new ErrorLog();
                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                    objError.WriteToLog("ListItemCreation", "TaxMultiUpdate_V14()", ex.Message);
                                                                }
                                                            }
                                                            else
                                                            {
                                                                try
                                                                {
                                                                    // Whole cell passed to GetTaxonomyFieldValueMulti on
                                                                    // servers not reporting 14.0.
                                                                    string val = GetTaxonomyFieldValueMulti(list.Id, mapping.listColumn, ValueColumn, xmlDetails);
                                                                    existingitem[mapping.listColumn] = val;
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ErrorLog objError = new ErrorLog();
                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                    objError.WriteToLog("ListItemCreation", "TaxMultiupdate_V15()", ex.Message);
                                                                }
                                                            }
                                                        }
                                                        else
                                                        {
                                                            try
                                                            {
                                                                // An empty value, including one from a NULL cell,
                                                                // leaves the existing column unchanged.
                                                                if (ValueColumn != "")
                                                                {
                                                                    IEnumerable<Microsoft.SharePoint.Client.Field> filteredFields = fields.Cast<Microsoft.SharePoint.Client.Field>().Where(f => f.InternalName == mapping.listColumn);
                                                                    if (filteredFields.ToList().Count > 0)
                                                                    {
                                                                        object objValue = ConvertValueToFieldType(ctx, list, filteredFields.ToList()[0], ValueColumn, existingitem, xmlDetails);
                                                                        dictVals.Add(mapping.listColumn, objValue);
                                                                    }
                                                                }
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                ErrorLog objError = new ErrorLog();
                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                objError.WriteToLog("ListItemCreation", "ItemUpdateLast()", ex.Message);
                                                            }
                                                        }
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        ErrorLog objError = new ErrorLog();
                                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                        objError.WriteToLog("ListItemCreation", "ListItemCreation()", ex.Message);
                                                    }
                                                }
                                                // Applied key by key after all mappings, so a
                                                // rejected value is logged and the rest still save.
                                                foreach (KeyValuePair<string, Object> updatekeys in dictVals)
                                                {
                                                    try
                                                    {
                                                        existingitem[updatekeys.Key] = updatekeys.Value;
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        ErrorLog objError = new ErrorLog();
                                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                        objError.WriteToLog("ListItemCreation", "ListItemCreation()updatekeys_" + updatekeys.Key + "_" + updatekeys.Value, ex.Message);
                                                    }
                                                }
                                                // The save and the Id load go in one request; a
                                                // failure skips ModifiedRecords for this item.
                                                existingitem.Update();
                                                ctx.Load(existingitem, existingitemId => existingitemId.Id);
                                                ctx.ExecuteQuery();
                                                ModifiedRecords++;
                                            }
                                            catch (Exception ex)
                                            {
                                                ErrorLog objError = new ErrorLog();
                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                objError.WriteToLog("ListItemCreation", "ListItemCreation()", ex.Message);
                                            }
                                        }
                                    }
                                    // Moves the query on to the next page of matches.
                                    camlQuery.ListItemCollectionPosition = camlQueryListItems.ListItemCollectionPosition;
                                }
                                while (camlQuery.ListItemCollectionPosition != null);
                                // Library tasks count an unmatched or overwritten row as skipped
                                // and create nothing.
                                if (itemCreate == true && xmlDetails.TaskType.ToLower() == "dbtosplibrary")
                                {
                                    SkippedRecords++;
                                }
                                // Other task types create a new item when the row was neither
                                // skipped nor updated.
                                if (itemCreate == true && xmlDetails.TaskType.ToLower() != "dbtosplibrary")
                                {
                                    ListItemCreationInformation itemCreateInfo = new ListItemCreationInformation();
                                    ListItem oListItem = list.AddItem(itemCreateInfo);
                                    // The to-be-added counter follows the same rule as in the
                                    // file-source branch.
                                    if (xmlDetails.OverWriteConditions.ToLower().Contains("add") || xmlDetails.OverWriteConditions.ToLower().Contains("skip") || xmlDetails.OverWriteConditions.ToLower().Contains("update") || itemDeleted == false)
                                    {
                                        RecordsTobeAdded++;
                                    }
                                    foreach (ColumnMapping mapping in maplist)
                                    {
                                        try
                                        {
                                            // Each mapped column is read from the current reader
                                            // row before being converted.
                                            ValueColumn = readsqlData[mapping.dbColumn].ToString();
                                            if (mapping.fldType == "TaxonomyFieldType")
                                            {
                                                try
                                                {
                                                    // Managed metadata on a new item from SQL Server
                                                    // data uses the same 14.0 split as on update.
                                                    if (ctx.ServerVersion.ToString().StartsWith("14.0"))
                                                    {
                                                        try
                                                        {
                                                            TaxonomyWebClient.Taxonomywebservice taxClient = new TaxonomyWebClient.Taxonomywebservice();
                                                            taxClient.Url = ctx.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                            ProfileManager prof = new ProfileManager();
                                                            NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                                                            if (nc.UserName.Contains("\\"))
                                                            {
                                                                string[] domainuser = nc.UserName.Split('\\');
                                                                taxClient.Credentials = new System.Net.NetworkCredential(domainuser[1], nc.Password, domainuser[0]);
                                                            }
                                                            else
                                                            {
                                                                taxClient.Credentials = new System.Net.NetworkCredential(nc.UserName, nc.Password);
                                                            }
                                                            string fldxml14 = fields.Find(f => f.InternalName == mapping.listColumn).SchemaXml;
                                                            string guidSSPID14 = string.Empty;
                                                            string guidtermsetID14 = string.Empty;
                                                            string guidtext14 = string.Empty;
                                                            XElement propertiesXml14 = XElement.Parse(fldxml14);
                                                            foreach (var propertiesXelement14 in propertiesXml14.Descendants("Property"))
                                                            {
                                                                try
                                                                {
                                                                    XElement parameter14 = propertiesXelement14.Element("Name");
                                                                    XElement parametervalue14 = propertiesXelement14.Element("Value");
                                                                    if (parameter14 != null && parametervalue14 != null)
                                                                    {
                                                                        switch (parameter14.Value)
                                                                        {
                                                                            case "SspId":
                                                                                guidSSPID14 = parametervalue14.Value;
                                                                                break;
                                                                            case "TermSetId":
                                                                                guidtermsetID14 = parametervalue14.Value;
                                                                                break;
                                                                            case "TextField":
                                                                                guidtext14 = parametervalue14.Value;
                                                                                break;
                                                                            default:
                                                                                break;
                                                                        }
                                                                    }
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ErrorLog objError = new ErrorLog();
                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                    objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                                }
                                                            }
                                                            string returnsubtree14 = GetTermSetsForGroup(taxClient, guidSSPID14, guidtermsetID14);
                                                            XElement outty14 = XElement.Parse(returnsubtree14);
                                                            string returnval14 = FindTermGuid(outty14, ValueColumn);
                                                            // Stored as "label|guid" on the new item.
                                                            oListItem[mapping.listColumn] = ValueColumn + "|" + returnval14;
                                                        }
                                                        catch (Exception ex)
                                                        {
                                                            ErrorLog objError = new ErrorLog();
                                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                            objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                        }
                                                    }
                                                    else
                                                    {
                                                        // Other servers resolve the single term through
                                                        // GetTaxonomyFieldValueSingle.
                                                        string val = GetTaxonomyFieldValueSingle(list.Id, mapping.listColumn, ValueColumn, xmlDetails);
                                                        oListItem[mapping.listColumn] = val;
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    ErrorLog objError = new ErrorLog();
                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                    objError.WriteToLog("ListItemCreation_TaxUpdate", "ItemCreate=True()", ex.Message);
                                                }
                                            }
                                            else if (mapping.fldType == "TaxonomyFieldTypeMulti")
                                            {
                                                try
                                                {
                                                    // Multi-value terms for a new item take the ASMX
                                                    // route on 14.0 servers.
                                                    if (ctx.ServerVersion.ToString().StartsWith("14.0"))
                                                    {
                                                        TaxonomyWebClient.Taxonomywebservice taxClient = new TaxonomyWebClient.Taxonomywebservice();
                                                        taxClient.Url = ctx.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                        ProfileManager prof = new ProfileManager();
                                                        NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                                                        if (nc.UserName.Contains("\\"))
                                                        {
                                                            string[] domainuser = nc.UserName.Split('\\');
                                                            taxClient.Credentials = new System.Net.NetworkCredential(domainuser[1], nc.Password, domainuser[0]);
                                                        }
                                                        else
                                                        {
                                                            taxClient.Credentials = new System.Net.NetworkCredential(nc.UserName, nc.Password);
                                                        }
                                                        // The cell is split on ";" and each label resolved
                                                        // separately.
                                                        string[] strValue = ValueColumn.Split(';');
                                                        string finalStr = string.Empty;
                                                        List<string> strList = new List<string>();
                                                        foreach (string stastr in strValue)
                                                        {
                                                            try
                                                            {
                                                                string fldxml = fields.Find(f => f.InternalName == mapping.listColumn).SchemaXml;
                                                                string guidSSPID = string.Empty;
                                                                string guidtermsetID = string.Empty;
                                                                string guidtext = string.Empty;
                                                                XElement propertiesXml = XElement.Parse(fldxml);
                                                                foreach (var propertiesXelement in propertiesXml.Descendants("Property"))
                                                                {
                                                                    try
                                                                    {
                                                                        XElement parameter = propertiesXelement.Element("Name");
                                                                        XElement parametervalue = propertiesXelement.Element("Value");
                                                                        if (parameter != null && parametervalue != null)
                                                                        {
                                                                            switch (parameter.Value)
                                                                            {
                                                                                case "SspId":
                                                                                    guidSSPID = parametervalue.Value;
                                                                                    break;
                                                                                case "TermSetId":
                                                                                    guidtermsetID = parametervalue.Value;
                                                                                    break;
                                                                                case "TextField":
                                                                                    guidtext = parametervalue.Value;
                                                                                    break;
                                                                                default:
                                                                                    break;
                                                                            }
                                                                        }
                                                                    }
                                                                    catch (Exception ex)
                                                                    {
                                                                        ErrorLog objError = new ErrorLog();
                                                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                        objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                                    }
                                                                }
                                                                string returnsubtree = GetTermSetsForGroup(taxClient, guidSSPID, guidtermsetID);
                                                                XElement outty = XElement.Parse(returnsubtree);
                                                                string returnval = FindTermGuid(outty, stastr);
                                                                strList.Add(stastr + "|" + returnval + ";");
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                ErrorLog objError = new ErrorLog();
                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                objError.WriteToLog("TempTaskRunner", "RunScheduledOperation", ex.Message);
                                                            }
                                                        }
                                                        // Joined in reverse order and the final ";" trimmed
                                                        // before assignment.
                                                        if (strList.Count != 0)
                                                        {
                                                            foreach (string strelement in strList)
                                                            {
                                                                try
                                                                {
                                                                    finalStr = strelement + finalStr;
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ErrorLog objError = new ErrorLog();
                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                    objError.WriteToLog("TempTaskRunner", "RunScheduledOperation", ex.Message);
                                                                }
                                                            }
                                                            try
                                                            {
                                                                oListItem[mapping.listColumn] = finalStr.TrimEnd(';');
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                ErrorLog objError = new ErrorLog();
                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                objError.WriteToLog("TempTaskRunner", "RunScheduledOperation()", ex.Message);
                                                            }
                                                        }
                                                    }
                                                    else
                                                    {
                                                        try
                                                        {
                                                            // Whole cell resolved by GetTaxonomyFieldValueMulti
                                                            // on other servers.
                                                            string val = GetTaxonomyFieldValueMulti(list.Id, mapping.listColumn, ValueColumn, xmlDetails);
                                                            oListItem[mapping.listColumn] = val;
                                                        }
                                                        catch (Exception ex)
                                                        {
                                                            ErrorLog objError = new ErrorLog();
                                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                            objError.WriteToLog("TempTaskRunner", "RunScheduledOperation()", ex.Message);
                                                        }
                                                    }

                                                }
                                                catch (Exception ex)
                                                {
                                                    ErrorLog objError = new ErrorLog();
                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                    objError.WriteToLog("ListItemCreation_TaxMultiUpdate", "ItemCreate=True()", ex.Message);
                                                }
                                            }
                                            else
                                            {
                                                try
                                                {
                                                    // Empty values are not queued, leaving the new
                                                    // item's default in place.
                                                    if (ValueColumn != "")
                                                    {
                                                        IEnumerable<Microsoft.SharePoint.Client.Field> filteredFields = fields.Cast<Microsoft.SharePoint.Client.Field>().Where(f => f.InternalName == mapping.listColumn);
                                                        if (filteredFields.ToList().Count > 0)
                                                        {
                                                            object objValue = ConvertValueToFieldType(ctx, list, filteredFields.ToList()[0], ValueColumn, oListItem, xmlDetails);
                                                            dictVals.Add(mapping.listColumn, objValue);
                                                        }
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    ErrorLog objError = new ErrorLog();
                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                    objError.WriteToLog("TempTaskRunner", "RunScheduledOperation()", ex.Message);
                                                }
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            ErrorLog objError = new ErrorLog();
                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                            objError.WriteToLog("ListItemCreation_Last", "ItemCreate=True()", ex.Message);
                                        }
                                    }
                                    // Queued values are applied to the new item one at a time.
                                    foreach (KeyValuePair<string, Object> updatekeys in dictVals)
                                    {
                                        try
                                        {
                                            oListItem[updatekeys.Key] = updatekeys.Value;
                                        }
                                        catch (Exception ex)
                                        {
                                            ErrorLog objError = new ErrorLog();
                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                            objError.WriteToLog("ListItemCreation", "ListItemCreation()updatekeys_" + updatekeys.Key + "_" + updatekeys.Value, ex.Message);
                                        }
                                    }
                                    // The item is created on the server only by this ExecuteQuery.
                                    oListItem.Update();
                                    ctx.Load(oListItem, existingitemId => existingitemId.Id);
                                    ctx.ExecuteQuery();
                                    // Counts the saved row as overwritten or added with the same
                                    // rules as the file-source branch.
                                    if (xmlDetails.OverWriteConditions.ToLower().Contains("overwrite"))
                                    {
                                        if (itemDeleted == true)
                                        {
                                            OverWrittenRecords++;
                                        }
                                        else
                                        {
                                            AddedRecords++;
                                        }
                                    }
                                    else if ((xmlDetails.OverWriteConditions.ToLower().Contains("add") || xmlDetails.OverWriteConditions.ToLower().Contains("skip") || xmlDetails.OverWriteConditions.ToLower().Contains("update")) && itemCreate == true)
                                    {
                                        AddedRecords++;
                                    }
                                }
                                // Here rowIndex is incremented before the check, so the check
                                // always passes and progress is reported after every row, the
                                // first included.
                                rowIndex++;
                                if (rowIndex != 0)
                                {

                                    // Progress uses the returnCount total. With olItems = 5, after
                                    // the third row 3*100/4 = 75, and after the fifth 125, which
                                    // is capped to 100.
                                    int percentage = rowIndex * 100 / (olItems - 1);
                                    if (percentage > 100)
                                    {
                                        percentage = 100;
                                    }
                                    bgWorker.ReportProgress(percentage);
                                }
                            }
                            catch (Exception ex)
                            {
                                // Any failure within the row is logged and the loop reads the next
                                // row.
                                ErrorLog objError = new ErrorLog();
                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                objError.WriteToLog("TempTaskRunner", "EachRowIndex()", ex.Message);
                            }
                        }
                    }
                    else if (xmlDetails.DataSourceProvider == 1)
                    {
                        // Oracle rows come from the readoraclesqlData reader opened at the start.
                        // Processing matches the SQL Server branch; only the reader differs.
                        int rowIndex = 0;
                        // Captures rowIndex by reference so each label update shows the current
                        // value.
                        MethodInvoker eachRowIndex = new MethodInvoker(delegate
                        {
                            lblStatus.Text = rowIndex.ToString();
                        });
                        CamlQuery camlQuery = new CamlQuery();
                        string ValueColumn = string.Empty;
                        // Same count call as the SQL Server branch, with provider 1 passed so
                        // returnCount can treat the source as Oracle.
                        interfaceclass intf = new interfaceclass();
                        try
                        {
                            olItems = intf.returnCount(commandText, connectionString, xmlDetails.DataSourceProvider);
                        }
                        catch (Exception ex)
                        {
                            ErrorLog objError = new ErrorLog();
                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                            objError.WriteToLog("TempTaskRunner", "RunOp_GetitemCount", ex.Message);
                        }
                        // In this branch the counters are zeroed once, after the count.
                        totalRecords = olItems;
                        SkippedRecords = 0;
                        RecordstobeOverwritten = 0;
                        RecordstobeModified = 0;
                        ModifiedRecords = 0;
                        RecordsTobeAdded = 0;
                        AddedRecords = 0;
                        OverWrittenRecords = 0;
                        // The loop ends when the Oracle reader has no more rows.
                        while (readoraclesqlData.Read())
                        {
                            if (bgWorker.CancellationPending) break;
                            Dictionary<string, Object> dictVals = new Dictionary<string, Object>();
                            try
                            {
                                // Shows the index before this row's increment.
                                lblStatus.Invoke(eachRowIndex);
                                bool itemCreate = true;
                                itemDeleted = false;
                                CamlQueryGenerator camlQueryGenerator = new CamlQueryGenerator();
                                List<CamlQueryElements> camlqueryfinal = new List<CamlQueryElements>();
                                foreach (ColumnMapping item in maplist)
                                {
                                    try
                                    {
                                        // Key columns flagged "true" in any casing build the row's
                                        // match query incrementally.
                                        if (item.refColumn.ToLower() == "true")
                                        {
                                            // OracleDataReader's name indexer throws for an
                                            // unknown column; the catch drops that key from the
                                            // query.
                                            ValueColumn = readoraclesqlData[item.dbColumn].ToString();
                                            camlQuery = new CamlQuery();
                                            CamlQueryElements camlqueryreturn = camlQueryGenerator.GetDynamicQuery(item, ValueColumn);
                                            camlqueryfinal.Add(camlqueryreturn);
                                            string generatequery = camlQueryGenerator.GenerateQuery(camlqueryfinal);
                                            camlQuery.ViewXml = generatequery;
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog objError = new ErrorLog();
                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                        objError.WriteToLog("ListItemCreation", "ListItemCreation()_mapping", ex.Message);
                                    }
                                }
                                // Saved for AutoSync, as in the other branches.
                                queries.Add(camlQuery.ViewXml);
                                // Matches are processed page by page until no continuation
                                // position comes back.
                                do
                                {
                                    ListItemCollection camlQueryListItems = list.GetItems(camlQuery);
                                    ctx.Load(camlQueryListItems);
                                    ctx.ExecuteQuery();
                                    // Skip, Overwrite and Update are tested in that order,
                                    // case-sensitively.
                                    if (camlQueryListItems.ToList<ListItem>().Count != 0 && xmlDetails.OverWriteConditions.Contains("Skip"))
                                    {
                                        itemCreate = false;
                                        SkippedRecords++;
                                    }
                                    else if (camlQueryListItems.ToList<ListItem>().Count != 0 && xmlDetails.OverWriteConditions.Contains("Overwrite"))
                                    {
                                        // Each match is deleted in its own request; the row is
                                        // then created afresh.
                                        foreach (ListItem oListItem in camlQueryListItems.ToList())
                                        {
                                            oListItem.DeleteObject();
                                            ctx.ExecuteQuery();
                                            RecordstobeOverwritten++;
                                            itemDeleted = true;
                                        }
                                        itemCreate = true;
                                    }
                                    else if (camlQueryListItems.ToList<ListItem>().Count != 0 && xmlDetails.OverWriteConditions.Contains("Update"))
                                    {
                                        // Update edits all matches in place and creates nothing
                                        // for this row.
                                        itemCreate = false;
                                        foreach (ListItem existingitem in camlQueryListItems)
                                        {
                                            try
                                            {
                                                dictVals = new Dictionary<string, Object>();
                                                // Counted per matched item, as in the other reader
                                                // branches.
                                                RecordstobeModified++;
                                                foreach (ColumnMapping mapping in maplist)
                                                {
                                                    try
                                                    {
                                                        // The value is read from the current Oracle row; a
                                                        // NULL value becomes an empty string.
                                                        ValueColumn = readoraclesqlData[mapping.dbColumn].ToString();
                                                        if (mapping.fldType == "TaxonomyFieldType")
                                                        {
                                                            try
                                                            {
                                                                // 14.0 servers resolve managed metadata through the
                                                                // ASMX service.
                                                                if (ctx.ServerVersion.ToString().StartsWith("14.0"))
                                                                {
                                                                    try
                                                                    {
                                                                        TaxonomyWebClient.Taxonomywebservice taxClient = new TaxonomyWebClient.Taxonomywebservice();
                                                                        taxClient.Url = ctx.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                                        ProfileManager prof = new ProfileManager();
                                                                        NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                                                                        if (nc.UserName.Contains("\\"))
                                                                        {
                                                                            string[] domainuser = nc.UserName.Split('\\');
                                                                            taxClient.Credentials = new System.Net.NetworkCredential(domainuser[1], nc.Password, domainuser[0]);
                                                                        }
                                                                        else
                                                                        {
                                                                            taxClient.Credentials = new System.Net.NetworkCredential(nc.UserName, nc.Password);
                                                                        }
                                                                        // IDs are read from the Property elements of the
                                                                        // schema XML of the mapped field.
                                                                        string fldxml14 = fields.Find(f => f.InternalName == mapping.listColumn).SchemaXml;
                                                                        string guidSSPID14 = string.Empty;
                                                                        string guidtermsetID14 = string.Empty;
                                                                        string guidtext14 = string.Empty;
                                                                        XElement propertiesXml14 = XElement.Parse(fldxml14);
                                                                        foreach (var propertiesXelement14 in propertiesXml14.Descendants("Property"))
                                                                        {
                                                                            try
                                                                            {
                                                                                XElement parameter14 = propertiesXelement14.Element("Name");
                                                                                XElement parametervalue14 = propertiesXelement14.Element("Value");
                                                                                if (parameter14 != null && parametervalue14 != null)
                                                                                {
                                                                                    switch (parameter14.Value)
                                                                                    {
                                                                                        case "SspId":
                                                                                            guidSSPID14 = parametervalue14.Value;
                                                                                            break;
                                                                                        case "TermSetId":
                                                                                            guidtermsetID14 = parametervalue14.Value;
                                                                                            break;
                                                                                        case "TextField":
                                                                                            guidtext14 = parametervalue14.Value;
                                                                                            break;
                                                                                        default:
                                                                                            break;
                                                                                    }
                                                                                }
                                                                            }
                                                                            catch (Exception ex)
                                                                            {
                                                                                ErrorLog objError = new ErrorLog();
                                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                                objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                                            }
                                                                        }
                                                                        string returnsubtree14 = GetTermSetsForGroup(taxClient, guidSSPID14, guidtermsetID14);
                                                                        XElement outty14 = XElement.Parse(returnsubtree14);
                                                                        string returnval14 = FindTermGuid(outty14, ValueColumn);
                                                                        // Written as "label|guid" on the existing item.
                                                                        existingitem[mapping.listColumn] = ValueColumn + "|" + returnval14;
                                                                    }
                                                                    catch (Exception ex)
                                                                    {
                                                                        ErrorLog objError = new ErrorLog();
                                                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                        objError.WriteToLog("ListItemCreation", "TaxUpdate_V14()", ex.Message);
                                                                    }
                                                                }
                                                                else
                                                                {
                                                                    // Other servers use GetTaxonomyFieldValueSingle.
                                                                    string val = GetTaxonomyFieldValueSingle(list.Id, mapping.listColumn, ValueColumn, xmlDetails);
                                                                    existingitem[mapping.listColumn] = val;
                                                                }
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                ErrorLog objError = new ErrorLog();
                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                objError.WriteToLog("ListItemCreation", "ListItemCreation()", ex.Message);
                                                            }
                                                        }
                                                        else if (mapping.fldType == "TaxonomyFieldTypeMulti")
                                                        {
                                                            // Multi-value terms from an Oracle value separated
                                                            // by ";".
                                                            if (ctx.ServerVersion.ToString().StartsWith("14.0"))
                                                            {
                                                                try
                                                                {
                                                                    TaxonomyWebClient.Taxonomywebservice taxClient = new TaxonomyWebClient.Taxonomywebservice();
                                                                    taxClient.Url = ctx.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                                    ProfileManager prof = new ProfileManager();
                                                                    NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                                                                    if (nc.UserName.Contains("\\"))
                                                                    {
                                                                        string[] domainuser = nc.UserName.Split('\\');
                                                                        taxClient.Credentials = new System.Net.NetworkCredential(domainuser[1], nc.Password, domainuser[0]);
                                                                    }
                                                                    else
                                                                    {
                                                                        taxClient.Credentials = new System.Net.NetworkCredential(nc.UserName, nc.Password);
                                                                    }
                                                                    // Each label resolves on its own; failures drop only
                                                                    // that label.
                                                                    string[] strValue = ValueColumn.Split(';');
                                                                    string finalStr = string.Empty;
                                                                    List<string> strList = new List<string>();
                                                                    foreach (string stastr in strValue)
                                                                    {
                                                                        try
                                                                        {
                                                                            string fldxml = fields.Find(f => f.InternalName == mapping.listColumn).SchemaXml;
                                                                            string guidSSPID = string.Empty;
                                                                            string guidtermsetID = string.Empty;
                                                                            string guidtext = string.Empty;
                                                                            XElement propertiesXml = XElement.Parse(fldxml);
                                                                            foreach (var propertiesXelement in propertiesXml.Descendants("Property"))
                                                                            {
                                                                                try
                                                                                {
                                                                                    XElement parameter = propertiesXelement.Element("Name");
                                                                                    XElement parametervalue = propertiesXelement.Element("Value");
                                                                                    if (parameter != null && parametervalue != null)
                                                                                    {
                                                                                        switch (parameter.Value)
                                                                                        {
                                                                                            case "SspId":
                                                                                                guidSSPID = parametervalue.Value;
                                                                                                break;
                                                                                            case "TermSetId":
                                                                                                guidtermsetID = parametervalue.Value;
                                                                                                break;
                                                                                            case "TextField":
                                                                                                guidtext = parametervalue.Value;
                                                                                                break;
                                                                                            default:
                                                                                                break;
                                                                                        }
                                                                                    }
                                                                                }
                                                                                catch (Exception ex)
                                                                                {
                                                                                    ErrorLog objError = new ErrorLog();
                                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                                    objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                                                }
                                                                            }
                                                                            string returnsubtree = GetTermSetsForGroup(taxClient, guidSSPID, guidtermsetID);
                                                                            XElement outty = XElement.Parse(returnsubtree);
                                                                            string returnval = FindTermGuid(outty, stastr);
                                                                            strList.Add(stastr + "|" + returnval + ";");
                                                                        }
                                                                        catch (Exception ex)
                                                                        {
                                                                            ErrorLog objError = new ErrorLog();
                                                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                            objError.WriteToLog("TempTaskRunner", "RunScheduledOperation()", ex.Message);
                                                                        }
                                                                    }
                                                                    // Reversed by the prepend loop, then the final ";"
                                                                    // is trimmed.
                                                                    if (strList.Count != 0)
                                                                    {
                                                                        foreach (string strelement in strList)
                                                                        {
                                                                            finalStr = strelement + finalStr;
                                                                        }
                                                                        existingitem[mapping.listColumn] = finalStr.TrimEnd(';');
                                                                    }
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ErrorLog objError = new ErrorLog();
                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                    objError.WriteToLog("ListItemCreation", "TaxMultiUpdate_V14()", ex.Message);
                                                                }
                                                            }
                                                            else
                                                            {
                                                                try
                                                                {
                                                                    // Other servers pass the whole value to
                                                                    // GetTaxonomyFieldValueMulti.
                                                                    string val = GetTaxonomyFieldValueMulti(list.Id, mapping.listColumn, ValueColumn, xmlDetails);
                                                                    existingitem[mapping.listColumn] = val;
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ErrorLog objError = new ErrorLog();
                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                    objError.WriteToLog("ListItemCreation", "TaxMultiupdate_V15()", ex.Message);
                                                                }
                                                            }
                                                        }
                                                        else
                                                        {
                                                            try
                                                            {
                                                                // Empty values leave the existing column unchanged.
                                                                if (ValueColumn != "")
                                                                {
                                                                    IEnumerable<Microsoft.SharePoint.Client.Field> filteredFields = fields.Cast<Microsoft.SharePoint.Client.Field>().Where(f => f.InternalName == mapping.listColumn);
                                                                    if (filteredFields.ToList().Count > 0)
                                                                    {
                                                                        object objValue = ConvertValueToFieldType(ctx, list, filteredFields.ToList()[0], ValueColumn, existingitem, xmlDetails);
                                                                        dictVals.Add(mapping.listColumn, objValue);
                                                                    }
                                                                }
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                ErrorLog objError = new ErrorLog();
                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                objError.WriteToLog("ListItemCreation", "ItemUpdateLast()", ex.Message);
                                                            }
                                                        }
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        ErrorLog objError = new ErrorLog();
                                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                        objError.WriteToLog("ListItemCreation", "ListItemCreation()", ex.Message);
                                                    }
                                                }
                                                // Values are applied one at a time so one rejection
                                                // does not stop the save.
                                                foreach (KeyValuePair<string, Object> updatekeys in dictVals)
                                                {
                                                    try
                                                    {
                                                        existingitem[updatekeys.Key] = updatekeys.Value;
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        ErrorLog objError = new ErrorLog();
                                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                        objError.WriteToLog("ListItemCreation", "ListItemCreation()updatekeys_" + updatekeys.Key + "_" + updatekeys.Value, ex.Message);
                                                    }
                                                }
                                                // Save and Id load in one request; ModifiedRecords
                                                // counts only successes.
                                                existingitem.Update();
                                                ctx.Load(existingitem, existingitemId => existingitemId.Id);
                                                ctx.ExecuteQuery();
                                                ModifiedRecords++;
                                            }
                                            catch (Exception ex)
                                            {
                                                ErrorLog objError = new ErrorLog();
                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                objError.WriteToLog("ListItemCreation", "ListItemCreation()", ex.Message);
                                            }
                                        }
                                    }
                                    // Continues to the next page of matches.
                                    camlQuery.ListItemCollectionPosition = camlQueryListItems.ListItemCollectionPosition;
                                }
                                while (camlQuery.ListItemCollectionPosition != null);
                                // Library tasks record the row as skipped and create nothing.
                                if (itemCreate == true && xmlDetails.TaskType.ToLower() == "dbtosplibrary")
                                {
                                    SkippedRecords++;
                                }
                                // Other task types create a new item for a row that was neither
                                // skipped nor updated.
                                if (itemCreate == true && xmlDetails.TaskType.ToLower() != "dbtosplibrary")
                                {
                                    ListItemCreationInformation itemCreateInfo = new ListItemCreationInformation();
                                    ListItem oListItem = list.AddItem(itemCreateInfo);
                                    // Same to-be-added rule as the other branches.
                                    if (xmlDetails.OverWriteConditions.ToLower().Contains("add") || xmlDetails.OverWriteConditions.ToLower().Contains("skip") || xmlDetails.OverWriteConditions.ToLower().Contains("update") || itemDeleted == false)
                                    {
                                        RecordsTobeAdded++;
                                    }
                                    foreach (ColumnMapping mapping in maplist)
                                    {
                                        try
                                        {
                                            // The value is read from the current Oracle row for
                                            // the new item.
                                            ValueColumn = readoraclesqlData[mapping.dbColumn].ToString();
                                            if (mapping.fldType == "TaxonomyFieldType")
                                            {
                                                try
                                                {
                                                    // 14.0 servers resolve single managed metadata
                                                    // through the ASMX service.
                                                    if (ctx.ServerVersion.ToString().StartsWith("14.0"))
                                                    {
                                                        try
                                                        {
                                                            TaxonomyWebClient.Taxonomywebservice taxClient = new TaxonomyWebClient.Taxonomywebservice();
                                                            taxClient.Url = ctx.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                            ProfileManager prof = new ProfileManager();
                                                            NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                                                            if (nc.UserName.Contains("\\"))
                                                            {
                                                                string[] domainuser = nc.UserName.Split('\\');
                                                                taxClient.Credentials = new System.Net.NetworkCredential(domainuser[1], nc.Password, domainuser[0]);
                                                            }
                                                            else
                                                            {
                                                                taxClient.Credentials = new System.Net.NetworkCredential(nc.UserName, nc.Password);
                                                            }
                                                            string fldxml14 = fields.Find(f => f.InternalName == mapping.listColumn).SchemaXml;
                                                            string guidSSPID14 = string.Empty;
                                                            string guidtermsetID14 = string.Empty;
                                                            string guidtext14 = string.Empty;
                                                            XElement propertiesXml14 = XElement.Parse(fldxml14);
                                                            foreach (var propertiesXelement14 in propertiesXml14.Descendants("Property"))
                                                            {
                                                                try
                                                                {
                                                                    XElement parameter14 = propertiesXelement14.Element("Name");
                                                                    XElement parametervalue14 = propertiesXelement14.Element("Value");
                                                                    if (parameter14 != null && parametervalue14 != null)
                                                                    {
                                                                        switch (parameter14.Value)
                                                                        {
                                                                            case "SspId":
                                                                                guidSSPID14 = parametervalue14.Value;
                                                                                break;
                                                                            case "TermSetId":
                                                                                guidtermsetID14 = parametervalue14.Value;
                                                                                break;
                                                                            case "TextField":
                                                                                guidtext14 = parametervalue14.Value;
                                                                                break;
                                                                            default:
                                                                                break;
                                                                        }
                                                                    }
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ErrorLog objError = new ErrorLog();
                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                    objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                                }
                                                            }
                                                            string returnsubtree14 = GetTermSetsForGroup(taxClient, guidSSPID14, guidtermsetID14);
                                                            XElement outty14 = XElement.Parse(returnsubtree14);
                                                            string returnval14 = FindTermGuid(outty14, ValueColumn);
                                                            // Written as "label|guid" on the new item.
                                                            oListItem[mapping.listColumn] = ValueColumn + "|" + returnval14;
                                                        }
                                                        catch (Exception ex)
                                                        {
                                                            ErrorLog objError = new ErrorLog();
                                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                            objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                        }
                                                    }
                                                    else
                                                    {
                                                        // Other servers use GetTaxonomyFieldValueSingle.
                                                        string val = GetTaxonomyFieldValueSingle(list.Id, mapping.listColumn, ValueColumn, xmlDetails);
                                                        oListItem[mapping.listColumn] = val;
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    ErrorLog objError = new ErrorLog();
                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                    objError.WriteToLog("ListItemCreation_TaxUpdate", "ItemCreate=True()", ex.Message);
                                                }
                                            }
                                            else if (mapping.fldType == "TaxonomyFieldTypeMulti")
                                            {
                                                try
                                                {
                                                    // Multi-value terms for a new item from Oracle data.
                                                    if (ctx.ServerVersion.ToString().StartsWith("14.0"))
                                                    {
                                                        TaxonomyWebClient.Taxonomywebservice taxClient = new TaxonomyWebClient.Taxonomywebservice();
                                                        taxClient.Url = ctx.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                        ProfileManager prof = new ProfileManager();
                                                        NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                                                        if (nc.UserName.Contains("\\"))
                                                        {
                                                            string[] domainuser = nc.UserName.Split('\\');
                                                            taxClient.Credentials = new System.Net.NetworkCredential(domainuser[1], nc.Password, domainuser[0]);
                                                        }
                                                        else
                                                        {
                                                            taxClient.Credentials = new System.Net.NetworkCredential(nc.UserName, nc.Password);
                                                        }
                                                        // Split on ";" and resolved label by label.
                                                        string[] strValue = ValueColumn.Split(';');
                                                        string finalStr = string.Empty;
                                                        List<string> strList = new List<string>();
                                                        foreach (string stastr in strValue)
                                                        {
                                                            try
                                                            {
                                                                string fldxml = fields.Find(f => f.InternalName == mapping.listColumn).SchemaXml;
                                                                string guidSSPID = string.Empty;
                                                                string guidtermsetID = string.Empty;
                                                                string guidtext = string.Empty;
                                                                XElement propertiesXml = XElement.Parse(fldxml);
                                                                foreach (var propertiesXelement in propertiesXml.Descendants("Property"))
                                                                {
                                                                    try
                                                                    {
                                                                        XElement parameter = propertiesXelement.Element("Name");
                                                                        XElement parametervalue = propertiesXelement.Element("Value");
                                                                        if (parameter != null && parametervalue != null)
                                                                        {
                                                                            switch (parameter.Value)
                                                                            {
                                                                                case "SspId":
                                                                                    guidSSPID = parametervalue.Value;
                                                                                    break;
                                                                                case "TermSetId":
                                                                                    guidtermsetID = parametervalue.Value;
                                                                                    break;
                                                                                case "TextField":
                                                                                    guidtext = parametervalue.Value;
                                                                                    break;
                                                                                default:
                                                                                    break;
                                                                            }
                                                                        }
                                                                    }
                                                                    catch (Exception ex)
                                                                    {
                                                                        ErrorLog objError = new ErrorLog();
                                                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                        objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                                    }
                                                                }
                                                                string returnsubtree = GetTermSetsForGroup(taxClient, guidSSPID, guidtermsetID);
                                                                XElement outty = XElement.Parse(returnsubtree);
                                                                string returnval = FindTermGuid(outty, stastr);
                                                                strList.Add(stastr + "|" + returnval + ";");
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                ErrorLog objError = new ErrorLog();
                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                objError.WriteToLog("TempTaskRunner", "RunScheduledOperation", ex.Message);
                                                            }
                                                        }
                                                        // Joined in reverse order, trailing ";" removed.
                                                        if (strList.Count != 0)
                                                        {
                                                            foreach (string strelement in strList)
                                                            {
                                                                try
                                                                {
                                                                    finalStr = strelement + finalStr;
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ErrorLog objError = new ErrorLog();
                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                    objError.WriteToLog("TempTaskRunner", "RunScheduledOperation", ex.Message);
                                                                }
                                                            }
                                                            try
                                                            {
                                                                oListItem[mapping.listColumn] = finalStr.TrimEnd(';');
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                ErrorLog objError = new ErrorLog();
                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                objError.WriteToLog("TempTaskRunner", "RunScheduledOperation()", ex.Message);
                                                            }
                                                        }
                                                    }
                                                    else
                                                    {
                                                        try
                                                        {
                                                            // Other servers resolve the whole value with
                                                            // GetTaxonomyFieldValueMulti.
                                                            string val = GetTaxonomyFieldValueMulti(list.Id, mapping.listColumn, ValueColumn, xmlDetails);
                                                            oListItem[mapping.listColumn] = val;
                                                        }
                                                        catch (Exception ex)
                                                        {
                                                            ErrorLog objError = new ErrorLog();
                                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                            objError.WriteToLog("TempTaskRunner", "RunScheduledOperation()", ex.Message);
                                                        }
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    ErrorLog objError = new ErrorLog();
                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                    objError.WriteToLog("ListItemCreation_TaxMultiUpdate", "ItemCreate=True()", ex.Message);
                                                }
                                            }
                                            else
                                            {
                                                try
                                                {
                                                    // Empty values are not queued for the new item.
                                                    if (ValueColumn != "")
                                                    {
                                                        IEnumerable<Microsoft.SharePoint.Client.Field> filteredFields = fields.Cast<Microsoft.SharePoint.Client.Field>().Where(f => f.InternalName == mapping.listColumn);
                                                        if (filteredFields.ToList().Count > 0)
                                                        {
                                                            object objValue = ConvertValueToFieldType(ctx, list, filteredFields.ToList()[0], ValueColumn, oListItem, xmlDetails);
                                                            dictVals.Add(mapping.listColumn, objValue);
                                                        }
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    ErrorLog objError = new ErrorLog();
                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                    objError.WriteToLog("TempTaskRunner", "RunScheduledOperation()", ex.Message);
                                                }
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            ErrorLog objError = new ErrorLog();
                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                            objError.WriteToLog("ListItemCreation_Last", "ItemCreate=True()", ex.Message);
                                        }
                                    }
                                    // Queued values are applied to the new item.
                                    foreach (KeyValuePair<string, Object> updatekeys in dictVals)
                                    {
                                        try
                                        {
                                            oListItem[updatekeys.Key] = updatekeys.Value;
                                        }
                                        catch (Exception ex)
                                        {
                                            ErrorLog objError = new ErrorLog();
                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                            objError.WriteToLog("ListItemCreation", "ListItemCreation()updatekeys_" + updatekeys.Key + "_" + updatekeys.Value, ex.Message);
                                        }
                                    }
                                    // Creates the item on the server.
                                    oListItem.Update();
                                    ctx.Load(oListItem, existingitemId => existingitemId.Id);
                                    ctx.ExecuteQuery();
                                    // Counts the row as overwritten or added by the shared rules.
                                    if (xmlDetails.OverWriteConditions.ToLower().Contains("overwrite"))
                                    {
                                        if (itemDeleted == true)
                                        {
                                            OverWrittenRecords++;
                                        }
                                        else
                                        {
                                            AddedRecords++;
                                        }
                                    }
                                    else if ((xmlDetails.OverWriteConditions.ToLower().Contains("add") || xmlDetails.OverWriteConditions.ToLower().Contains("skip") || xmlDetails.OverWriteConditions.ToLower().Contains("update")) && itemCreate == true)
                                    {
                                        AddedRecords++;
                                    }
                                }
                                // Incremented before the check, so progress is reported after
                                // every row.
                                rowIndex++;
                                if (rowIndex != 0)
                                {

                                    // With olItems = 4, after the second row 2*100/3 = 66.
                                    int percentage = rowIndex * 100 / (olItems - 1);
                                    if (percentage > 100)
                                    {
                                        percentage = 100;
                                    }
                                    bgWorker.ReportProgress(percentage);
                                }
                            }
                            catch (Exception ex)
                            {
                                // A failure within the row is logged and the next row is read.
                                ErrorLog objError = new ErrorLog();
                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                objError.WriteToLog("TempTaskRunner", "EachRowIndex()", ex.Message);
                            }
                        }
                    }
                    else if (xmlDetails.DataSourceProvider == OdbcProvider(xmlDetails))
                    {
                        // ODBC rows come from the readodbcData reader opened at the start.
                        // Processing mirrors the SQL Server and Oracle branches.
                        int rowIndex = 0;
                        // Captures rowIndex by reference for the status label.
                        MethodInvoker eachRowIndex = new MethodInvoker(delegate
                        {
                            lblStatus.Text = rowIndex.ToString();
                        });
                        CamlQuery camlQuery = new CamlQuery();
                        string ValueColumn = string.Empty;
                        // The count is requested with the task's provider, for the same command and ODBC
                        // connection string.
                        interfaceclass intf = new interfaceclass();
                        try
                        {
                            olItems = intf.returnCount(commandText, connectionString, xmlDetails.DataSourceProvider);
                        }
                        catch (Exception ex)
                        {
                            ErrorLog objError = new ErrorLog();
                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                            objError.WriteToLog("TempTaskRunner", "RunOp_GetitemCount", ex.Message);
                        }
                        // Counters are zeroed once, after the count.
                        totalRecords = olItems;
                        SkippedRecords = 0;
                        RecordstobeOverwritten = 0;
                        RecordstobeModified = 0;
                        ModifiedRecords = 0;
                        RecordsTobeAdded = 0;
                        AddedRecords = 0;
                        OverWrittenRecords = 0;
                        // The loop ends when the ODBC reader is exhausted.
                        while (readodbcData.Read())
                        {
                            if (bgWorker.CancellationPending) break;
                            Dictionary<string, Object> dictVals = new Dictionary<string, Object>();
                            try
                            {
                                // Shows the index before this row's increment.
                                lblStatus.Invoke(eachRowIndex);
                                bool itemCreate = true;
                                itemDeleted = false;
                                CamlQueryGenerator camlQueryGenerator = new CamlQueryGenerator();
                                List<CamlQueryElements> camlqueryfinal = new List<CamlQueryElements>();
                                foreach (ColumnMapping item in maplist)
                                {
                                    try
                                    {
                                        // Key columns build the row's match query incrementally.
                                        if (item.refColumn.ToLower() == "true")
                                        {
                                            // OdbcDataReader's name indexer throws for an unknown
                                            // column; the catch leaves that key out of the query.
                                            ValueColumn = readodbcData[item.dbColumn].ToString();
                                            camlQuery = new CamlQuery();
                                            CamlQueryElements camlqueryreturn = camlQueryGenerator.GetDynamicQuery(item, ValueColumn);
                                            camlqueryfinal.Add(camlqueryreturn);
                                            string generatequery = camlQueryGenerator.GenerateQuery(camlqueryfinal);
                                            camlQuery.ViewXml = generatequery;
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog objError = new ErrorLog();
                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                        objError.WriteToLog("ListItemCreation", "ListItemCreation()_mapping", ex.Message);
                                    }
                                }
                                // Saved for AutoSync.
                                queries.Add(camlQuery.ViewXml);
                                // Matching items are processed page by page.
                                do
                                {
                                    ListItemCollection camlQueryListItems = list.GetItems(camlQuery);
                                    ctx.Load(camlQueryListItems);
                                    ctx.ExecuteQuery();
                                    // Skip, Overwrite, Update in that order, case-sensitive, only
                                    // when the page has matches.
                                    if (camlQueryListItems.ToList<ListItem>().Count != 0 && xmlDetails.OverWriteConditions.Contains("Skip"))
                                    {
                                        itemCreate = false;
                                        SkippedRecords++;
                                    }
                                    else if (camlQueryListItems.ToList<ListItem>().Count != 0 && xmlDetails.OverWriteConditions.Contains("Overwrite"))
                                    {
                                        // Matches are deleted one request at a time before the row
                                        // is re-created.
                                        foreach (ListItem oListItem in camlQueryListItems.ToList())
                                        {
                                            oListItem.DeleteObject();
                                            ctx.ExecuteQuery();
                                            RecordstobeOverwritten++;
                                            itemDeleted = true;
                                        }
                                        itemCreate = true;
                                    }
                                    else if (camlQueryListItems.ToList<ListItem>().Count != 0 && xmlDetails.OverWriteConditions.Contains("Update"))
                                    {
                                        // Matches are edited in place; no new item for this row.
                                        itemCreate = false;
                                        foreach (ListItem existingitem in camlQueryListItems)
                                        {
                                            try
                                            {
                                                dictVals = new Dictionary<string, Object>();
                                                // Counted per matched item.
                                                RecordstobeModified++;
                                                foreach (ColumnMapping mapping in maplist)
                                                {
                                                    try
                                                    {
                                                        // Read from the current ODBC row; NULL gives an
                                                        // empty string.
                                                        ValueColumn = readodbcData[mapping.dbColumn].ToString();
                                                        if (mapping.fldType == "TaxonomyFieldType")
                                                        {
                                                            try
                                                            {
                                                                // 14.0 servers resolve single managed metadata
                                                                // through the ASMX service.
                                                                if (ctx.ServerVersion.ToString().StartsWith("14.0"))
                                                                {
                                                                    try
                                                                    {
                                                                        TaxonomyWebClient.Taxonomywebservice taxClient = new TaxonomyWebClient.Taxonomywebservice();
                                                                        taxClient.Url = ctx.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                                        ProfileManager prof = new ProfileManager();
                                                                        NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                                                                        if (nc.UserName.Contains("\\"))
                                                                        {
                                                                            string[] domainuser = nc.UserName.Split('\\');
                                                                            taxClient.Credentials = new System.Net.NetworkCredential(domainuser[1], nc.Password, domainuser[0]);
                                                                        }
                                                                        else
                                                                        {
                                                                            taxClient.Credentials = new System.Net.NetworkCredential(nc.UserName, nc.Password);
                                                                        }
                                                                        // IDs come from the Property elements of the schema
                                                                        // XML of the mapped field.
                                                                        string fldxml14 = fields.Find(f => f.InternalName == mapping.listColumn).SchemaXml;
                                                                        string guidSSPID14 = string.Empty;
                                                                        string guidtermsetID14 = string.Empty;
                                                                        string guidtext14 = string.Empty;
                                                                        XElement propertiesXml14 = XElement.Parse(fldxml14);
                                                                        foreach (var propertiesXelement14 in propertiesXml14.Descendants("Property"))
                                                                        {
                                                                            try
                                                                            {
                                                                                XElement parameter14 = propertiesXelement14.Element("Name");
                                                                                XElement parametervalue14 = propertiesXelement14.Element("Value");
                                                                                if (parameter14 != null && parametervalue14 != null)
                                                                                {
                                                                                    switch (parameter14.Value)
                                                                                    {
                                                                                        case "SspId":
                                                                                            guidSSPID14 = parametervalue14.Value;
                                                                                            break;
                                                                                        case "TermSetId":
                                                                                            guidtermsetID14 = parametervalue14.Value;
                                                                                            break;
                                                                                        case "TextField":
                                                                                            guidtext14 = parametervalue14.Value;
                                                                                            break;
                                                                                        default:
                                                                                            break;
                                                                                    }
                                                                                }
                                                                            }
                                                                            catch (Exception ex)
                                                                            {
                                                                                ErrorLog objError = new ErrorLog();
                                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                                objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                                            }
                                                                        }
                                                                        string returnsubtree14 = GetTermSetsForGroup(taxClient, guidSSPID14, guidtermsetID14);
                                                                        XElement outty14 = XElement.Parse(returnsubtree14);
                                                                        string returnval14 = FindTermGuid(outty14, ValueColumn);
                                                                        // Stored as "label|guid" on the existing item.
                                                                        existingitem[mapping.listColumn] = ValueColumn + "|" + returnval14;
                                                                    }
                                                                    catch (Exception ex)
                                                                    {
                                                                        ErrorLog objError = new ErrorLog();
                                                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                        objError.WriteToLog("ListItemCreation", "TaxUpdate_V14()", ex.Message);
                                                                    }
                                                                }
                                                                else
                                                                {
                                                                    // Other servers use GetTaxonomyFieldValueSingle.
                                                                    string val = GetTaxonomyFieldValueSingle(list.Id, mapping.listColumn, ValueColumn, xmlDetails);
                                                                    existingitem[mapping.listColumn] = val;
                                                                }
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                ErrorLog objError = new ErrorLog();
                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                objError.WriteToLog("ListItemCreation", "ListItemCreation()", ex.Message);
                                                            }
                                                        }
                                                        else if (mapping.fldType == "TaxonomyFieldTypeMulti")
                                                        {
                                                            // Multi-value terms from an ODBC value separated by
                                                            // ";".
                                                            if (ctx.ServerVersion.ToString().StartsWith("14.0"))
                                                            {
                                                                try
                                                                {
                                                                    TaxonomyWebClient.Taxonomywebservice taxClient = new TaxonomyWebClient.Taxonomywebservice();
                                                                    taxClient.Url = ctx.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                                    ProfileManager prof = new ProfileManager();
                                                                    NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                                                                    if (nc.UserName.Contains("\\"))
                                                                    {
                                                                        string[] domainuser = nc.UserName.Split('\\');
                                                                        taxClient.Credentials = new System.Net.NetworkCredential(domainuser[1], nc.Password, domainuser[0]);
                                                                    }
                                                                    else
                                                                    {
                                                                        taxClient.Credentials = new System.Net.NetworkCredential(nc.UserName, nc.Password);
                                                                    }
                                                                    // Split on ";"; each label is resolved on its own.
                                                                    string[] strValue = ValueColumn.Split(';');
                                                                    string finalStr = string.Empty;
                                                                    List<string> strList = new List<string>();
                                                                    foreach (string stastr in strValue)
                                                                    {
                                                                        try
                                                                        {
                                                                            string fldxml = fields.Find(f => f.InternalName == mapping.listColumn).SchemaXml;
                                                                            string guidSSPID = string.Empty;
                                                                            string guidtermsetID = string.Empty;
                                                                            string guidtext = string.Empty;
                                                                            XElement propertiesXml = XElement.Parse(fldxml);
                                                                            foreach (var propertiesXelement in propertiesXml.Descendants("Property"))
                                                                            {
                                                                                try
                                                                                {
                                                                                    XElement parameter = propertiesXelement.Element("Name");
                                                                                    XElement parametervalue = propertiesXelement.Element("Value");
                                                                                    if (parameter != null && parametervalue != null)
                                                                                    {
                                                                                        switch (parameter.Value)
                                                                                        {
                                                                                            case "SspId":
                                                                                                guidSSPID = parametervalue.Value;
                                                                                                break;
                                                                                            case "TermSetId":
                                                                                                guidtermsetID = parametervalue.Value;
                                                                                                break;
                                                                                            case "TextField":
                                                                                                guidtext = parametervalue.Value;
                                                                                                break;
                                                                                            default:
                                                                                                break;
                                                                                        }
                                                                                    }
                                                                                }
                                                                                catch (Exception ex)
                                                                                {
                                                                                    ErrorLog objError = new ErrorLog();
                                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                                    objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                                                }
                                                                            }
                                                                            string returnsubtree = GetTermSetsForGroup(taxClient, guidSSPID, guidtermsetID);
                                                                            XElement outty = XElement.Parse(returnsubtree);
                                                                            string returnval = FindTermGuid(outty, stastr);
                                                                            strList.Add(stastr + "|" + returnval + ";");
                                                                        }
                                                                        catch (Exception ex)
                                                                        {
                                                                            ErrorLog objError = new ErrorLog();
                                                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                            objError.WriteToLog("TempTaskRunner", "RunScheduledOperation()", ex.Message);
                                                                        }
                                                                    }
                                                                    // Reversed by prepending, then the trailing ";" is
                                                                    // trimmed.
                                                                    if (strList.Count != 0)
                                                                    {
                                                                        foreach (string strelement in strList)
                                                                        {
                                                                            finalStr = strelement + finalStr;
                                                                        }
                                                                        existingitem[mapping.listColumn] = finalStr.TrimEnd(';');
                                                                    }
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ErrorLog objError = new ErrorLog();
                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                    objError.WriteToLog("ListItemCreation", "TaxMultiUpdate_V14()", ex.Message);
                                                                }
                                                            }
                                                            else
                                                            {
                                                                try
                                                                {
                                                                    // Other servers resolve the whole value with
                                                                    // GetTaxonomyFieldValueMulti.
                                                                    string val = GetTaxonomyFieldValueMulti(list.Id, mapping.listColumn, ValueColumn, xmlDetails);
                                                                    existingitem[mapping.listColumn] = val;
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ErrorLog objError = new ErrorLog();
                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                    objError.WriteToLog("ListItemCreation", "TaxMultiupdate_V15()", ex.Message);
                                                                }
                                                            }
                                                        }
                                                        else
                                                        {
                                                            try
                                                            {
                                                                // Empty values leave the existing column as it was.
                                                                if (ValueColumn != "")
                                                                {
                                                                    IEnumerable<Microsoft.SharePoint.Client.Field> filteredFields = fields.Cast<Microsoft.SharePoint.Client.Field>().Where(f => f.InternalName == mapping.listColumn);
                                                                    if (filteredFields.ToList().Count > 0)
                                                                    {
                                                                        object objValue = ConvertValueToFieldType(ctx, list, filteredFields.ToList()[0], ValueColumn, existingitem, xmlDetails);
                                                                        dictVals.Add(mapping.listColumn, objValue);
                                                                    }
                                                                }
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                ErrorLog objError = new ErrorLog();
                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                objError.WriteToLog("ListItemCreation", "ItemUpdateLast()", ex.Message);
                                                            }
                                                        }
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        ErrorLog objError = new ErrorLog();
                                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                        objError.WriteToLog("ListItemCreation", "ListItemCreation()", ex.Message);
                                                    }
                                                }
                                                // Applied one at a time so one rejected value does
                                                // not block the save.
                                                foreach (KeyValuePair<string, Object> updatekeys in dictVals)
                                                {
                                                    try
                                                    {
                                                        existingitem[updatekeys.Key] = updatekeys.Value;
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        ErrorLog objError = new ErrorLog();
                                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                        objError.WriteToLog("ListItemCreation", "ListItemCreation()updatekeys_" + updatekeys.Key + "_" + updatekeys.Value, ex.Message);
                                                    }
                                                }
                                                // Save and Id load in one request; failures skip
                                                // ModifiedRecords.
                                                existingitem.Update();
                                                ctx.Load(existingitem, existingitemId => existingitemId.Id);
                                                ctx.ExecuteQuery();
                                                ModifiedRecords++;
                                            }
                                            catch (Exception ex)
                                            {
                                                ErrorLog objError = new ErrorLog();
                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                objError.WriteToLog("ListItemCreation", "ListItemCreation()", ex.Message);
                                            }
                                        }
                                    }
                                    // Advances to the next page of matches.
                                    camlQuery.ListItemCollectionPosition = camlQueryListItems.ListItemCollectionPosition;
                                }
                                while (camlQuery.ListItemCollectionPosition != null);
                                // Library tasks count the row as skipped.
                                if (itemCreate == true && xmlDetails.TaskType.ToLower() == "dbtosplibrary")
                                {
                                    SkippedRecords++;
                                }
                                // Other task types create a new item for this row.
                                if (itemCreate == true && xmlDetails.TaskType.ToLower() != "dbtosplibrary")
                                {
                                    ListItemCreationInformation itemCreateInfo = new ListItemCreationInformation();
                                    ListItem oListItem = list.AddItem(itemCreateInfo);
                                    // Same to-be-added rule as the other branches.
                                    if (xmlDetails.OverWriteConditions.ToLower().Contains("add") || xmlDetails.OverWriteConditions.ToLower().Contains("skip") || xmlDetails.OverWriteConditions.ToLower().Contains("update") || itemDeleted == false)
                                    {
                                        RecordsTobeAdded++;
                                    }
                                    foreach (ColumnMapping mapping in maplist)
                                    {
                                        try
                                        {
                                            // Read from the current ODBC row for the new item.
                                            ValueColumn = readodbcData[mapping.dbColumn].ToString();
                                            if (mapping.fldType == "TaxonomyFieldType")
                                            {
                                                try
                                                {
                                                    // 14.0 servers resolve single managed metadata
                                                    // through the ASMX service.
                                                    if (ctx.ServerVersion.ToString().StartsWith("14.0"))
                                                    {
                                                        try
                                                        {
                                                            TaxonomyWebClient.Taxonomywebservice taxClient = new TaxonomyWebClient.Taxonomywebservice();
                                                            taxClient.Url = ctx.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                            ProfileManager prof = new ProfileManager();
                                                            NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                                                            if (nc.UserName.Contains("\\"))
                                                            {
                                                                string[] domainuser = nc.UserName.Split('\\');
                                                                taxClient.Credentials = new System.Net.NetworkCredential(domainuser[1], nc.Password, domainuser[0]);
                                                            }
                                                            else
                                                            {
                                                                taxClient.Credentials = new System.Net.NetworkCredential(nc.UserName, nc.Password);
                                                            }
                                                            string fldxml14 = fields.Find(f => f.InternalName == mapping.listColumn).SchemaXml;
                                                            string guidSSPID14 = string.Empty;
                                                            string guidtermsetID14 = string.Empty;
                                                            string guidtext14 = string.Empty;
                                                            XElement propertiesXml14 = XElement.Parse(fldxml14);
                                                            foreach (var propertiesXelement14 in propertiesXml14.Descendants("Property"))
                                                            {
                                                                try
                                                                {
                                                                    XElement parameter14 = propertiesXelement14.Element("Name");
                                                                    XElement parametervalue14 = propertiesXelement14.Element("Value");
                                                                    if (parameter14 != null && parametervalue14 != null)
                                                                    {
                                                                        switch (parameter14.Value)
                                                                        {
                                                                            case "SspId":
                                                                                guidSSPID14 = parametervalue14.Value;
                                                                                break;
                                                                            case "TermSetId":
                                                                                guidtermsetID14 = parametervalue14.Value;
                                                                                break;
                                                                            case "TextField":
                                                                                guidtext14 = parametervalue14.Value;
                                                                                break;
                                                                            default:
                                                                                break;
                                                                        }
                                                                    }
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ErrorLog objError = new ErrorLog();
                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                    objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                                }
                                                            }
                                                            string returnsubtree14 = GetTermSetsForGroup(taxClient, guidSSPID14, guidtermsetID14);
                                                            XElement outty14 = XElement.Parse(returnsubtree14);
                                                            string returnval14 = FindTermGuid(outty14, ValueColumn);
                                                            // Written as "label|guid" on the new item.
                                                            oListItem[mapping.listColumn] = ValueColumn + "|" + returnval14;
                                                        }
                                                        catch (Exception ex)
                                                        {
                                                            ErrorLog objError = new ErrorLog();
                                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                            objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                        }
                                                    }
                                                    else
                                                    {
                                                        // Other servers use GetTaxonomyFieldValueSingle.
                                                        string val = GetTaxonomyFieldValueSingle(list.Id, mapping.listColumn, ValueColumn, xmlDetails);
                                                        oListItem[mapping.listColumn] = val;
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    ErrorLog objError = new ErrorLog();
                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                    objError.WriteToLog("ListItemCreation_TaxUpdate", "ItemCreate=True()", ex.Message);
                                                }
                                            }
                                            else if (mapping.fldType == "TaxonomyFieldTypeMulti")
                                            {
                                                try
                                                {
                                                    // Multi-value terms for a new item from ODBC data.
                                                    if (ctx.ServerVersion.ToString().StartsWith("14.0"))
                                                    {
                                                        TaxonomyWebClient.Taxonomywebservice taxClient = new TaxonomyWebClient.Taxonomywebservice();
                                                        taxClient.Url = ctx.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                        ProfileManager prof = new ProfileManager();
                                                        NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(xmlDetails.DestWndUserName);
                                                        if (nc.UserName.Contains("\\"))
                                                        {
                                                            string[] domainuser = nc.UserName.Split('\\');
                                                            taxClient.Credentials = new System.Net.NetworkCredential(domainuser[1], nc.Password, domainuser[0]);
                                                        }
                                                        else
                                                        {
                                                            taxClient.Credentials = new System.Net.NetworkCredential(nc.UserName, nc.Password);
                                                        }
                                                        // Split on ";" and resolved label by label.
                                                        string[] strValue = ValueColumn.Split(';');
                                                        string finalStr = string.Empty;
                                                        List<string> strList = new List<string>();
                                                        foreach (string stastr in strValue)
                                                        {
                                                            try
                                                            {
                                                                string fldxml = fields.Find(f => f.InternalName == mapping.listColumn).SchemaXml;
                                                                string guidSSPID = string.Empty;
                                                                string guidtermsetID = string.Empty;
                                                                string guidtext = string.Empty;
                                                                XElement propertiesXml = XElement.Parse(fldxml);
                                                                foreach (var propertiesXelement in propertiesXml.Descendants("Property"))
                                                                {
                                                                    try
                                                                    {
                                                                        XElement parameter = propertiesXelement.Element("Name");
                                                                        XElement parametervalue = propertiesXelement.Element("Value");
                                                                        if (parameter != null && parametervalue != null)
                                                                        {
                                                                            switch (parameter.Value)
                                                                            {
                                                                                case "SspId":
                                                                                    guidSSPID = parametervalue.Value;
                                                                                    break;
                                                                                case "TermSetId":
                                                                                    guidtermsetID = parametervalue.Value;
                                                                                    break;
                                                                                case "TextField":
                                                                                    guidtext = parametervalue.Value;
                                                                                    break;
                                                                                default:
                                                                                    break;
                                                                            }
                                                                        }
                                                                    }
                                                                    catch (Exception ex)
                                                                    {
                                                                        ErrorLog objError = new ErrorLog();
                                                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                        objError.WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                                    }
                                                                }
                                                                string returnsubtree = GetTermSetsForGroup(taxClient, guidSSPID, guidtermsetID);
                                                                XElement outty = XElement.Parse(returnsubtree);
                                                                string returnval = FindTermGuid(outty, stastr);
                                                                strList.Add(stastr + "|" + returnval + ";");
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                ErrorLog objError = new ErrorLog();
                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                objError.WriteToLog("TempTaskRunner", "RunScheduledOperation", ex.Message);
                                                            }
                                                        }
                                                        // Joined in reverse order with the trailing ";"
                                                        // removed.
                                                        if (strList.Count != 0)
                                                        {
                                                            foreach (string strelement in strList)
                                                            {
                                                                try
                                                                {
                                                                    finalStr = strelement + finalStr;
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ErrorLog objError = new ErrorLog();
                                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                    objError.WriteToLog("TempTaskRunner", "RunScheduledOperation", ex.Message);
                                                                }
                                                            }
                                                            try
                                                            {
                                                                oListItem[mapping.listColumn] = finalStr.TrimEnd(';');
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                ErrorLog objError = new ErrorLog();
                                                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                                objError.WriteToLog("TempTaskRunner", "RunScheduledOperation()", ex.Message);
                                                            }
                                                        }

                                                    }
                                                    else
                                                    {
                                                        try
                                                        {
                                                            // Other servers use GetTaxonomyFieldValueMulti.
                                                            string val = GetTaxonomyFieldValueMulti(list.Id, mapping.listColumn, ValueColumn, xmlDetails);
                                                            oListItem[mapping.listColumn] = val;
                                                        }
                                                        catch (Exception ex)
                                                        {
                                                            ErrorLog objError = new ErrorLog();
                                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                            objError.WriteToLog("TempTaskRunner", "RunScheduledOperation()", ex.Message);
                                                        }
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    ErrorLog objError = new ErrorLog();
                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                    objError.WriteToLog("ListItemCreation_TaxMultiUpdate", "ItemCreate=True()", ex.Message);
                                                }
                                            }
                                            else
                                            {
                                                try
                                                {
                                                    // Empty values are not queued for the new item.
                                                    if (ValueColumn != "")
                                                    {
                                                        IEnumerable<Microsoft.SharePoint.Client.Field> filteredFields = fields.Cast<Microsoft.SharePoint.Client.Field>().Where(f => f.InternalName == mapping.listColumn);
                                                        if (filteredFields.ToList().Count > 0)
                                                        {
                                                            object objValue = ConvertValueToFieldType(ctx, list, filteredFields.ToList()[0], ValueColumn, oListItem, xmlDetails);
                                                            dictVals.Add(mapping.listColumn, objValue);
                                                        }
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    ErrorLog objError = new ErrorLog();
                                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                                    objError.WriteToLog("TempTaskRunner", "RunScheduledOperation()", ex.Message);
                                                }
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            ErrorLog objError = new ErrorLog();
                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                            objError.WriteToLog("ListItemCreation_Last", "ItemCreate=True()", ex.Message);
                                        }
                                    }
                                    // Queued values are applied to the new item.
                                    foreach (KeyValuePair<string, Object> updatekeys in dictVals)
                                    {
                                        try
                                        {
                                            oListItem[updatekeys.Key] = updatekeys.Value;
                                        }
                                        catch (Exception ex)
                                        {
                                            ErrorLog objError = new ErrorLog();
                                            objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                            objError.WriteToLog("ListItemCreation", "ListItemCreation()updatekeys_" + updatekeys.Key + "_" + updatekeys.Value, ex.Message);
                                        }
                                    }
                                    // The item is created on the server here.
                                    oListItem.Update();
                                    ctx.Load(oListItem, existingitemId => existingitemId.Id);
                                    ctx.ExecuteQuery();
                                    // Overwritten or added, by the shared rules.
                                    if (xmlDetails.OverWriteConditions.ToLower().Contains("overwrite"))
                                    {
                                        if (itemDeleted == true)
                                        {
                                            OverWrittenRecords++;
                                        }
                                        else
                                        {
                                            AddedRecords++;
                                        }
                                    }
                                    else if ((xmlDetails.OverWriteConditions.ToLower().Contains("add") || xmlDetails.OverWriteConditions.ToLower().Contains("skip") || xmlDetails.OverWriteConditions.ToLower().Contains("update")) && itemCreate == true)
                                    {
                                        AddedRecords++;
                                    }
                                }
                                // Incremented before the progress check, as in the other reader
                                // branches.
                                rowIndex++;
                                if (rowIndex != 0)
                                {
                                    // With olItems = 10, after the ninth row 9*100/9 = 100.
                                    int percentage = rowIndex * 100 / (olItems - 1);
                                    if (percentage > 100)
                                    {
                                        percentage = 100;
                                    }
                                    bgWorker.ReportProgress(percentage);
                                }
                            }
                            catch (Exception ex)
                            {
                                // A failure within the row is logged and the next row is read.
                                ErrorLog objError = new ErrorLog();
                                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                objError.WriteToLog("TempTaskRunner", "EachRowIndex()", ex.Message);
                            }
                        }
                    }
                    // Written whenever the loops finish, even if individual rows or columns failed
                    // and were only logged.
                    ErrorLog objErrlog = new ErrorLog();
                    objErrlog.ErrorLogPath = logFolder + "\\ErrorLog";
                    objErrlog.WriteToLog("ListItemCreation", "ItemCreation()", "List items created / modified, Schedule task completed");
                    #region AutoSync
                    try
                    {
                        // AutoSync removes list items that no row of this run matched. It depends
                        // on the queries list filled by the row loops, so it only makes sense
                        // after them.
                        if (readerSetting.AutoSync == true && !bgWorker.CancellationPending)
                        {
                            // Deletion counters are zeroed here so they cover this sync only.
                            RecordstobeDeleted = 0;
                            DeletedRecords = 0;
                            // Marquee style is used because the number of items to delete is not
                            // known in advance.
                            if (progMain.InvokeRequired)
                            {
                                progMain.Invoke((MethodInvoker)delegate
                                {
                                    progMain.Style = ProgressBarStyle.Marquee;
                                });
                                progMain.Invoke((MethodInvoker)delegate
                                {
                                    progMain.MarqueeAnimationSpeed = 30;
                                });
                                lblStatus.Invoke((MethodInvoker)delegate
                                {
                                    lblStatus.Text = "Synchronizing...";
                                });
                            }
                            else
                            {
                                progMain.Style = ProgressBarStyle.Marquee;
                                progMain.MarqueeAnimationSpeed = 30;
                                lblStatus.Text = "Synchronizing...";
                            }
                            // lItemIds collects the IDs of every item any saved row query still
                            // returns; these items are kept.
                            List<int> lItemIds = new List<int>();
                            // Each saved query runs once. A query that fails is logged, and the
                            // items it would have matched are not protected from deletion.
                            foreach (string query in queries)
                            {
                                try
                                {
                                    CamlQuery camlQuery = new CamlQuery();
                                    camlQuery.ViewXml = query;
                                    ListItemCollection existingitemCollection = list.GetItems(camlQuery);
                                    ctx.Load(existingitemCollection);
                                    ctx.ExecuteQuery();
                                    foreach (ListItem existingitem in existingitemCollection)
                                    {
                                        lItemIds.Add(existingitem.Id);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog objError = new ErrorLog();
                                    objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                    objError.WriteToLog("TempTaskRuner", "AutoSync_List_Queries", ex.Message);
                                }
                            }
                            CamlQuery recyclequery = new CamlQuery();
                            // Scope='Recursive' includes items inside folders, and RowLimit 1000
                            // makes the server return the list in pages of up to 1000 with a
                            // continuation position.
                            recyclequery.ViewXml = @"<View Scope='Recursive'><RowLimit>1000</RowLimit></View>";
                            List<int> lListItems = new List<int>();
                            // Pages through the whole list until no continuation position is
                            // returned.
                            do
                            {
                                ListItemCollection existingitemCollec = list.GetItems(recyclequery);
                                ctx.Load(existingitemCollec);
                                ctx.ExecuteQuery();
                                foreach (ListItem existitem in existingitemCollec)
                                {
                                    try
                                    {
                                        // Each item is loaded again to read its Id, DisplayName
                                        // and FileSystemObjectType, costing one round trip per
                                        // list item.
                                        ctx.Load(existitem, existingitemId => existingitemId.Id, existingitemId => existingitemId.DisplayName, existingItemId => existingItemId.FileSystemObjectType);
                                        ctx.ExecuteQuery();
                                        // Folders are never deleted, even when no query matched
                                        // them.
                                        if (existitem.FileSystemObjectType != FileSystemObjectType.Folder)
                                        {
                                            // An item no saved query returned is queued for
                                            // deletion and counted in RecordstobeDeleted.
                                            if (!(lItemIds.Contains(existitem.Id)))
                                            {
                                                lListItems.Add(existitem.Id);
                                                RecordstobeDeleted++;
                                            }
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog objError = new ErrorLog();
                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                        objError.WriteToLog("TempTaskRuner", "AutoSync_List_Recycle", ex.Message);
                                    }
                                }
                                // The position is saved before deleting, so the next page request
                                // continues from where this page ended.
                                recyclequery.ListItemCollectionPosition = existingitemCollec.ListItemCollectionPosition;
                                // IDs queued so far are deleted one request at a time. A failed
                                // delete is logged and DeletedRecords does not rise for it.
                                foreach (int itemid in lListItems)
                                {
                                    try
                                    {
                                        ListItem itemdel = list.GetItemById(itemid);
                                        itemdel.DeleteObject();
                                        ctx.ExecuteQuery();
                                        DeletedRecords++;
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog objError = new ErrorLog();
                                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                                        objError.WriteToLog("TempTaskRuner", "AutoSync_List_Recycle", ex.Message);
                                    }
                                }
                            }
                            while (recyclequery.ListItemCollectionPosition != null);
                        }
                    }
                    catch (Exception ex)
                    {
                        // A failure outside the per-item handlers ends the sync; the publish and
                        // export phases still run.
                        ErrorLog objError = new ErrorLog();
                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                        objError.WriteToLog("TempTaskRuner", "AutoSync_OtherSrc_Queries", ex.Message);
                    }
                    #endregion
                }

                #region Publish          
                // Publishing runs when the publish switch is "true" in any casing, whether or not
                // the list phase ran.
                if (readerSetting.RdbPublish.ToLower() == "true")
                {
                    try
                    {
                        // When no list was written, the transfer counters are zeroed so the run
                        // reports no list activity.
                        if (readerSetting.RdbDestination.ToLower() == "false")
                        {
                            totalRecords = 0;
                            SkippedRecords = 0;
                            RecordstobeOverwritten = 0;
                            RecordstobeModified = 0;
                            ModifiedRecords = 0;
                            RecordsTobeAdded = 0;
                            AddedRecords = 0;
                            OverWrittenRecords = 0;
                        }
                        // Marquee style again, since publishing gives no progress of its own.
                        if (progMain.InvokeRequired)
                        {
                            progMain.Invoke((MethodInvoker)delegate
                            {
                                progMain.Style = ProgressBarStyle.Marquee;
                            });
                            progMain.Invoke((MethodInvoker)delegate
                            {
                                progMain.MarqueeAnimationSpeed = 30;
                            });
                            lblStatus.Invoke((MethodInvoker)delegate
                            {
                                lblStatus.Text = "Publishing...";
                            });
                        }
                        else
                        {
                            progMain.Style = ProgressBarStyle.Marquee;
                            progMain.MarqueeAnimationSpeed = 30;
                            lblStatus.Text = "Publishing...";
                        }
                        // PublishAuthType is parsed as an integer; a non-numeric value throws, and
                        // the catch below skips the publish.
                        PublishAuthTypes pubAuth = new PublishAuthTypes();
                        pubAuth.AuthType = int.Parse(readerSetting.PublishAuthType);
                        ProfileManager prof = new ProfileManager();
                        NetworkCredential nc = (System.Net.NetworkCredential)prof.GetNetworkCredential(readerSetting.PublishUserName);
                        PublishFile publ = new PublishFile();
                        pubAuth.UserName = nc.UserName;
                        pubAuth.PassWord = nc.Password;
                        pubAuth.PublishWndCredType = readerSetting.PublishWndCredType;
                        // With stored Windows credentials, the password is replaced by the text
                        // "StoredCredentials" before being handed to PublishFile.
                        if (pubAuth.PublishWndCredType == "Default")
                        {
                            pubAuth.PassWord = "StoredCredentials";
                        }
                        // These settings come from readerSetting, not xmlDetails. Every provider
                        // except 4 publishes from the source query through the connection string
                        // built earlier.
                        if (readerSetting.DataSourceProvider != 4)
                        {
                            publ.publish(readerSetting.DataSource, connectionString, readerSetting.SelectStatement, readerSetting.DataSourceProvider, GetPublishFormat(readerSetting.PublishFileFormat), readerSetting.PublishUrl, readerSetting.PublishListName, readerSetting.PublishFileName, readerSetting.PublishOverwriteConditions, pubAuth, false, readerSetting.ExportPath, bool.Parse(readerSetting.RdbPublish));
                        }
                        else
                        {
                            // Provider 4 (a SharePoint list source) publishes through listPublish, using the source
                            // SharePoint list settings and srcCollection instead of a database
                            // query.
                            publ.listPublish(readerSetting.SrcSPUrl, readerSetting.SrcSpAuthType, readerSetting.SrcList, readerSetting.SrcWndUserName, readerSetting.SrcWndCredType, GetPublishFormat(readerSetting.PublishFileFormat), readerSetting.PublishUrl, readerSetting.PublishListName, readerSetting.PublishFileName, readerSetting.PublishOverwriteConditions, pubAuth, srcCollection, false, readerSetting.ExportPath, bool.Parse(readerSetting.RdbPublish));
                        }
                        // The completion entry is written only after a publish call returns
                        // without throwing.
                        ErrorLog objErrlog = new ErrorLog();
                        objErrlog.ErrorLogPath = logFolder + "\\ErrorLog";
                        objErrlog.WriteToLog("ListItemCreation", "ItemCreation()", "List items created / modified, Schedule task completed");
                    }
                    catch (Exception ex)
                    {
                        ErrorLog objError = new ErrorLog();
                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                        objError.WriteToLog("TempTaskRunner", "RunScheduledOperation_Publish", ex.Message);
                    }
                }
                #endregion
                #region Export
                // Export runs independently of publishing and writes the source to the file at
                // ExportPath.
                if (readerSetting.ExportChecked == true)
                {
                    try
                    {
                        // Counters are zeroed when no list was written, as in the publish phase.
                        if (readerSetting.RdbDestination.ToLower() == "false")
                        {
                            totalRecords = 0;
                            SkippedRecords = 0;
                            RecordstobeOverwritten = 0;
                            RecordstobeModified = 0;
                            ModifiedRecords = 0;
                            RecordsTobeAdded = 0;
                            AddedRecords = 0;
                            OverWrittenRecords = 0;
                        }
                        if (progMain.InvokeRequired)
                        {
                            progMain.Invoke((MethodInvoker)delegate
                            {
                                progMain.Style = ProgressBarStyle.Marquee;
                            });
                            progMain.Invoke((MethodInvoker)delegate
                            {
                                progMain.MarqueeAnimationSpeed = 30;
                            });
                            lblStatus.Invoke((MethodInvoker)delegate
                            {
                                lblStatus.Text = "Exporting...";
                            });
                        }
                        else
                        {
                            progMain.Style = ProgressBarStyle.Marquee;
                            progMain.MarqueeAnimationSpeed = 30;
                            lblStatus.Text = "Exporting...";
                        }
                        // The format is taken from the extension of ExportPath, no publish
                        // credentials are passed, and the export flag is set while the publish
                        // flag is false.
                        PublishFile publ = new PublishFile();
                        if (readerSetting.DataSourceProvider != 4)
                        {
                            publ.publish(readerSetting.DataSource, connectionString, readerSetting.SelectStatement, readerSetting.DataSourceProvider, GetPublishFormat(Path.GetExtension(readerSetting.ExportPath)), readerSetting.PublishUrl, readerSetting.PublishListName, readerSetting.PublishFileName, readerSetting.PublishOverwriteConditions, null, readerSetting.ExportChecked, readerSetting.ExportPath, false);
                        }
                        else
                        {
                            // Provider 4 exports through listPublish from the source SharePoint
                            // list, as in the publish phase.
                            publ.listPublish(readerSetting.SrcSPUrl, readerSetting.SrcSpAuthType, readerSetting.SrcList, readerSetting.SrcWndUserName, readerSetting.SrcWndCredType, GetPublishFormat(Path.GetExtension(readerSetting.ExportPath)), readerSetting.PublishUrl, readerSetting.PublishListName, readerSetting.PublishFileName, readerSetting.PublishOverwriteConditions, null, srcCollection, readerSetting.ExportChecked, readerSetting.ExportPath, false);
                        }
                        ErrorLog objErrlog = new ErrorLog();
                        objErrlog.ErrorLogPath = logFolder + "\\ErrorLog";
                        objErrlog.WriteToLog("ListItemCreation", "ItemCreation()", "List items created / modified, Schedule task completed");
                    }
                    catch (Exception ex)
                    {
                        // An export failure is logged under the publish tag.
                        ErrorLog objError = new ErrorLog();
                        objError.ErrorLogPath = logFolder + "\\ErrorLog";
                        objError.WriteToLog("TempTaskRunner", "RunScheduledOperation_Publish", ex.Message);
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                // Anything not caught by a phase's own handler ends the run here, skipping every
                // later phase.
                ErrorLog objError = new ErrorLog();
                objError.ErrorLogPath = logFolder + "\\ErrorLog";
                objError.WriteToLog("ListItemCreation", "ItemCreation()", ex.Message);
            }

            // Both timers are stopped outside the try, so they stop whether the run finished,
            // failed early or ended in the outer catch.
            elapsedTimer.Stop();
            activeTimer.Stop();
        }
        #endregion
    }
}
