using AdvancedDataGridView;
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Windows.Forms;

namespace ExternalConnector
{
    public partial class ExchangeConnector : System.Windows.Forms.Form
    {
        private void drpMultiList_SelectedIndexChanged1(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            try
            {
                string selectedListTitle;
                ClientContext spClientContext;
                Web _spWeb;
                 ListCollection spLists;

                selectedListTitle = string.Empty;

                spClientContext = GetClientContext();
                _spWeb = spClientContext.Web;

                multiListColumnItems = new List<string>();
                multiFolderColumnItems =  new List<string>();

                spLists = spClientContext.Web.Lists;

                spClientContext.Load(spLists);

                spClientContext.ExecuteQuery();

                selectedListTitle = drpMultiList.Text;

                IEnumerable<Microsoft.SharePoint.Client.List> lAssociatedList = spClientContext.LoadQuery(spLists.Where(list => list.Title == selectedListTitle));
                spClientContext.ExecuteQuery();

                Microsoft.SharePoint.Client.List spLibrary = null;

                if (lAssociatedList.ToList().Count > 0)
                {
                    spLibrary = lAssociatedList.ToList()[0];

                    spClientContext.Load(spLibrary, lstBaseType => lstBaseType.BaseType, lstBaseTemplate => lstBaseTemplate.BaseTemplate);
                    spClientContext.ExecuteQuery();

                    spClientContext.Load(spLibrary.Fields);
                    spClientContext.ExecuteQuery();

                    FieldCollection listFields = spLibrary.Fields;
                    spClientContext.Load(listFields);
                    spClientContext.ExecuteQuery();

                    foreach (Field field in listFields)
                    {
                        try
                        {
                            if (!field.Hidden && field.InternalName != "ID" && field.InternalName.ToLower() != "attachments" && !field.ReadOnlyField)
                            {
                                if (field.TypeAsString != "BusinessData" && field.FieldTypeKind != FieldType.Computed && field.FieldTypeKind != FieldType.ModStat)
                                {
                                    multiListColumnItems.Add(string.Format("{0} ({1})", field.Title, field.TypeAsString));
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            Logging.GetLogger().WriteToLog("exchangeconnector", "drpMultiList_SelectedIndexChanged", ex.Message + " Field: " + field.Title);
                        }
                    }
                }

                if (FolderAttributes.Count == 0)
                {
                    if (spLibrary.BaseType == BaseType.DocumentLibrary)
                    {
                        multiFolderColumnItems.AddRange(new string[]  {"From (System.String)",
                            "To (System.String)",
                            "Cc (System.String)",
                            "Body (System.String)",
                            "Subject (System.String)",
                            "DateTimeReceived (System.String)",
                            "DateTimeSent (System.String)",
                            "ItemSize (System.String)",
                            "PostedTime (System.String)" });
                    }
                    else if (spLibrary.BaseType == BaseType.GenericList)
                    {
                        if (spLibrary.BaseTemplate == 100)
                        {
                            multiFolderColumnItems.AddRange(new string[]  {"From (System.String)",
                            "To (System.String)",
                            "Cc (System.String)",
                            "Body (System.String)",
                            "Subject (System.String)",
                            "DateTimeReceived (System.String)",
                            "DateTimeSent (System.String)",
                            "ItemSize (System.String)",
                            "PostedTime (System.String)" });
                        }
                        else if (spLibrary.BaseTemplate == 106)
                        {
                            multiFolderColumnItems.AddRange(new string[] {"From (System.String)",
                            "To (System.String)",
                            "Body (System.String)",
                            "Subject (System.String)",
                            "DateTimeReceived (System.String)",
                            "DateTimeSent (System.String)",
                            "ItemSize (System.String)",
                            "AppointmentSequenceNumber (System.String)",
                            "AppointmentState (System.String)",
                            "AppointmentType (System.String)",
                            "Duration (System.String)",
                            "End Time (System.String)",
                            "LegacyFreeBusyStatus (System.String)",
                            "Location (System.String)",
                            "MeetingRequestWasSent (System.String)",
                            "Organizer (System.String)",
                            "ReminderDueBy (System.String)",
                            "ReminderMinutesBeforeStart (System.String)",
                            "Start Time (System.String)",
                            "All Day Event (System.String)",
                            "Recurrence (System.String)",
                            "ToRecipients (System.String)",
                            "CcRecipients (System.String)",
                            "BccRecipients (System.String)" });
                        }
                        else if (spLibrary.BaseTemplate == 105)
                        {
                            multiFolderColumnItems.AddRange(new string[] {"From (System.String)",
                            "To (System.String)",
                            "Cc (System.String)",
                            "Body (System.String)",
                            "Subject (System.String)",
                            "DateTimeReceived (System.String)",
                            "DateTimeSent (System.String)",
                            "ItemSize (System.String)",
                            "Alias (System.String)",
                            "AssistantName (System.String)",
                            "Manager (System.String)",
                            "MiddleName (System.String)",
                            "Mileage (System.String)",
                            "NickName (System.String)",
                            "Notes (System.String)",
                            "OfficeLocation (System.String)",
                            "First Name (System.String)",
                            "Full Name (System.String)",
                            "Last Name (System.String)",
                            "Profession (System.String)",
                            "Surname (System.String)",
                            "Business Phone (System.String)",
                            "Home Phone (System.String)",
                            "Mobile Number (System.String)",
                            "Fax Number (System.String)",
                            "Company (System.String)",
                            "Job Title (System.String)",
                            "Address (System.String)",
                            "Email Address (System.String)" });
                        }
                        else if (spLibrary.BaseTemplate == 107 || spLibrary.BaseTemplate == 171)
                        {
                            multiFolderColumnItems.AddRange(new string[] {"From (System.String)",
                            "To (System.String)",
                            "Cc (System.String)",
                            "Body (System.String)",
                            "Subject (System.String)",
                            "DateTimeReceived (System.String)",
                            "DateTimeSent (System.String)",
                            "ItemSize (System.String)",
                            "ActualWork (System.String)",
                            "BillingInformation (System.String)",
                            "ChangeCount (System.String)",
                            "Companies (System.String)",
                            "CompleteDate (System.String)",
                            "Contacts (System.String)",
                            "DueDate (System.String)",
                            "IsComplete (System.String)",
                            "ReminderMinutesBeforeStart (System.String)",
                            "Owner (System.String)",
                            "% Complete (System.String)",
                            "Sensitivity (System.String)",
                            "StartDate (System.String)",
                            "Task Status (System.String)",
                            "StatusDescription (System.String)",
                            "TotalWork (System.String)" });
                        }
                        else
                        {
                            multiFolderColumnItems.AddRange(new string[]  {"From (System.String)",
                            "To (System.String)",
                            "Cc (System.String)",
                            "Body (System.String)",
                            "Subject (System.String)",
                            "DateTimeReceived (System.String)",
                            "DateTimeSent (System.String)",
                            "ItemSize (System.String)",
                            "PostedTime (System.String)" });
                        }
                    }
                }
                else
                {
                    if (FolderAttributes.Count > 0)
                    {
                        foreach (FolderAttributeCollection folderAttribute in FolderAttributes)
                        {
                            multiFolderColumnItems.Add(folderAttribute.folderAttribute);
                        }
                    }
                    else
                    {
                        if (spLibrary.BaseType == BaseType.DocumentLibrary)
                        {
                            multiFolderColumnItems.AddRange(new string[]  {"From (System.String)",
                                "To (System.String)",
                                "Cc (System.String)",
                                "Body (System.String)",
                                "Subject (System.String)",
                                "DateTimeReceived (System.String)",
                                "DateTimeSent (System.String)",
                                "ItemSize (System.String)",
                                "PostedTime (System.String)" });
                        }
                        else if (spLibrary.BaseType == BaseType.GenericList)
                        {
                            if (spLibrary.BaseTemplate == 100)
                            {
                                multiFolderColumnItems.AddRange(new string[]  {"From (System.String)",
                                "To (System.String)",
                                "Cc (System.String)",
                                "Body (System.String)",
                                "Subject (System.String)",
                                "DateTimeReceived (System.String)",
                                "DateTimeSent (System.String)",
                                "ItemSize (System.String)",
                                "PostedTime (System.String)" });
                            }
                            else if (spLibrary.BaseTemplate == 106)
                            {
                                multiFolderColumnItems.AddRange(new string[] {"From (System.String)",
                                "To (System.String)",
                                "Body (System.String)",
                                "Subject (System.String)",
                                "DateTimeReceived (System.String)",
                                "DateTimeSent (System.String)",
                                "ItemSize (System.String)",
                                "AppointmentSequenceNumber (System.String)",
                                "AppointmentState (System.String)",
                                "AppointmentType (System.String)",
                                "Duration (System.String)",
                                "End Time (System.String)",
                                "LegacyFreeBusyStatus (System.String)",
                                "Location (System.String)",
                                "MeetingRequestWasSent (System.String)",
                                "Organizer (System.String)",
                                "ReminderDueBy (System.String)",
                                "ReminderMinutesBeforeStart (System.String)",
                                "Start Time (System.String)",
                                "All Day Event (System.String)",
                                "Recurrence (System.String)",
                                "ToRecipients (System.String)",
                                "CcRecipients (System.String)",
                                "BccRecipients (System.String)" });
                            }
                            else if (spLibrary.BaseTemplate == 105)
                            {
                                multiFolderColumnItems.AddRange(new string[] {"From (System.String)",
                                "To (System.String)",
                                "Cc (System.String)",
                                "Body (System.String)",
                                "Subject (System.String)",
                                "DateTimeReceived (System.String)",
                                "DateTimeSent (System.String)",
                                "ItemSize (System.String)",
                                "Alias (System.String)",
                                "AssistantName (System.String)",
                                "Manager (System.String)",
                                "MiddleName (System.String)",
                                "Mileage (System.String)",
                                "NickName (System.String)",
                                "Notes (System.String)",
                                "OfficeLocation (System.String)",
                                "First Name (System.String)",
                                "Full Name (System.String)",
                                "Last Name (System.String)",
                                "Profession (System.String)",
                                "Surname (System.String)",
                                "Business Phone (System.String)",
                                "Home Phone (System.String)",
                                "Mobile Number (System.String)",
                                "Fax Number (System.String)",
                                "Company (System.String)",
                                "Job Title (System.String)",
                                "Address (System.String)",
                                "Email Address (System.String)" });
                            }
                            else if (spLibrary.BaseTemplate == 107 || spLibrary.BaseTemplate == 171)
                            {
                                multiFolderColumnItems.AddRange(new string[] {"From (System.String)",
                                "To (System.String)",
                                "Cc (System.String)",
                                "Body (System.String)",
                                "Subject (System.String)",
                                "DateTimeReceived (System.String)",
                                "DateTimeSent (System.String)",
                                "ItemSize (System.String)",
                                "ActualWork (System.String)",
                                "BillingInformation (System.String)",
                                "ChangeCount (System.String)",
                                "Companies (System.String)",
                                "CompleteDate (System.String)",
                                "Contacts (System.String)",
                                "DueDate (System.String)",
                                "IsComplete (System.String)",
                                "ReminderMinutesBeforeStart (System.String)",
                                "Owner (System.String)",
                                "% Complete (System.String)",
                                "Sensitivity (System.String)",
                                "StartDate (System.String)",
                                "Task Status (System.String)",
                                "StatusDescription (System.String)",
                                "TotalWork (System.String)" });
                            }
                            else
                            {
                                multiFolderColumnItems.AddRange(new string[]  {"From (System.String)",
                                "To (System.String)",
                                "Cc (System.String)",
                                "Body (System.String)",
                                "Subject (System.String)",
                                "DateTimeReceived (System.String)",
                                "DateTimeSent (System.String)",
                                "ItemSize (System.String)",
                                "PostedTime (System.String)" });
                            }
                        }
                    }
                }

                multiListMapping = new List<ColumnMapping>();

                FolderColumnMapping folderColMap = new FolderColumnMapping(multiFolderColumnItems, multiListColumnItems);
                folderColMap.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
                folderColMap.ShowDialog();
                folderColMap.Dispose();
                if (folderColMap.DialogResult == DialogResult.OK) { multiListMapping = folderColMap.ColumnMappings; }
            }
            catch (Exception ex)
            {
                Logging.GetLogger().WriteToLog("exchangeconnector", "drpMultiList_SelectedIndexChanged", ex.Message);
                multiListMapping = new List<ColumnMapping>();
            }

            if (multiListMapping.Count > 0)
            {
                try
                {
                    if (cmbContainerType.SelectedIndex == 0)
                    {
                        string errorMessage = string.Empty;

                        foreach (ColumnMapping mappedListMapping in multiListMapping)
                        {
                            try
                            {
                                IEnumerable<TreeGridNode> parentNodes = from TreeGridNode node in tvgContainerListMapping.Nodes
                                                                 where node.Tag.ToString() == string.Format("{0}|{1}", cmbFolders.Text.Trim(), drpMultiList.Text.Trim()) && node.RowIndex != -1
                                                                 select node;

                                if (parentNodes.ToList().Count != 0)
                                {
                                    var childNode = from TreeGridNode node in parentNodes.ToList()[0].Nodes
                                                    where node.Tag.ToString() == string.Format("{0}|{1}", mappedListMapping.dbColumn, mappedListMapping.listColumn)
                                                    select node;

                                    if (childNode.ToList().Count == 0)
                                    {
                                        if (childNode.ToList().Count == 0)
                                        {
                                            TreeGridNode newNode = parentNodes.ToList()[0].Nodes.Add(mappedListMapping.dbColumn, mappedListMapping.listColumn, bool.Parse(mappedListMapping.refColumn));
                                            newNode.Tag = string.Format("{0}|{1}", mappedListMapping.dbColumn, mappedListMapping.listColumn);
                                        }

                                        tvgContainerListMapping.ExpandNode(parentNodes.ToList()[0]);
                                    }
                                }
                                else
                                {
                                    IEnumerable<TreeGridNode> duplicateContainer = from TreeGridNode node in tvgContainerListMapping.Nodes
                                                                                   where node.Tag.ToString().StartsWith(string.Format("{0}|", cmbFolders.Text.Trim())) && node.RowIndex != -1
                                                                                   select node;

                                    if (duplicateContainer.ToList().Count > 0)
                                    {
                                        errorMessage = "The selected folder is already mapped with another list";
                                    }
                                    else
                                    {
                                        TreeGridNode newNode = tvgContainerListMapping.Nodes.Add(cmbFolders.Text.Trim(), drpMultiList.Text.Trim(), false);
                                        newNode.Tag = string.Format("{0}|{1}", cmbFolders.Text.Trim(), drpMultiList.Text.Trim());

                                        var childNode = from TreeGridNode node in newNode.Nodes
                                                        where node.Tag.ToString() == string.Format("{0}|{1}", mappedListMapping.dbColumn, mappedListMapping.listColumn)
                                                        select node;

                                        if (childNode.ToList().Count == 0)
                                        {
                                            TreeGridNode childNode1 = newNode.Nodes.Add(mappedListMapping.dbColumn, mappedListMapping.listColumn, bool.Parse(mappedListMapping.refColumn));
                                            childNode1.Tag = string.Format("{0}|{1}", mappedListMapping.dbColumn, mappedListMapping.listColumn);
                                        }

                                        tvgContainerListMapping.ExpandNode(newNode);
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                errorMessage = ex.Message;
                            }
                        }

                        if (errorMessage != string.Empty)
                        {
                            MessageBox.Show(errorMessage, "Folder Mapping", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        }
                    }
                    else if (cmbContainerType.SelectedIndex == 1)
                    {
                        string errorMessage = string.Empty;

                        foreach (ColumnMapping mappedListMapping in multiListMapping)
                        {
                            try
                            {
                                IEnumerable<TreeGridNode> parentNodes = from TreeGridNode node in tvgContainerListMapping.Nodes
                                                                 where node.Tag.ToString() == string.Format("{0}|{1}", cmbFolders.SelectedValue.ToString(), drpMultiList.Text.Trim())
                                                                 select node;

                                if (parentNodes.ToList().Count != 0)
                                {
                                    var childNode = from TreeGridNode node in parentNodes.ToList()[0].Nodes
                                                    where node.Tag.ToString() == string.Format("{0}|{1}", mappedListMapping.dbColumn, mappedListMapping.listColumn)
                                                    select node;

                                    if (childNode.ToList().Count == 0)
                                    {
                                        TreeGridNode newNode = parentNodes.ToList()[0].Nodes.Add(mappedListMapping.dbColumn, mappedListMapping.listColumn, bool.Parse(mappedListMapping.refColumn));
                                        newNode.Tag = string.Format("{0}|{1}", mappedListMapping.dbColumn, mappedListMapping.listColumn);
                                        tvgContainerListMapping.ExpandNode(parentNodes.ToList()[0]);
                                    }
                                }
                                else
                                {
                                    IEnumerable<TreeGridNode> duplicateContainer = from TreeGridNode node in tvgContainerListMapping.Nodes
                                                                                   where node.Tag.ToString().StartsWith(string.Format("{0}|", cmbFolders.SelectedValue.ToString()))
                                                                                   select node;

                                    if (duplicateContainer.ToList().Count > 0)
                                    {
                                        errorMessage = "The selected folder is already mapped with another list";
                                    }
                                    else
                                    {
                                        TreeGridNode newNode = tvgContainerListMapping.Nodes.Add(cmbFolders.Text.Trim(), drpMultiList.Text.Trim(), false);
                                        newNode.Tag = string.Format("{0}|{1}", cmbFolders.SelectedValue.ToString(), drpMultiList.Text.Trim());

                                        TreeGridNode childNode = newNode.Nodes.Add(mappedListMapping.dbColumn, mappedListMapping.listColumn, bool.Parse(mappedListMapping.refColumn));
                                        childNode.Tag = string.Format("{0}|{1}", mappedListMapping.dbColumn, mappedListMapping.listColumn);

                                        tvgContainerListMapping.ExpandNode(newNode);
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                errorMessage = ex.Message;
                            }
                        }

                        if (errorMessage != string.Empty)
                        {
                            MessageBox.Show(errorMessage, "Folder Mapping", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        }
                    }
                }
                catch (Exception ex)
                {
                    Logging.GetLogger().WriteToLog("exchangeconnector", "btnAddMultiMapping_Click", ex.Message);
                }
            }

            this.Cursor = Cursors.Default;
        }
    }
}
