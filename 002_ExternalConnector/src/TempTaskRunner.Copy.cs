/*
 * The parts of the runner the other pieces call and nothing else holds: the DB-to-list run (the
 * import of DataSourceToList), the columns a new list or library gets from the mapping, the lookup and managed
 * metadata values of a row, the copy of one Exchange folder's items into a list (item conditions,
 * mapped metadata, attachments, target folder), the same for one folder of a PST file, and the
 * summary of a run.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Security;
using System.Windows.Forms;
using ExchangeMailExtractor;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Ews = Microsoft.Exchange.WebServices.Data;
using Outlook = Microsoft.Office.Interop.Outlook;

namespace ExternalConnector
{
    public partial class TempTaskRunner
    {
        /// <summary>DB or file rows into a SharePoint list: the list import of RunScheduledLibraryOperation, which adds the rows it finds no item for.</summary>
        public void RunScheduledOperation(List<ColumnMapping> mappingDetails, GetXmlDetails xmlDetails)
        {
            RunScheduledLibraryOperation(mappingDetails, xmlDetails);
        }

        /// <summary>The provider number of an ODBC source: 5 in a DB-to-list task (frmSPDetails, where 4 is a SharePoint list), 4 in the other tasks.</summary>
        private static int OdbcProvider(GetXmlDetails xmlDetails)
        {
            return xmlDetails.TaskType.ToLower() == "dbtosp" ? 5 : 4;
        }

        /// <summary>Adds to the list the mapped columns it does not have, each "Name (Type)" as a field of that SharePoint type.</summary>
        private void CreateColumns(ClientContext ctx, string listTitle, List<ColumnMapping> mappings)
        {
            try
            {
                List list = ctx.Web.Lists.GetByTitle(listTitle);
                ctx.Load(list.Fields);
                ctx.ExecuteQuery();
                foreach (ColumnMapping mapping in mappings)
                {
                    try
                    {
                        string title = mapping.listColumn.Split('(')[0].Trim();
                        string type = mapping.fldType == null ? "Text" : mapping.fldType.TrimEnd(')').Trim();
                        if (list.Fields.Any(f => f.Title == title || f.InternalName == title))
                        {
                            continue;
                        }
                        string schema = string.Format("<Field Type='{0}' DisplayName='{1}' Name='{2}' />", SecurityElement.Escape(type), SecurityElement.Escape(title), SecurityElement.Escape(title.Replace(" ", "_x0020_")));
                        list.Fields.AddFieldAsXml(schema, true, AddFieldOptions.AddFieldInternalNameHint);
                        ctx.ExecuteQuery();
                    }
                    catch (Exception ex)
                    {
                        ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                        ErrorLogger.GetInstance().WriteToLog("TempTaskRunner", "CreateColumns", ex.Message + " Column: " + mapping.listColumn);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorLogger.GetInstance().WriteToLog("TempTaskRunner", "CreateColumns", ex.Message);
            }
        }

        /// <summary>The lookup value for a source value: the item of the lookup list whose lookup column holds it (null when none does).</summary>
        private object GetLookupValue(Field field, Guid listId, ClientContext context, string fieldInternalName, string value)
        {
            try
            {
                Lookup_Info lookup = lookupFields.LastOrDefault(l => l.FldInternalName == fieldInternalName);
                if (lookup == null)
                {
                    return null;
                }
                CamlQuery query = new CamlQuery();
                query.ViewXml = string.Format("<View Scope='Recursive'><Query><Where><Eq><FieldRef Name='{0}'/><Value Type='Text'>{1}</Value></Eq></Where></Query><RowLimit>1</RowLimit></View>",
                    lookup.LookUpField.InternalName, SecurityElement.Escape(value));
                ListItemCollection items = lookup.LookUpList.GetItems(query);
                context.Load(items);
                context.ExecuteQuery();
                if (items.Count > 0)
                {
                    FieldLookupValue lookupValue = new FieldLookupValue();
                    lookupValue.LookupId = items.First().Id;
                    return lookupValue;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorLogger.GetInstance().WriteToLog("TempTaskRunner", "GetLookupValue", ex.Message + " Field: " + fieldInternalName);
            }
            return null;
        }

        /// <summary>A managed metadata value "Label|TermGuid" for a term label, looked up in the field's term set (SharePoint 2013 and later).</summary>
        private string GetTaxonomyFieldValueSingle(Guid listId, string fieldInternalName, string value, GetXmlDetails xmlDetails)
        {
            List<string> values = GetTaxonomyTerms(listId, fieldInternalName, new string[] { value }, xmlDetails);
            return values.Count > 0 ? values[0] : string.Empty;
        }

        /// <summary>The "Label|TermGuid" values, joined by ";", for labels separated by ";".</summary>
        private string GetTaxonomyFieldValueMulti(Guid listId, string fieldInternalName, string value, GetXmlDetails xmlDetails)
        {
            return string.Join(";", GetTaxonomyTerms(listId, fieldInternalName, value.Split(';'), xmlDetails));
        }

        private List<string> GetTaxonomyTerms(Guid listId, string fieldInternalName, string[] labels, GetXmlDetails xmlDetails)
        {
            List<string> values = new List<string>();
            try
            {
                ClientContext ctx = GetDestinationContext(xmlDetails);
                TaxonomyField field = ctx.CastTo<TaxonomyField>(ctx.Web.Lists.GetById(listId).Fields.GetByInternalNameOrTitle(fieldInternalName));
                ctx.Load(field);
                ctx.ExecuteQuery();
                TermSet termSet = TaxonomySession.GetTaxonomySession(ctx).TermStores.GetById(field.SspId).GetTermSet(field.TermSetId);
                foreach (string label in labels)
                {
                    try
                    {
                        if (label.Trim() == string.Empty)
                        {
                            continue;
                        }
                        Term term = termSet.Terms.GetByName(label.Trim());
                        ctx.Load(term);
                        ctx.ExecuteQuery();
                        values.Add(term.Name + "|" + term.Id.ToString());
                    }
                    catch (Exception ex)
                    {
                        ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                        ErrorLogger.GetInstance().WriteToLog("TempTaskRunner", "GetTaxonomyFieldValue", ex.Message + " Term: " + label);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorLogger.GetInstance().WriteToLog("TempTaskRunner", "GetTaxonomyFieldValue", ex.Message + " Field: " + fieldInternalName);
            }
            return values;
        }

        /// <summary>A context on the destination site, signed in as the task says (as RunScheduledLibraryOperation does).</summary>
        private ClientContext GetDestinationContext(GetXmlDetails xmlDetails)
        {
            ClientContext ctx = new ClientContext(xmlDetails.DestinationUrl);
            string authType = xmlDetails.DestSPAuthenticationType.ToLower();
            if (authType == "federatedauthentication")
            {
                ctx.ExecutingWebRequest += Context_ExecutingWebRequest;
            }
            else if (authType == "formsauthentication")
            {
                NetworkCredential nc = (NetworkCredential)new ProfileManager().GetNetworkCredential(xmlDetails.DestWndUserName);
                ctx.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                ctx.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(nc.UserName, nc.Password);
            }
            else if (authType == "cloudauthentication")
            {
                NetworkCredential nc = (NetworkCredential)new ProfileManager().GetNetworkCredential(xmlDetails.DestWndUserName);
                SecureString password = new SecureString();
                foreach (char c in nc.Password) password.AppendChar(c);
                ctx.Credentials = new SharePointOnlineCredentials(nc.UserName, password);
            }
            else if (authType == "windowsauthentication")
            {
                if (xmlDetails.WndCredType.ToLower() == "default")
                {
                    ctx.Credentials = CredentialCache.DefaultCredentials;
                }
                else
                {
                    NetworkCredential nc = (NetworkCredential)new ProfileManager().GetNetworkCredential(xmlDetails.DestWndUserName);
                    ctx.Credentials = nc;
                    ctx.ExecutingWebRequest += Context_AcceptFormsAuth;
                }
            }
            return ctx;
        }

        #region Exchange folder to list
        /// <summary>
        /// Copies the items of one Exchange folder into a list: the items the task's item conditions
        /// select (joined by the task's and/or; an excluding condition removes what it matches), each
        /// matched to the list's items on the reference columns and skipped, overwritten, updated or
        /// added as the task says, its mapped properties converted to the list columns' types, its
        /// file attachments attached when the task moves attachments, and placed in a folder tree
        /// mirroring the mailbox's under the target folder when the task targets a folder.
        /// </summary>
        private void RunExchangetoSPOnFolders(Ews.Folder folder, GetXmlDetails xmlDetails, ExchangeMail mail, string destList, string folderType, string mailbox)
        {
            try
            {
                FoldersProcessed++;
                List<ColumnMapping> mappings = columnMap;
                if (xmlDetails.MultipleList)
                {
                    ColumnMappingDetails details = mappingDetail.FirstOrDefault(m => m.lstName == destList && (m.fldName == folderType || m.fldName.Split('|')[0].Trim() == folderType));
                    mappings = details == null ? new List<ColumnMapping>() : details.mappingDetails;
                }

                ClientContext ctx = GetDestinationContext(xmlDetails);
                List list = ctx.Web.Lists.GetByTitle(destList);
                ctx.Load(list);
                ctx.Load(list.Fields);
                ctx.ExecuteQuery();

                // The list column, its field and the Exchange property of each mapping.
                List<ColumnMapping> maplist = new List<ColumnMapping>();
                Dictionary<string, Field> fields = new Dictionary<string, Field>();
                foreach (ColumnMapping mapping in mappings)
                {
                    try
                    {
                        Field field = list.Fields.GetByTitle(mapping.listColumn.Split('(')[0].Trim());
                        ctx.Load(field);
                        ctx.ExecuteQuery();
                        ColumnMapping resolved = new ColumnMapping();
                        resolved.listColumn = field.InternalName;
                        resolved.fldType = field.TypeAsString;
                        resolved.dbColumn = mapping.dbColumn.Split('(')[0].Trim();
                        resolved.refColumn = mapping.refColumn ?? "false";
                        maplist.Add(resolved);
                        fields[field.InternalName] = field;
                    }
                    catch (Exception ex)
                    {
                        ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                        ErrorLogger.GetInstance().WriteToLog("TempTaskRunner", "RunExchangetoSPOnFolders_mapping", ex.Message + " Column: " + mapping.listColumn);
                    }
                }

                string folderUrl = string.Empty;
                if (xmlDetails.TargetSpecificFolder)
                {
                    Ews.ExtendedPropertyDefinition folderPath = new Ews.ExtendedPropertyDefinition(0x66B5, Ews.MapiPropertyType.String);
                    Ews.PropertySet propSet = new Ews.PropertySet(Ews.BasePropertySet.FirstClassProperties);
                    propSet.Add(folderPath);
                    folder.Load(propSet);
                    object pathValue = null;
                    string relativePath = "\\" + folder.DisplayName;
                    if (folder.TryGetProperty(folderPath, out pathValue) && !string.IsNullOrEmpty((string)pathValue))
                    {
                        relativePath = System.Text.Encoding.Unicode.GetString(RemoveNullBytes(BitConverter.ToString(System.Text.Encoding.Unicode.GetBytes((string)pathValue)).Replace("FE-FF", "5C-00").Replace("-", "")));
                    }
                    folderUrl = CreateFolderUrl(ctx, list, relativePath, mailbox);
                }

                itemList = new List<Ews.Item>();
                Ews.SearchFilter.SearchFilterCollection conditions = GetItemConditions(xmlDetails);
                foreach (Ews.Item found in folder.FindItems(conditions, new Ews.ItemView(int.MaxValue)))
                {
                    itemList.Add(found);
                }
                totalRecords += itemList.Count;

                bool copyAttachments = (xmlDetails.MailItemSettings ?? string.Empty).ToLower().Contains("attachments");
                string overwrite = xmlDetails.OverWriteConditions ?? string.Empty;
                int current = 0;
                foreach (Ews.Item item in itemList)
                {
                    if (bgWorker.CancellationPending || taskCancelled)
                    {
                        break;
                    }
                    current++;
                    int shown = current;
                    lblStatus.Invoke(new MethodInvoker(() => lblStatus.Text = string.Format("Copying item {0} of {1} from '{2}'...", shown, itemList.Count, folder.DisplayName)));
                    try
                    {
                        item.Load();
                        Dictionary<string, object> values = new Dictionary<string, object>();
                        foreach (ColumnMapping mapping in maplist)
                        {
                            values[mapping.listColumn] = GetExchangeMetadata(item, mapping.dbColumn, Service);
                        }

                        // The items already in the list for this one, found on the reference columns.
                        List<ListItem> existing = new List<ListItem>();
                        List<CamlQueryElements> keys = new List<CamlQueryElements>();
                        CamlQueryGenerator generator = new CamlQueryGenerator();
                        foreach (ColumnMapping mapping in maplist.Where(m => m.refColumn.ToLower() == "true"))
                        {
                            keys.Add(generator.GetDynamicQuery(mapping, Convert.ToString(values[mapping.listColumn], CultureInfo.InvariantCulture)));
                        }
                        if (keys.Count > 0)
                        {
                            CamlQuery query = new CamlQuery();
                            query.ViewXml = generator.GenerateQuery(keys);
                            ListItemCollection matches = list.GetItems(query);
                            ctx.Load(matches);
                            ctx.ExecuteQuery();
                            existing.AddRange(matches);
                        }

                        if (existing.Count > 0 && overwrite.Contains("Skip"))
                        {
                            SkippedRecords++;
                            continue;
                        }
                        bool overwritten = false;
                        if (existing.Count > 0 && overwrite.Contains("Overwrite"))
                        {
                            RecordstobeOverwritten++;
                            foreach (ListItem old in existing)
                            {
                                old.DeleteObject();
                            }
                            ctx.ExecuteQuery();
                            overwritten = true;
                        }

                        ListItem target;
                        bool updating = existing.Count > 0 && overwrite.Contains("Update");
                        if (updating)
                        {
                            RecordstobeModified++;
                            target = existing[0];
                        }
                        else
                        {
                            RecordsTobeAdded++;
                            ListItemCreationInformation info = new ListItemCreationInformation();
                            if (folderUrl != string.Empty)
                            {
                                info.FolderUrl = folderUrl;
                            }
                            target = list.AddItem(info);
                        }
                        foreach (ColumnMapping mapping in maplist)
                        {
                            try
                            {
                                string text = Convert.ToString(values[mapping.listColumn], CultureInfo.InvariantCulture);
                                target[mapping.listColumn] = ConvertValueToFieldType(ctx, list, fields[mapping.listColumn], text, target, xmlDetails);
                            }
                            catch (Exception ex)
                            {
                                ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                                ErrorLogger.GetInstance().WriteToLog("TempTaskRunner", "RunExchangetoSPOnFolders_value", ex.Message + " Column: " + mapping.listColumn);
                            }
                        }
                        target.Update();
                        ctx.Load(target, t => t.Id);
                        ctx.ExecuteQuery();

                        if (copyAttachments && item.HasAttachments)
                        {
                            foreach (Ews.Attachment attachment in item.Attachments)
                            {
                                Ews.FileAttachment file = attachment as Ews.FileAttachment;
                                if (file == null)
                                {
                                    continue;
                                }
                                MemoryStream content = new MemoryStream();
                                file.Load(content);
                                content.Position = 0;
                                AttachmentCreationInformation attach = new AttachmentCreationInformation();
                                attach.FileName = file.Name;
                                attach.ContentStream = content;
                                target.AttachmentFiles.Add(attach);
                                ctx.ExecuteQuery();
                            }
                        }

                        if (updating)
                        {
                            ModifiedRecords++;
                        }
                        else if (overwritten)
                        {
                            OverWrittenRecords++;
                        }
                        else
                        {
                            AddedRecords++;
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                        ErrorLogger.GetInstance().WriteToLog("TempTaskRunner", "RunExchangetoSPOnFolders_item", ex.Message + " Mailbox: " + mailbox + " Folder: " + folder.DisplayName);
                    }
                    bgWorker.ReportProgress(current * 100 / itemList.Count);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorLogger.GetInstance().WriteToLog("TempTaskRunner", "RunExchangetoSPOnFolders", ex.Message + " Mailbox: " + mailbox + " Folder: " + folder.DisplayName);
            }
        }

        /// <summary>
        /// The task's item conditions as one search filter: the including conditions joined by the
        /// task's and/or (ItemFilterSettings), and each excluding condition as a Not.
        /// </summary>
        private Ews.SearchFilter.SearchFilterCollection GetItemConditions(GetXmlDetails xmlDetails)
        {
            Ews.SearchFilter.SearchFilterCollection included = new Ews.SearchFilter.SearchFilterCollection(GetOperatorType(xmlDetails.ItemFilterSettings ?? "and"));
            Ews.SearchFilter.SearchFilterCollection all = new Ews.SearchFilter.SearchFilterCollection(Ews.LogicalOperator.And);
            foreach (ExchangeItemMapping condition in exMailDetail)
            {
                try
                {
                    Ews.SearchFilter filter = GetItemCondition(condition);
                    if (filter == null)
                    {
                        ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                        ErrorLogger.GetInstance().WriteToLog("TempTaskRunner", "GetItemConditions", "Condition not used: " + condition.property + " " + condition.condition + " " + condition.value);
                    }
                    else if (condition.exclude)
                    {
                        all.Add(new Ews.SearchFilter.Not(filter));
                    }
                    else
                    {
                        included.Add(filter);
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                    ErrorLogger.GetInstance().WriteToLog("TempTaskRunner", "GetItemConditions", ex.Message + " Condition: " + condition.property);
                }
            }
            all.Add(included);
            return all;
        }

        /// <summary>One condition as the wizard's filters write it: text (Contains), size (a comparison or "x to y"), attachments, or a date condition (GetDateRange).</summary>
        private Ews.SearchFilter GetItemCondition(ExchangeItemMapping condition)
        {
            string property = condition.property.Trim().ToLower();
            string value = condition.value ?? string.Empty;
            switch (property)
            {
                case "subject":
                    return new Ews.SearchFilter.ContainsSubstring(Ews.ItemSchema.Subject, value);
                case "body":
                    return new Ews.SearchFilter.ContainsSubstring(new Ews.ExtendedPropertyDefinition(0x1000, Ews.MapiPropertyType.String), value);
                case "from":
                    return new Ews.SearchFilter.ContainsSubstring(new Ews.ExtendedPropertyDefinition(0x0C1A, Ews.MapiPropertyType.String), value);
                case "to":
                    return new Ews.SearchFilter.ContainsSubstring(Ews.ItemSchema.DisplayTo, value);
                case "hasattachments":
                    return new Ews.SearchFilter.IsEqualTo(Ews.ItemSchema.HasAttachments, value.ToLower().StartsWith("one") || value.ToLower() == "true");
                case "size":
                    return GetComparison(Ews.ItemSchema.Size, condition.condition, value, s => int.Parse(s.Trim(), CultureInfo.InvariantCulture));
                case "received":
                case "datetimereceived":
                    return GetComparison(Ews.ItemSchema.DateTimeReceived, condition.condition, GetDateRange(condition.condition, value), s => DateTime.Parse(s.Trim()));
                case "sent":
                case "datetimesent":
                    return GetComparison(Ews.ItemSchema.DateTimeSent, condition.condition, GetDateRange(condition.condition, value), s => DateTime.Parse(s.Trim()));
                default:
                    return null;
            }
        }

        /// <summary>A comparison on a size or date: "a to b" is a range; a single day is that whole day. 001's runner uses it too.</summary>
        public static Ews.SearchFilter GetComparison(Ews.PropertyDefinitionBase property, string condition, string value, Func<string, object> parse)
        {
            string op = (condition ?? string.Empty).Trim().ToLower();
            string[] range = value.Split(new string[] { " to " }, StringSplitOptions.None);
            object first = parse(range[0]);
            bool isDate = first is DateTime;
            if (range.Length == 2)
            {
                object last = parse(range[1]);
                return new Ews.SearchFilter.SearchFilterCollection(Ews.LogicalOperator.And,
                    new Ews.SearchFilter.IsGreaterThanOrEqualTo(property, first),
                    isDate ? (Ews.SearchFilter)new Ews.SearchFilter.IsLessThan(property, ((DateTime)last).Date.AddDays(1)) : new Ews.SearchFilter.IsLessThanOrEqualTo(property, last));
            }
            switch (op)
            {
                case "greater than":
                case ">":
                    return new Ews.SearchFilter.IsGreaterThan(property, isDate ? ((DateTime)first).Date.AddDays(1) : first);
                case "greater than or equal to":
                case ">=":
                case "on or after":
                    return new Ews.SearchFilter.IsGreaterThanOrEqualTo(property, isDate ? ((DateTime)first).Date : first);
                case "less than":
                case "<":
                    return new Ews.SearchFilter.IsLessThan(property, isDate ? ((DateTime)first).Date : first);
                case "less than or equal to":
                case "<=":
                case "on or before":
                    return isDate ? (Ews.SearchFilter)new Ews.SearchFilter.IsLessThan(property, ((DateTime)first).Date.AddDays(1)) : new Ews.SearchFilter.IsLessThanOrEqualTo(property, first);
                default:
                    if (isDate)
                    {
                        return new Ews.SearchFilter.SearchFilterCollection(Ews.LogicalOperator.And,
                            new Ews.SearchFilter.IsGreaterThanOrEqualTo(property, ((DateTime)first).Date),
                            new Ews.SearchFilter.IsLessThan(property, ((DateTime)first).Date.AddDays(1)));
                    }
                    return new Ews.SearchFilter.IsEqualTo(property, first);
            }
        }
        #endregion

        /// <summary>Copies the items of one PST folder into the list, their mapped properties read from Outlook.</summary>
        private void ProcessFolder(Outlook.MAPIFolder folder, GetXmlDetails xmlDetails, string destList, string pstName)
        {
            try
            {
                FoldersProcessed++;
                ClientContext ctx = GetDestinationContext(xmlDetails);
                List list = ctx.Web.Lists.GetByTitle(destList);
                ctx.Load(list);
                ctx.Load(list.Fields);
                ctx.ExecuteQuery();
                foreach (object entry in folder.Items)
                {
                    if (bgWorker.CancellationPending || taskCancelled)
                    {
                        break;
                    }
                    totalRecords++;
                    try
                    {
                        RecordsTobeAdded++;
                        ListItem target = list.AddItem(new ListItemCreationInformation());
                        foreach (ColumnMapping mapping in columnMap)
                        {
                            try
                            {
                                Field field = list.Fields.GetByTitle(mapping.listColumn.Split('(')[0].Trim());
                                ctx.Load(field);
                                ctx.ExecuteQuery();
                                string text = Convert.ToString(GetExchangeMetadata(entry, mapping.dbColumn.Split('(')[0].Trim()), CultureInfo.InvariantCulture);
                                target[field.InternalName] = ConvertValueToFieldType(ctx, list, field, text, target, xmlDetails);
                            }
                            catch (Exception ex)
                            {
                                ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                                ErrorLogger.GetInstance().WriteToLog(ModuleName, "ProcessPstFolder_value", ex.Message + " Column: " + mapping.listColumn);
                            }
                        }
                        target.Update();
                        ctx.ExecuteQuery();
                        AddedRecords++;
                    }
                    catch (Exception ex)
                    {
                        ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                        ErrorLogger.GetInstance().WriteToLog(ModuleName, "ProcessPstFolder_item", ex.Message + " PST: " + pstName + " Folder: " + folder.Name);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorLogger.GetInstance().WriteToLog(ModuleName, "ProcessPstFolder", ex.Message + " PST: " + pstName);
            }
        }

        /// <summary>The end-of-run summary: written to the log and shown under the progress bar.</summary>
        private void GetSummaryReportDetails()
        {
            try
            {
                string summary = string.Format("Folders: {0}, items: {1}, added: {2}, updated: {3}, overwritten: {4}, skipped: {5}",
                    FoldersProcessed, totalRecords, AddedRecords, ModifiedRecords, OverWrittenRecords, SkippedRecords);
                ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorLogger.GetInstance().WriteToLog("TempTaskRunner", "Summary", summary);
                if (lblCurMb.InvokeRequired)
                {
                    lblCurMb.Invoke(new MethodInvoker(() => lblCurMb.Text = summary));
                }
                else
                {
                    lblCurMb.Text = summary;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorLogger.GetInstance().WriteToLog("TempTaskRunner", "GetSummaryReportDetails", ex.Message);
            }
        }
    }
}
