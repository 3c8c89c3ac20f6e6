namespace ExternalConnector
{
    #region Using statements
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Linq;
    using System.Net;
    using System.Windows.Forms;
    using System.DirectoryServices;
    using Microsoft.Exchange.WebServices.Data;
    using System.Data.SqlClient;
    using Pelvera.Windows.Management;
    using System.ServiceModel;
    using Pelvera.Windows.Application;
    using System.Globalization;
    using System.Resources;
    using System.Text.RegularExpressions;
    using System.Net.NetworkInformation;
    using System.Net.Sockets;
    using Microsoft.SharePoint.Client;
    using Microsoft.SharePoint.Client.Taxonomy;
    using System.Management.Automation;
    using ExchangeMailExtractor;
    using Folder = Microsoft.Exchange.WebServices.Data.Folder;
    #endregion
    public partial class ExchangeConnector : System.Windows.Forms.Form
    {
        private void LoadMappings()
        {

            ClientContext objClientContext = new ClientContext(txtServerUrl.Text);//creating objcontext for getting sharepoint serveritems
            dgvMapping.Columns.Clear();
            if (cmdAuthType.SelectedIndex == 3)
            {
                objClientContext.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>(
                    (sender, e) => 
                    {
                        e.WebRequestExecutor.WebRequest.CookieContainer = new System.Net.CookieContainer();
                        e.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                        foreach (System.Net.Cookie cookie in coll)
                        {
                            e.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                        }
                    }
                    );
            }
            else if (this.cmdAuthType.SelectedIndex == 2)
            {
                System.Security.SecureString passWord = new System.Security.SecureString();
                foreach (char pass in txtPassword.Text.Trim())
                {
                    passWord.AppendChar(pass);
                }
                objClientContext.Credentials = new SharePointOnlineCredentials(txtUserName.Text.Trim(), passWord);
                       
            }
            else if (this.cmdAuthType.SelectedIndex == 1)
            {
                
                objClientContext.AuthenticationMode = Microsoft.SharePoint.Client.ClientAuthenticationMode.FormsAuthentication;
                objClientContext.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(txtUserName.Text.Trim(), txtPassword.Text.Trim());

            }
            else if (this.cmdAuthType.SelectedIndex == 0)
            {
                if (txtPassword.Text == "StoredCredentials")
                {
                    objClientContext.Credentials = System.Net.CredentialCache.DefaultCredentials;
                }
                else
                {
                    if (txtUserName.Text.Trim().Contains("\\"))
                    {
                        string[] strUserName = txtUserName.Text.Trim().Split('\\');
                        objClientContext.Credentials = new NetworkCredential(strUserName[1], txtPassword.Text.Trim(), strUserName[0]);
                    }
                    else
                    {
                        objClientContext.Credentials = new NetworkCredential(txtUserName.Text.Trim(), txtPassword.Text.Trim());
                    }
                    ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(ValidateServerCertificate);
                    try
                    {
                        objClientContext.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>(
                            (objsender, obje) =>
                            {
                                obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                            }
                            );
                    }
                    catch (Exception ex_sp16fba)
                    {
                        Logger.ExternalConnnectorLogWriter.GetInstance().WriteToLog("ExchangeConnector", "loadMappings()", ex_sp16fba.Message);
                    }
                    ProfileManager objProfileManager = new ProfileManager();
                    string[] strProfiles = objProfileManager.GetProfiles();
                    if (objProfileManager.IsProfileExists(txtUserName.Text.Trim()) == false)
                    {
                        try
                        {
                            objProfileManager.AddProfile(txtUserName.Text.Trim(), txtPassword.Text.Trim());
                        }
                        catch (Exception ex)
                        {
                            Logger.ExternalConnnectorLogWriter.GetInstance().WriteToLog("LoadMappings", "LoadMappings_AddProfile", ex.Message + " User: " + txtUserName.Text);

                        }

                    }
                }
            }
            ListCollection strLsts = objClientContext.Web.Lists;

            objClientContext.Load(strLsts);
            objClientContext.ExecuteQuery();
            List requiredList = null;
            if (rdbExistingList.Checked == true)
            {
                try
                {
                    requiredList = strLsts.GetByTitle(cmdExistingList.Text.Trim());
                    objClientContext.Load(requiredList, lstBaseType => lstBaseType.BaseType, lstBaseTemplate => lstBaseTemplate.BaseTemplate);
                    objClientContext.ExecuteQuery();
                    DataGridViewComboBoxColumn col1 = new DataGridViewComboBoxColumn();
                    DataGridViewComboBoxColumn col2 = new DataGridViewComboBoxColumn();
                    DataGridViewCheckBoxColumn col3 = new DataGridViewCheckBoxColumn();
                    col1.HeaderText = "SharePoint List Columns";
                    col2.HeaderText = "Mail Item Properties";
                    col3.HeaderText = "Reference column";
                    col1.Name = "SPColumn";
                    col2.Name = "DBColumn";
                    List<string> OptionColumns = new List<string>();
                    List<string> AddColumns = new List<string>();

                    objClientContext.Load(requiredList.Fields);
                    objClientContext.ExecuteQuery();
                    FieldCollection fields = requiredList.Fields;
                    foreach (Field field in fields)
                    {
                        try
                        {
                            if (field.Hidden == false && field.InternalName != "ID" && field.InternalName.ToLower() != "attachments" && field.ReadOnlyField == false && field.TypeAsString != "BusinessData" && field.FieldTypeKind != FieldType.Computed && field.FieldTypeKind != FieldType.ModStat)
                            {
                                OptionColumns.Add(field.Title + " (" + field.TypeAsString + ")");
                                col1.ValueMember = field.Title;
                            }
                        }
                        catch (Exception ex)
                        {
                            Logger.ExternalConnnectorLogWriter.GetInstance().WriteToLog("SPFieldsAdd", "rdbExistingList_FieldsAdd", ex.Message + " Field: " + field.Title);

                        }


                    }

                    if (FolderattributevaluesCol.Count == 0)
                    {
                        if (requiredList.BaseType == BaseType.DocumentLibrary)
                        {

                            AddColumns.AddRange(new string[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)","PostedTime (System.String)" });
                        }
                        else if (requiredList.BaseType == BaseType.GenericList)
                        {
                            if (requiredList.BaseTemplate == (int)ListTemplateType.GenericList)
                            {
                                AddColumns.AddRange(new string[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)","PostedTime (System.String)" });
                            }
                            else if (requiredList.BaseTemplate == (int)ListTemplateType.Events)
                            {
                                AddColumns.AddRange(new string[] { "From (System.String)", "To (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "AppointmentSequenceNumber (System.String)", "AppointmentState (System.String)", "AppointmentType (System.String)", "Duration (System.String)", "End Time (System.String)", "LegacyFreeBusyStatus (System.String)", "Location (System.String)", "MeetingRequestWasSent (System.String)", "Organizer (System.String)", "ReminderDueBy (System.String)", "ReminderMinutesBeforeStart (System.String)", "Start Time (System.String)", "All Day Event (System.String)", "Recurrence (System.String)", "ToRecipients (System.String)", "CcRecipients (System.String)", "BccRecipients (System.String)" });
                            }
                            else if (requiredList.BaseTemplate == (int)ListTemplateType.Contacts)
                            {
                                AddColumns.AddRange(new string[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "Alias (System.String)", "AssistantName (System.String)", "Manager (System.String)", "MiddleName (System.String)", "Mileage (System.String)", "NickName (System.String)", "Notes (System.String)", "OfficeLocation (System.String)", "First Name (System.String)", "Full Name (System.String)", "Last Name (System.String)", "Profession (System.String)", "Surname (System.String)", "Business Phone (System.String)", "Home Phone (System.String)", "Mobile Number (System.String)", "Fax Number (System.String)", "Company (System.String)", "Job Title (System.String)", "Address (System.String)", "Email Address (System.String)" });
                            }
                            else if (requiredList.BaseTemplate == (int)ListTemplateType.Tasks || requiredList.BaseTemplate == (int)ListTemplateType.TasksWithTimelineAndHierarchy)
                            {
                                AddColumns.AddRange(new string[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "ActualWork (System.String)", "BillingInformation (System.String)", "ChangeCount (System.String)", "Companies (System.String)", "CompleteDate (System.String)", "Contacts (System.String)", "DueDate (System.String)", "IsComplete (System.String)", "ReminderMinutesBeforeStart (System.String)", "Owner (System.String)", "% Complete (System.String)", "Sensitivity (System.String)", "StartDate (System.String)", "Task Status (System.String)", "StatusDescription (System.String)", "TotalWork (System.String)" });
                            }
                            else
                            {
                                AddColumns.AddRange(new string[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)","PostedTime (System.String)" });
                            }
                        }

                    }
                    else
                    {
                        foreach (FolderAttributeCollection fac in FolderattributevaluesCol)
                        {
                            AddColumns.Add(fac.folderAttribute);
                        }
                    }
                    foreach (string strOptioncol in OptionColumns)
                    {
                        col1.Items.Add(strOptioncol);

                    }
                    foreach (string additem in AddColumns)
                    {
                        string item = additem;

                        col2.Items.Add(item);
                    }

                    col1.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                    col2.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                    col3.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                    col1.Width = 250;
                    col2.Width = 250;
                    col3.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                    dgvMapping.Columns.Add(col1);
                    dgvMapping.Columns.Add(col2);
                    dgvMapping.Columns.Add(col3);

                }
                catch (Exception ex)
                {
                    Logger.ExternalConnnectorLogWriter.GetInstance().WriteToLog("Exchangeconnector", "rdbExistingListSelection", ex.Message + " User: " + txtUserName.Text);
                    MessageBox.Show("Unable to load the columns of the selected list: " + ex.Message, "Exchange Connector", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else
            {
                DataGridViewTextBoxColumn col1 = new DataGridViewTextBoxColumn();
                DataGridViewComboBoxColumn col2 = new DataGridViewComboBoxColumn();
                DataGridViewComboBoxColumn col3 = new DataGridViewComboBoxColumn();
                DataGridViewCheckBoxColumn col4 = new DataGridViewCheckBoxColumn();

                col1.HeaderText = "SharePoint List Columns";
                col2.HeaderText = "Field Type";
                col3.HeaderText = "Mail Item Properties";
                col4.HeaderText = "Reference column";

                col1.Name = "SPColumn";
                col2.Name = "SPColumnType";
                col3.Name = "DBColumn";

                List<string> DbColumns = new List<string>();
                List<string> OptionColumTypes = new List<string>();

                string[] singletypes = new string[] { "Single line of text", "Multiple line of text", "Number", "Date and Time", "Yes/No", "Person or Group" };
                OptionColumTypes.AddRange(singletypes);

                if (FolderattributevaluesCol.Count == 0)
                {
                    if (cmdListType.Text.Trim() == "DocumentLibrary")
                    {
                        DbColumns.AddRange(new string[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "PostedTime (System.String)" });
                    }
                    else if (cmdListType.Text.Trim() == "GenericList")
                    {
                        DbColumns.AddRange(new string[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "PostedTime (System.String)" });
                    }
                    else if (cmdListType.Text.Trim() == "Announcements")
                    {
                        DbColumns.AddRange(new string[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "PostedTime (System.String)" });
                    }
                    else if (cmdListType.Text.Trim() == "Calendar")
                    {
                        DbColumns.AddRange(new string[] { "From (System.String)", "To (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "AppointmentSequenceNumber (System.String)", "AppointmentState (System.String)", "AppointmentType (System.String)", "Duration (System.String)", "End Time (System.String)", "LegacyFreeBusyStatus (System.String)", "Location (System.String)", "MeetingRequestWasSent (System.String)", "Organizer (System.String)", "ReminderDueBy (System.String)", "ReminderMinutesBeforeStart (System.String)", "Start Time (System.String)", "All Day Event (System.String)", "Recurrence (System.String)", "ToRecipients (System.String)", "CcRecipients (System.String)", "BccRecipients (System.String)" });
                    }
                    else if (cmdListType.Text.Trim() == "Contacts")
                    {
                        DbColumns.AddRange(new string[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "Alias (System.String)", "AssistantName (System.String)", "Manager (System.String)", "MiddleName (System.String)", "Mileage (System.String)", "NickName (System.String)", "Notes (System.String)", "OfficeLocation (System.String)", "First Name (System.String)", "Full Name (System.String)", "Last Name (System.String)", "Profession (System.String)", "Surname (System.String)", "Business Phone (System.String)", "Home Phone (System.String)", "Mobile Number (System.String)", "Fax Number (System.String)", "Company (System.String)", "Job Title (System.String)", "Address (System.String)", "Email Address (System.String)" });
                    }
                    else if (cmdListType.Text.Trim() == "Tasks")
                    {
                        DbColumns.AddRange(new string[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "ActualWork (System.String)", "BillingInformation (System.String)", "ChangeCount (System.String)", "Companies (System.String)", "CompleteDate (System.String)", "Contacts (System.String)", "DueDate (System.String)", "IsComplete (System.String)", "ReminderMinutesBeforeStart (System.String)", "Owner (System.String)", "% Complete (System.String)", "Sensitivity (System.String)", "StartDate (System.String)", "Task Status (System.String)", "StatusDescription (System.String)", "TotalWork (System.String)" });
                    }
                    else
                    {
                        DbColumns.AddRange(new string[] { "From (System.String)", "To (System.String)", "Cc (System.String)", "Body (System.String)", "Subject (System.String)", "DateTimeReceived (System.String)", "DateTimeSent (System.String)", "ItemSize (System.String)", "PostedTime (System.String)" });
                    }

                }
                else
                {
                    foreach (FolderAttributeCollection fac in FolderattributevaluesCol)
                    {
                        DbColumns.Add(fac.folderAttribute);
                    }
                }

                foreach (string strDbColumns in DbColumns)
                {
                    string item = strDbColumns;
                    try
                    {
                        col3.Items.Add(item);
                    }
                    catch (Exception ex)
                    {
                        Logger.ExternalConnnectorLogWriter.GetInstance().WriteToLog("NewList_DbColumns", "NewList_DbCOlumnsAdd", ex.Message + " Column: " + item);
                    }

                }
                foreach (string strColumnType in OptionColumTypes)
                {
                    try
                    {
                        col2.Items.Add(strColumnType);
                    }
                    catch (Exception ex)
                    {
                        Logger.ExternalConnnectorLogWriter.GetInstance().WriteToLog("Exchangeconnector", "loadmappings_lstcolumntypes", ex.Message);


                    }

                }
                dgvMapping.Columns.Add(col1);
                dgvMapping.Columns.Add(col2);
                dgvMapping.Columns.Add(col3);
                dgvMapping.Columns.Add(col4);
                col1.Width = 180;
                col2.Width = 150;
                col3.Width = 200;
                col4.Width = 100;
                col4.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;


            }
            if (isEditMode)
            {
                SetEditMapping(treeSelectedNode);
            }
        }
        #region Gets Logical Operator from string
        private LogicalOperator GetLogicalOps(string strLogicalOpr)
        {
            switch (strLogicalOpr.ToLower())
            {
                case "and":
                    return LogicalOperator.And;
                case "or":
                    return LogicalOperator.Or;
                default:
                    return LogicalOperator.And;
            }
        }
        #endregion
        #region Recursive call to Check folders to get Tags
        //Get all the subnodes of a particular node
        private void GetSubNodeTagsonChecked(TreeNode node, ref List<string> strFolderId)
        {
            foreach (TreeNode tn in node.Nodes)
            {
                try
                {
                    if (tn.Checked)
                    {
                        strFolderId.Add(tn.Tag.ToString());
                    }
                    if (tn.Nodes.Count > 0)
                    {
                        GetSubNodeTagsonChecked(tn, ref strFolderId);
                    }
                }
                catch (Exception ex)
                {
                    Logger.ExternalConnnectorLogWriter.GetInstance().WriteToLog("Exchangeconnector", "GetSubNodesTag", ex.Message);


                }


            }
        }
        #endregion
        #region Recursive call to Check folders to get Tags
        private void GetSubEditNodeTagsonChecked(TreeNode node, ref List<string> strFolderId)
        {
            if (isEditMode)
            {
                foreach (TreeNode tn in node.Nodes)
                {
                    try
                    {
                        if (tn.Tag != null)
                        {
                            if (selectedFoldersId.Contains(tn.Tag.ToString()))
                            {
                                tn.Checked = true;
                            }
                        }
                        if (tn.Nodes.Count > 0)
                        {
                            GetSubEditNodeTagsonChecked(tn, ref strFolderId);
                        }
                    }
                    catch (Exception ex)
                    {
                        Logger.ExternalConnnectorLogWriter.GetInstance().WriteToLog("Exchangeconnector", "GetSubEditNodesTag", ex.Message);


                    }
                }
            }
        }
        #endregion
        #region Recursive call to Subfolders of mailbox
        private Collection<Folder> GetFilterSubFolders_Iterative(Folder folderobj, Collection<Folder> c, SearchFilter.SearchFilterCollection findfilter)
        {
            try
            {
                FolderView viewsource = new FolderView(Int32.MaxValue);
                FindFoldersResults findFolderResults = folderobj.FindFolders(findfilter, viewsource);
                foreach (Folder f in findFolderResults.Folders)
                {
                    try
                    {
                        c.Add(f);
                        if (f.FindFolders(viewsource).TotalCount > 0)
                        {
                            GetFilterSubFolders_Iterative(f, c, findfilter);
                        }
                    }
                    catch (Exception ex)
                    {
                        Logger.ExternalConnnectorLogWriter.GetInstance().WriteToLog("Exchangeconnector", "GetFilterSubFOlders_findFolderResults.Folders", ex.Message);
                    }

                }
            }
            catch (Exception ex)
            {
                Logger.ExternalConnnectorLogWriter.GetInstance().WriteToLog("Exchangeconnector", "GetFilterSubFOlders", ex.Message);
            }
            return c;
        }
#endregion
        #region Gets an eumeratioln MAilboxes
        private WellKnownFolderName GetMailBoxType(string strMailBoxtype)
        {
            switch (strMailBoxtype.ToLower())
            {
                case "public folders":
                    return WellKnownFolderName.PublicFoldersRoot;
                case "message folders":
                    return WellKnownFolderName.MsgFolderRoot;
                case "contacts":
                    return WellKnownFolderName.Contacts;
                case "tasks":
                    return WellKnownFolderName.Tasks;
                case "calendar":
                    return WellKnownFolderName.Calendar;
                default:
                    return WellKnownFolderName.PublicFoldersRoot;
            }
        }
    #endregion
    }
}
