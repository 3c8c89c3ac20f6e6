/*
 * The wizard's members that its pieces call under other names (each forwards to the body that
 * exists), and those that existed nowhere, written from their callers: the mapping check, the
 * destination list's creation and columns, the publish site's libraries and credentials, the
 * taxonomy and lookup values, and the query builder on the query page.
 */
namespace ExternalConnector
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Data.Odbc;
    using System.Data.OracleClient;
    using System.Data.SqlClient;
    using System.Linq;
    using System.Net;
    using System.Net.Security;
    using System.Security;
    using System.Security.Cryptography.X509Certificates;
    using System.Windows.Forms;
    using System.Xml.Linq;
    using Microsoft.SharePoint.Client;
    using Microsoft.SharePoint.Client.Taxonomy;
    using Pelvera.Windows.Application.Schedule;

    public partial class frmSPDetails
    {
        private static CookieCollection claimsCookies;
        private static string cookieString;

        // The months of a monthly schedule: one value, read and written under these names too.
        private string taskmonths { get { return monthNames; } set { monthNames = value; } }
        private string SelectedSchedulerMonths { get { return monthNames; } set { monthNames = value; } }

        private SqlDataReader SqlDBDataReader { get { return sqlreader; } set { sqlreader = value; } }
        private SqlDataReader sqlDataExtractor { get { return sqlreader; } set { sqlreader = value; } }
        private OracleDataReader OracleDBDataReader { get { return aDataReader; } set { aDataReader = value; } }
        private OracleDataReader oracleDataExtractor { get { return aDataReader; } set { aDataReader = value; } }
        private OdbcDataReader OdbcDBDataReader { get { return odaReader; } set { odaReader = value; } }
        private OdbcDataReader odbcDataExtractor { get { return odaReader; } set { odaReader = value; } }
        private SqlConnection oSqlDBConnection { get { return sqlConnection; } set { sqlConnection = value; } }
        private OracleConnection OracleDBConnection { get { return oracleConnection; } set { oracleConnection = value; } }
        private OdbcConnection OdbcDBConnection { get { return odbcConnection; } set { odbcConnection = value; } }
        private OdbcConnection ODBCConnection { get { return odbcConnection; } set { odbcConnection = value; } }

        #region Called under other names
        private GetXmlDetails UpdateTabDetails(string taskName) { return CheckTaskSettings(taskName); }
        private bool commonValidations(int pageIndex) { return fldsValidation(pageIndex); }
        private ScheduleTaskSettings Schedule_Task(string taskName, string userName, string password) { return ScheduleCreation(taskName, userName, password); }
        private void Schedule_TaskM(ScheduleTaskSettings settings) { ScheduleSettingsXml(settings); }
        private void CreateSchedule(GetScheduleDetails schedules) { LoadRecurrenceSettings(schedules); }
        private void CheckSPListItems(string option) { SelectItem(option); }
        private void LoadSPLists(string list) { editModeSrcList(list); }
        private void updateMappingForEditTask(string taskName) { mappingDetails(taskName); }
        private static string[] ReadCsvFile() { return GetOdbcDriverNames(); }
        private string BuildConnectionString(string driver) { return connectionstringBldr(driver); }
        private string thirdpartyservers(string driver) { return connectionstringBldr(driver); }
        private string txtODBC_DSNName(string driver) { return connectionstringBldr(driver); }
        private string getPostgreConnection(string driver) { return connectionstringBldr(driver); }
        private string ConnectionString(string driver) { return connectionstringBldr(driver); }
        private string DetermineListColNameSuffix(string fieldType) { return GetDataTypeString(fieldType); }
        private bool RemoteCertValidate(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors errors) { return ValidateServerCertificate(sender, certificate, chain, errors); }
        private bool RemoteCertificateValidate(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors errors) { return ValidateServerCertificate(sender, certificate, chain, errors); }

        /// <summary>Fills the last page's connection name and user summary (LoadTaskSettings).</summary>
        private void nullText() { LoadTaskSettings(); }
        #endregion

        private bool ValidateServerCertificate(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors errors)
        {
            return errors == SslPolicyErrors.None;
        }

        /// <summary>A new connection starts on the data source page.</summary>
        private void tabOnLoad()
        {
            wizardTab.SelectedIndex = 0;
        }

        /// <summary>The mapping page's check: what is wrong with the mappings, or "" when they hold.</summary>
        private string checkerrors()
        {
            string errors = string.Empty;
            List<string> listColumns = new List<string>();
            List<string> sourceColumns = new List<string>();
            int sourceCell = chkDestNewList.Checked ? 2 : 1;
            foreach (DataGridViewRow row in gridColumnMapping.Rows)
            {
                object listColumn = row.Cells[0].Value;
                object sourceColumn = row.Cells[sourceCell].Value;
                if (listColumn != null && listColumn.ToString() != string.Empty) listColumns.Add(listColumn.ToString());
                if (sourceColumn != null && sourceColumn.ToString() != string.Empty) sourceColumns.Add(sourceColumn.ToString());
            }
            if (listColumns.Count == 0 && sourceColumns.Count == 0)
            {
                errors = "Select at least one column for mapping";
            }
            else if (listColumns.Count != sourceColumns.Count)
            {
                errors = "Specified mappings not valid";
            }
            else if (listColumns.Distinct().Count() != listColumns.Count || sourceColumns.Distinct().Count() != sourceColumns.Count)
            {
                errors = "Specified mappings contains duplicate values";
            }
            return errors;
        }

        /// <summary>The SharePoint field type of a type chosen in the new list's mapping grid.</summary>
        private string GetDataTypeString(string fieldType)
        {
            switch (fieldType)
            {
                case "Multiple line of text": return "Note";
                case "Number": return "Number";
                case "Date and Time": return "DateTime";
                case "Yes/No": return "Boolean";
                case "Person or Group": return "User";
                default: return "Text";
            }
        }

        /// <summary>A context on the destination site, signed in as the destination page says.</summary>
        private ClientContext DestinationContext()
        {
            ClientContext context = new ClientContext(txtSharePointSiteUrl.Text.Trim());
            if (cmbSharePointAuthentication.SelectedIndex == 3)
            {
                context.ExecutingWebRequest += (sender, e) =>
                {
                    e.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                    foreach (Cookie cookie in coll)
                    {
                        e.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                    }
                };
            }
            else if (cmbSharePointAuthentication.SelectedIndex == 2)
            {
                SecureString password = new SecureString();
                foreach (char c in txtSharePointPassword.Text.Trim())
                {
                    password.AppendChar(c);
                }
                context.Credentials = new SharePointOnlineCredentials(cmbSharePointUserName.Text.Trim(), password);
            }
            else if (cmbSharePointAuthentication.SelectedIndex == 1)
            {
                context.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                context.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
            }
            else if (txtSharePointPassword.Text == "StoredCredentials")
            {
                context.Credentials = CredentialCache.DefaultCredentials;
            }
            else
            {
                string[] user = cmbSharePointUserName.Text.Trim().Split('\\');
                context.Credentials = user.Length > 1 ? new NetworkCredential(user[1], txtSharePointPassword.Text.Trim(), user[0]) : new NetworkCredential(user[0], txtSharePointPassword.Text.Trim());
            }
            return context;
        }

        /// <summary>Creates the destination list from the chosen template, then its columns.</summary>
        private void createSPList(string listName)
        {
            try
            {
                using (ClientContext context = DestinationContext())
                {
                    ListCreationInformation list = new ListCreationInformation();
                    list.Title = listName;
                    list.TemplateType = lstTemplateType(cmbListTemplate.Text);
                    context.Web.Lists.Add(list);
                    context.ExecuteQuery();
                    CreateColumns(context, listName);
                }
            }
            catch (Exception ex)
            {
                Logger.GetInstance().WriteToLog("frmSPDetails", "createSPList()", ex.Message);
                MessageBox.Show(ex.Message, "Create List", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>Makes sure the new destination list is on the site: creates it when it is not.</summary>
        private void ValidateListName(string listName)
        {
            using (ClientContext context = DestinationContext())
            {
                context.Load(context.Web.Lists);
                context.ExecuteQuery();
                if (context.Web.Lists.Any(l => string.Equals(l.Title, listName, StringComparison.OrdinalIgnoreCase)))
                {
                    return;
                }
            }
            createSPList(listName);
        }

        /// <summary>Adds to the list the columns named in the new list's mapping grid (name, type) it lacks.</summary>
        private void CreateColumns(ClientContext context, string listName)
        {
            List list = context.Web.Lists.GetByTitle(listName);
            context.Load(list.Fields);
            context.ExecuteQuery();
            List<string> titles = list.Fields.Select(f => f.Title.ToLower()).ToList();
            foreach (DataGridViewRow row in gridColumnMapping.Rows)
            {
                object name = row.Cells[0].Value;
                object type = row.Cells[1].Value;
                if (name == null || type == null || name.ToString().Trim() == string.Empty || titles.Contains(name.ToString().Trim().ToLower()))
                {
                    continue;
                }
                XElement field = new XElement("Field", new XAttribute("Type", GetDataTypeString(type.ToString())), new XAttribute("DisplayName", name.ToString().Trim()));
                list.Fields.AddFieldAsXml(field.ToString(), true, AddFieldOptions.AddToDefaultContentType);
                titles.Add(name.ToString().Trim().ToLower());
            }
            context.ExecuteQuery();
        }

        /// <summary>The value of a lookup column: the item of the looked-up list whose shown field is this text.</summary>
        private object lookupsearchs(FieldLookup lookupField, Guid listId, ClientContext context, string fieldName, string value)
        {
            List target = context.Web.Lists.GetById(new Guid(lookupField.LookupList));
            CamlQuery query = new CamlQuery();
            query.ViewXml = new XElement("View", new XElement("Query", new XElement("Where", new XElement("Eq",
                new XElement("FieldRef", new XAttribute("Name", lookupField.LookupField)), new XElement("Value", new XAttribute("Type", "Text"), value))))).ToString();
            ListItemCollection items = target.GetItems(query);
            context.Load(items);
            context.ExecuteQuery();
            ListItem item = items.FirstOrDefault();
            if (item == null)
            {
                return null;
            }
            FieldLookupValue lookup = new FieldLookupValue();
            lookup.LookupId = item.Id;
            return lookup;
        }

        /// <summary>The term of the column's term set whose label is this text.</summary>
        private TaxonomyFieldValue GetTaxonomyFieldValueSingle(Guid listId, string fieldName, string value)
        {
            Term term = GetTaxonomyTerms(listId, fieldName, new[] { value }).First();
            TaxonomyFieldValue termValue = new TaxonomyFieldValue();
            termValue.Label = term.Name;
            termValue.TermGuid = term.Id.ToString();
            termValue.WssId = -1;
            return termValue;
        }

        /// <summary>The terms of the column's term set named in this ";"-separated text.</summary>
        private Collection<Term> GetTaxonomyFieldValueMulti(Guid listId, string fieldName, string values)
        {
            return new Collection<Term>(GetTaxonomyTerms(listId, fieldName, values.Split(';').Select(v => v.Trim()).Where(v => v != string.Empty)));
        }

        private List<Term> GetTaxonomyTerms(Guid listId, string fieldName, IEnumerable<string> labels)
        {
            using (ClientContext context = DestinationContext())
            {
                TaxonomyField field = context.CastTo<TaxonomyField>(context.Web.Lists.GetById(listId).Fields.GetByInternalNameOrTitle(fieldName));
                context.Load(field, f => f.SspId, f => f.TermSetId);
                context.ExecuteQuery();
                TermSet termSet = TaxonomySession.GetTaxonomySession(context).TermStores.GetById(field.SspId).GetTermSet(field.TermSetId);
                List<Term> terms = labels.Select(l => termSet.Terms.GetByName(l)).ToList();
                context.ExecuteQuery();
                return terms;
            }
        }

        /// <summary>The query page's query builder: its final query becomes the source query.</summary>
        private void btnQueryBuilder_Click(object sender, EventArgs e)
        {
            using (MainForm builder = new MainForm(connString, cboSourceType.SelectedIndex, cmbDatabaseName.Text.Trim(), "dbtosp"))
            {
                builder.ShowDialog();
            }
            if (!string.IsNullOrEmpty(MainForm.FinalQuery))
            {
                txt_stp.Text = MainForm.FinalQuery;
                optstoreproc.Checked = true;
            }
        }

        /// <summary>Choosing to publish asks for the publish site's credentials (PublishUrl).</summary>
        private void PublishOption_CheckedChanged(object sender, EventArgs e)
        {
            if (chkPublish.Checked && Visible)
            {
                authSettings = null;
                PublishDestinationList();
            }
        }

        /// <summary>Lists the publish site's document libraries, signing in with the publish credentials.</summary>
        public void PublishDestinationList()
        {
            try
            {
                if (authSettings == null)
                {
                    string taskFile = string.Format(@"{0}\{1}\{2}\{2}.xml", logFolder, nodeIndex == 0 ? "TaskSettings" : "RunnowTasks", txtTaskName.Text.Trim());
                    using (PublishUrl credentials = new PublishUrl(isEditMode, txtTaskName.Text.Trim(), taskFile))
                    {
                        credentials.ShowDialog();
                        authSettings = credentials.authSettings;
                    }
                }
                if (authSettings == null || txtPublishUrl.Text.Trim() == string.Empty)
                {
                    return;
                }
                using (ClientContext context = new ClientContext(txtPublishUrl.Text.Trim()))
                {
                    if (authSettings.AuthType == 3)
                    {
                        CookieCollection cookies = GetAuthenticatedCookies(txtPublishUrl.Text.Trim()) ?? GetAuthenticatedCookies(txtPublishUrl.Text.Trim(), txtPublishUrl.Text.Trim(), this, false);
                        context.ExecutingWebRequest += (s, args) =>
                        {
                            args.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                            args.WebRequestExecutor.WebRequest.CookieContainer.Add(cookies);
                        };
                    }
                    else if (authSettings.AuthType == 2)
                    {
                        SecureString password = new SecureString();
                        foreach (char c in authSettings.PassWord)
                        {
                            password.AppendChar(c);
                        }
                        context.Credentials = new SharePointOnlineCredentials(authSettings.UserName, password);
                    }
                    else if (authSettings.AuthType == 1)
                    {
                        context.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                        context.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(authSettings.UserName, authSettings.PassWord);
                    }
                    else if (authSettings.PublishWndCredType == "Default")
                    {
                        context.Credentials = CredentialCache.DefaultCredentials;
                    }
                    else
                    {
                        context.Credentials = new ProfileManager().GetNetworkCredential(authSettings.UserName);
                    }
                    context.Load(context.Web.Lists);
                    context.ExecuteQuery();
                    string library = cmbPublishLibrary.Text;
                    cmbPublishLibrary.Items.Clear();
                    foreach (List list in context.Web.Lists)
                    {
                        if (list.BaseType == BaseType.DocumentLibrary && !list.Hidden)
                        {
                            cmbPublishLibrary.Items.Add(list.Title);
                        }
                    }
                    cmbPublishLibrary.Text = library;
                }
            }
            catch (Exception ex)
            {
                Logger.GetInstance().WriteToLog("frmSPDetails", "PublishDestinationList()", ex.Message);
                MessageBox.Show(ex.Message, "Publish", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
    }
}
