/*
 * Saves and reloads the column mappings of a task that copies database rows into a site library,
 * using XML files under a task folder whose root comes from an optional settings.xml or else a
 * fixed folder under common documents. mappingDetails reads a task's Mappings.xml, returns the
 * mappings and fills the mapping grid with them. TempTaskCreation reads the form's controls and
 * writes Mappings.xml, optional JoinMappings.xml and JoinProperties.xml, and the task's properties
 * file into a folder named after the task. It then starts a TempTaskRunner for that task and
 * closes the form with an OK result.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using System.Xml.Serialization;
using System.Data;
using System.Data.OleDb;
using System.Data.SqlClient;
namespace ExternalConnector
{
    public partial class DBtoSPLibrary : Form
    {
        /// <summary>
        /// Returns the mappings stored in &lt;task root&gt;\&lt;fileName&gt;\Mappings.xml and adds
        /// one grid row per mapping. The task root is the TaskSettings folder when nodeIndex is 0
        /// and the RunnowTasks folder otherwise. Any exception ends the work in the outer catch,
        /// which logs it, so the caller gets the mappings parsed up to that point (possibly none)
        /// and the grid may be only partly filled.
        /// </summary>
        List<ColumnMapping> mappingDetails(string fileName)
        {
            // Created before the try block so a partial list can still be returned after a
            // failure.
            List<ColumnMapping> mapList = new List<ColumnMapping>();
            try
            {

                string strPath = string.Empty;
                // Both branches differ only in the task subfolder name; the settings lookup is the
                // same.
                if (nodeIndex == 0)
                {
                    // The Config folder is created even when nothing is written to it, so the
                    // File.Exists check below never runs against a missing directory.
                    string filepath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                    if (!Directory.Exists(filepath))
                    {
                        Directory.CreateDirectory(filepath);
                    }
                    string filepathsettings = string.Format(@"{0}\settings.xml", filepath);
                    // With no settings.xml, the path is built from the common documents folder and
                    // always has the .xml suffix added to "Mappings".
                    if(!File.Exists(filepathsettings))
                    {
                        strPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", fileName, "Mappings");
                    }
                    else
                    {
                        var xmlRootDocument = System.Xml.Linq.XDocument.Load(filepathsettings);
                        // Every AppdataFolder element overwrites strPath in turn, so when there
                        // are several, the last one with a readable Location wins; with none,
                        // strPath stays empty and the Load below throws into the outer catch.
                        var settings = xmlRootDocument.Descendants("AppdataFolder");

                        foreach (var setting in settings)
                        {

                            try
                            {
                                // An element without a Location child throws here; the error is
                                // logged and the loop moves on, leaving strPath as it was.
                                strPath = string.Format(@"{0}\{1}\{2}\{3}.xml", setting.Element("Location").Value, "TaskSettings", fileName, "Mappings");
                            }
                            catch (Exception ex)
                            {
                                // Only the message is logged; strPath keeps any earlier value.
                                Logger.WriteToLog("DbToSPLibrary", "AppDataFolderRead", ex.Message);
                            }

                        }
                    }


                }
                else
                {

                    string filepath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                    if (!Directory.Exists(filepath))
                    {
                        Directory.CreateDirectory(filepath);
                    }
                    string filepathsettings = string.Format(@"{0}\settings.xml", filepath);
                    if (!File.Exists(filepathsettings))
                    {
                        strPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", fileName, "Mappings");
                    }
                    else
                    {
                        var xmlRootDocument = System.Xml.Linq.XDocument.Load(filepathsettings);
                        var settings = xmlRootDocument.Descendants("AppdataFolder");

                        foreach (var setting in settings)
                        {

                            try
                            {
                                // Same as the TaskSettings branch, but under RunnowTasks, which is
                                // where TempTaskCreation writes its files.
                                strPath = string.Format(@"{0}\{1}\{2}\{3}.xml", setting.Element("Location").Value, "RunnowTasks", fileName, "Mappings");
                            }
                            catch (Exception ex)
                            {
                                Logger.WriteToLog("DbToSPLibrary", "AppDataFolderRead", ex.Message);
                            }

                        }
                    }

                    
                }

                // Every Column element anywhere in the document becomes one mapping, in document
                // order.
                var xmlMappingDetailsDoc = System.Xml.Linq.XDocument.Load(strPath);
                var mappingdetails = xmlMappingDetailsDoc.Descendants("Column");

                foreach (var mappingdetail in mappingdetails)
                {
                    ColumnMapping mapping = new ColumnMapping();
                    mapping.listColumn = mappingdetail.Element("listColumn").Value;
                    // The type is the text after the first '(' in the list column, trimmed. For
                    // "Title (Text)" the split gives "Title " and "Text)", so fldType is "Text)"
                    // with the closing parenthesis kept. A list column without '(' throws
                    // IndexOutOfRangeException and ends the whole load in the outer catch.
                    mapping.fldType = mappingdetail.Element("listColumn").Value.Split('(')[1].Trim();
                    mapping.dbColumn = mappingdetail.Element("dbColumn").Value;
                    // A missing listColumn, dbColumn or refColumn element throws
                    // NullReferenceException, so every Column element must carry all three.
                    mapping.refColumn = mappingdetail.Element("refColumn").Value;
                    mapList.Add(mapping);
                }
                List<string> columns = new List<string>();
                List<string> columnsdb = new List<string>();
                // The grid is filled only after all mappings are parsed, so a parse failure adds
                // no rows at all.
                for (int i = 0; i <= mapList.Count - 1; i++)
                {
                    // The lists are rebuilt per row because each row's combo cells can hold a
                    // different item set.
                    columns = new List<string>();
                    columnsdb = new List<string>();
                    // Rows[i] is the row just added only when the grid has no rows before this
                    // loop.
                    gridColumnMapping.Rows.Add();
                    ColumnMapping map = mapList[i];
                    DataGridViewComboBoxCell dl = (DataGridViewComboBoxCell)gridColumnMapping.Rows[i].Cells[0];
                    // The combo items are copied as strings so the saved value can be tested
                    // against them.
                    foreach (var item in dl.Items)
                    {
                        columns.Add(item.ToString());
                    }
                    // A saved value is set only when it is one of the cell's items, since a combo
                    // cell value outside its items is rejected by the grid; otherwise the cell
                    // stays empty.
                    if (columns.Contains(map.listColumn))
                    {
                        dl.Value = map.listColumn;
                    }
                    DataGridViewComboBoxCell db = (DataGridViewComboBoxCell)gridColumnMapping.Rows[i].Cells[1];
                    foreach (var item1 in db.Items)
                    {
                        columnsdb.Add(item1.ToString());
                    }
                    if (columnsdb.Contains(map.dbColumn))
                    {
                        db.Value = map.dbColumn;
                    }
                    DataGridViewCheckBoxCell cb = (DataGridViewCheckBoxCell)gridColumnMapping.Rows[i].Cells[2];
                    // refColumn must be "True" or "False" (any case); any other text throws
                    // FormatException, which stops filling the remaining rows.
                    cb.Value = bool.Parse(map.refColumn);
                }
            }
            catch (Exception exp)
            {
                Logger.WriteToLog("DbToSPLibrary()", "mappingDetails()", exp.Message);
            }
            return mapList;
        }
        #region Temp Task
        /// <summary>
        /// Validates the connection name, then writes every task file into &lt;RunnowTasks
        /// root&gt;\&lt;name&gt; and opens the runner. The order matters: the name checks return
        /// before any folder or file is created, and the properties file is written last, after the
        /// mapping and join files.
        /// </summary>
        public void TempTaskCreation()
        {
            //1.Creating Directory
            try
            {
                // Stays empty when settings.xml exists but has no usable AppdataFolder Location,
                // so the folder is then resolved relative to the working directory.
                string mainpath = string.Empty;
                string filepath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                if (!Directory.Exists(filepath))
                {
                    Directory.CreateDirectory(filepath);
                }
                string filepathsettings = string.Format(@"{0}\settings.xml", filepath);
                if (!File.Exists(filepathsettings))
                {
                    mainpath = string.Format("{0}\\{1}\\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks");
                }
                else
                {
                    var xmlRootDocument = System.Xml.Linq.XDocument.Load(filepathsettings);
                    var settings = xmlRootDocument.Descendants("AppdataFolder");

                    // As in mappingDetails, the last AppdataFolder with a readable Location
                    // decides the root.
                    foreach (var setting in settings)
                    {

                        try
                        {
                            mainpath = string.Format(@"{0}\{1}", setting.Element("Location").Value, "RunnowTasks");
                        }
                        catch (Exception ex)
                        {
                            Logger.WriteToLog("DbToSPLibrary", "AppDataFolderRead", ex.Message);
                        }

                    }
                }



                // An empty or whitespace name stops the save before anything is written.
                if (textBoxTaskName.Text.Trim() == string.Empty)
                {
                    MessageBox.Show("Connection name cannot be empty", "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return;
                }
                else
                {
                    // A duplicate name is rejected only when not editing; in edit mode the
                    // existing task's files are overwritten.
                    if (taskExists(mainpath + @"\" + textBoxTaskName.Text.Trim()) == true && isEditMode == false)
                    {
                        MessageBox.Show("Connection with the same name already exists. Create a connection with an unique name", "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        return;
                    }
                }




                String mainFolderPath = mainpath;
                string name = textBoxTaskName.Text.Trim();
                if (!Directory.Exists(mainFolderPath))
                {
                    Directory.CreateDirectory(mainFolderPath);
                }


                //2. Creating XML for TaskProperties
                DataTable dt = new DataTable("TaskProperties");
                dt.Columns.Add("Description");
                dt.Columns.Add("TaskType");
                dt.Columns.Add("DestinationUrl");
                dt.Columns.Add("DestSpAuthenticationType");
                dt.Columns.Add("DestWndUserName");
                dt.Columns.Add("WndCredType");
                dt.Columns.Add("FedAuthUrl");
                dt.Columns.Add("DataSourceProvider");
                dt.Columns.Add("DataSource");
                dt.Columns.Add("OdbcDriver");
                dt.Columns.Add("DbAuthType");
                dt.Columns.Add("DbUserName");
                dt.Columns.Add("DataBaseName");
                dt.Columns.Add("TableName");
                dt.Columns.Add("SrcSPUrl");
                dt.Columns.Add("SrcSpAuthType");
                dt.Columns.Add("SrcWndUserName");
                dt.Columns.Add("SrcWndCredType");
                dt.Columns.Add("SrcFedAuthUrl");
                dt.Columns.Add("DestList");
                dt.Columns.Add("ListCreated");
                dt.Columns.Add("ListTemplateType");
                dt.Columns.Add("SrcList");
                dt.Columns.Add("QueryType");
                dt.Columns.Add("SelectStatement");
                dt.Columns.Add("OverWriteConditions");
                dt.Columns.Add("RdbDestination");
                dt.Columns.Add("RdbPublish");
                dt.Columns.Add("PublishUrl");
                dt.Columns.Add("PublishListName");
                dt.Columns.Add("PublishFileName");
                dt.Columns.Add("PublishFileFormat");
                dt.Columns.Add("PublishWndCredType");
                dt.Columns.Add("PublishOverwriteConditions");
                dt.Columns.Add("PublishAuthType");
                dt.Columns.Add("PublishUsername");
                dt.Columns.Add("AutoSync");
                dt.Columns.Add("ExportChecked");
                dt.Columns.Add("ExportPath");
                dt.Columns.Add("CompleteAction");
                dt.Columns.Add("AdName");
                dt.Columns.Add("AdUserName");
                dt.Columns.Add("ItemFilterSettings");
                dt.Columns.Add("FolderFilterSettings");
                dt.Columns.Add("SelectedFolderOption");
                dt.Columns.Add("MailItemSettings");
                dt.Columns.Add("MultipleList");
                dt.Columns.Add("TemplateName");
                DataRow dr = dt.NewRow();
                // The fixed task type and the cleared fields of other task kinds keep the file in
                // the common layout that other task types use.
                dr["TaskType"] = "dbtosplibrary";
                dr["AdName"] = string.Empty;
                dr["AdUserName"] = string.Empty;
                // Booleans are stored in the string columns as "True" or "False".
                dr["RdbDestination"] = true;
                dr["RdbPublish"] = false;
                dr["AutoSync"] = checkBoxAutoSync.Checked;
                dr["TableName"] = string.Empty;
                dr["ExportChecked"] = false;
                dr["ItemFilterSettings"] = string.Empty;
                dr["FolderFilterSettings"] = string.Empty;
                dr["SelectedFolderOption"] = string.Empty;
                dr["MailItemSettings"] = string.Empty;
                dr["MultipleList"] = false;
                dr["TemplateName"] = string.Empty;
                dr["Description"] = textBoxDescription.Text.Trim();

                // The empty value set here is overwritten by the try block below whatever the text
                // is.
                if (textBoxCompleteAction.Text.Trim() == string.Empty)
                {
                    dr["CompleteAction"] = string.Empty;
                }
                try
                {
                    // The completion action is kept only when it names a file that exists now; any
                    // other text is saved as empty.
                    if (File.Exists(textBoxCompleteAction.Text.Trim()))
                    {
                        dr["CompleteAction"] = textBoxCompleteAction.Text.Trim();
                    }
                    else
                    {
                        dr["CompleteAction"] = string.Empty;
                    }
                }
                catch (Exception exp)
                {
                    Logger.WriteToLog("DbToSPLibrary", "CompleteAction", exp.Message);
                }
                dr["ExportPath"] = string.Empty;
                dr["PublishUrl"] = string.Empty;
                dr["PublishListName"] = string.Empty;
                dr["PublishFileName"] = string.Empty;
                dr["PublishFileFormat"] = string.Empty;
                dr["PublishOverwriteConditions"] = string.Empty;
                dr["PublishAuthType"] = string.Empty;
                dr["PublishUsername"] = string.Empty;
                dr["PublishWndCredType"] = string.Empty;
                dr["DestinationUrl"] = textBoxSiteUrl.Text.Trim();
                // Indexes 0 to 2 store the same fields and differ only in the authentication name.
                // An index outside 0 to 3 leaves DestSpAuthenticationType, DestWndUserName,
                // WndCredType and FedAuthUrl unset, and they are written as missing.
                if (comboBoxAuthentication.SelectedIndex == 0)
                {
                    dr["DestSpAuthenticationType"] = "WindowsAuthentication";
                    dr["DestWndUserName"] = cmbSharePointUserName.Text.Trim();
                    // The password box text "storedcredentials", in any case, marks that saved
                    // credentials are used, so the credential type is Default rather than Entered.
                    if (textBoxSitePassword.Text.ToLower() == "storedcredentials")
                    {
                        dr["WndCredType"] = "Default";
                    }
                    else
                    {
                        dr["WndCredType"] = "Entered";
                        ProfileManager _propManager = new ProfileManager();
                        string[] profiles = _propManager.GetProfiles();
                    }
                    dr["FedAuthUrl"] = string.Empty;
                    textBoxSummarySiteUser.Text = cmbSharePointUserName.Text.Trim();
                }
                if (comboBoxAuthentication.SelectedIndex == 1)
                {
                    dr["DestSpAuthenticationType"] = "FormsAuthentication";
                    dr["DestWndUserName"] = cmbSharePointUserName.Text.Trim();
                    if (textBoxSitePassword.Text.ToLower() == "storedcredentials")
                    {
                        dr["WndCredType"] = "Default";
                    }
                    else
                    {
                        dr["WndCredType"] = "Entered";
                        ProfileManager _propManager = new ProfileManager();
                        string[] profiles = _propManager.GetProfiles();
                    }
                    dr["FedAuthUrl"] = string.Empty;
                    textBoxSummarySiteUser.Text = cmbSharePointUserName.Text.Trim();
                }
                if (comboBoxAuthentication.SelectedIndex == 2)
                {
                    dr["DestSpAuthenticationType"] = "CloudAuthentication";
                    dr["DestWndUserName"] = cmbSharePointUserName.Text.Trim();
                    if (textBoxSitePassword.Text.ToLower() == "storedcredentials")
                    {
                        dr["WndCredType"] = "Default";
                    }
                    else
                    {
                        dr["WndCredType"] = "Entered";
                        ProfileManager _propManager = new ProfileManager();
                        string[] profiles = _propManager.GetProfiles();
                    }
                    dr["FedAuthUrl"] = string.Empty;
                    textBoxSummarySiteUser.Text = cmbSharePointUserName.Text.Trim();

                }
                // Federated sign-in stores no user name and reuses the site URL as the federation
                // URL.
                if (comboBoxAuthentication.SelectedIndex == 3)
                {
                    dr["DestSpAuthenticationType"] = "FederatedAuthentication";
                    dr["DestWndUserName"] = string.Empty;
                    dr["FedAuthUrl"] = textBoxSiteUrl.Text.Trim();
                    textBoxSummarySiteUser.Text = "Use Federated Authentication";
                    dr["WndCredType"] = string.Empty;
                }

                // The provider is stored as the combo index, not its text, so the order of the
                // combo's items is part of the saved format.
                dr["DataSourceProvider"] = comboBoxDatabaseType.SelectedIndex;
                dr["DataSource"] = comboBoxServer.Text.Trim();
                // The ODBC driver is stored only for provider index 4.
                if (comboBoxDatabaseType.SelectedIndex == 4)
                {
                    dr["OdbcDriver"] = comboBoxOdbcDriver.SelectedItem;
                }
                else
                {
                    dr["OdbcDriver"] = string.Empty;
                }

                if (radioButtonWindowsAuthentication.Checked)
                {
                    dr["DbAuthType"] = "WindowsAuthentication";
                    dr["DbUserName"] = System.Environment.UserDomainName + "\\" + System.Environment.UserName;
                    textBoxSummarySourceUser.Text = System.Environment.UserDomainName + "\\" + System.Environment.UserName;
                }
                else if (radioButtonSqlAuthentication.Checked)
                {
                    dr["DbAuthType"] = "SqlAuthentication";
                    dr["DbUserName"] = cmbDatabaseUserName.Text.Trim();
                    textBoxSummarySourceUser.Text = cmbDatabaseUserName.Text.Trim();
                }
                else
                {
                    dr["DbAuthType"] = string.Empty;
                    dr["DbUserName"] = string.Empty;
                }
                dr["DataBaseName"] = comboBoxDatabase.Text.Trim();
                // Providers 2 and 3 and an empty database box both save an empty database name,
                // whatever the text read above.
                if (comboBoxDatabaseType.SelectedIndex == 2 || comboBoxDatabaseType.SelectedIndex == 3)
                {
                    dr["DataBaseName"] = string.Empty;
                }
                if (comboBoxDatabase.Text.Trim() == "")
                {
                    dr["DataBaseName"] = string.Empty;
                }
                dr["SrcSPUrl"] = string.Empty;
                dr["SrcSpAuthType"] = string.Empty;
                dr["SrcWndUserName"] = string.Empty;
                dr["SrcList"] = string.Empty;
                dr["SrcWndCredType"] = string.Empty;
                dr["DestList"] = comboBoxLibrary.Text.Trim();
                dr["ListCreated"] = "false";
                dr["ListTemplateType"] = string.Empty;
                // If neither query radio button is checked, QueryType and SelectStatement stay
                // unset.
                if (radioButtonManualQuery.Checked)
                {
                    dr["QueryType"] = "Manual";
                    dr["SelectStatement"] = textBoxQuery.Text.Trim();
                }
                if (radioButtonQueryBuilder.Checked)
                {
                    dr["QueryType"] = "QueryBuilder";
                    dr["SelectStatement"] = txtBuiltQuery.Text.Trim();
                }
                // The overwrite rule is fixed and cannot be chosen on this form.
                dr["OverWriteConditions"] = "Update the existing list item";

                // The mapping grid and the new-column grid both add to this one list, so
                // Mappings.xml holds existing-column mappings first, then new columns.
                ColumnMappingList maplist = new ColumnMappingList();
                string ListCol;
                string DbCol;
                string isiKey;
                for (int i = 0; i <= gridColumnMapping.Rows.Count - 1; i++)
                {
                    ColumnMapping map = new ColumnMapping();
                    try
                    {
                        DataGridViewComboBoxCell cell = gridColumnMapping.Rows[i].Cells[0] as DataGridViewComboBoxCell;
                        DataGridViewComboBoxCell cellValue = gridColumnMapping.Rows[i].Cells[1] as DataGridViewComboBoxCell;
                        DataGridViewCheckBoxCell cb = gridColumnMapping.Rows[i].Cells[2] as DataGridViewCheckBoxCell;
                        // A row is saved only when both the list and database combos have a value;
                        // partly filled rows are skipped without a message.
                        if (cell.Value != null && cellValue.Value != null)
                        {
                            ListCol = cell.Value.ToString();
                            DbCol = cellValue.Value.ToString();
                            object isikeyobj = cb.Value;
                            // An unset check box is saved as "false". A set one is saved as the
                            // value's ToString, such as "True", which bool.Parse in mappingDetails
                            // accepts.
                            if (isikeyobj != null)
                            {
                                isiKey = isikeyobj.ToString();
                            }
                            else
                            {
                                isiKey = "false";
                            }
                        }
                        else
                        {
                            ListCol = null;
                            DbCol = null;
                            isiKey = null;
                        }
                        if (ListCol != null && DbCol != null)
                        {
                            map.listColumn = ListCol;
                            map.dbColumn = DbCol;
                            map.refColumn = isiKey;
                            maplist.mappingDetails.Add(map);
                        }
                    }
                    catch (Exception ex)
                    {
                        Logger.WriteToLog("TaskSchedule", "Schedule_Save()", ex.Message);
                        MessageBox.Show("Column mapping in row " + (i + 1) + " could not be saved: " + ex.Message, "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                }
                try
                {
                    for (int i = 0; i <= gridMetadata.Rows.Count - 1; i++)
                    {
                        try
                        {
                            ColumnMapping map = new ColumnMapping();
                            DataGridViewTextBoxCell cell = gridMetadata.Rows[i].Cells[0] as DataGridViewTextBoxCell;
                            DataGridViewComboBoxCell fieldtype = gridMetadata.Rows[i].Cells[1] as DataGridViewComboBoxCell;
                            DataGridViewComboBoxCell columnvalue = gridMetadata.Rows[i].Cells[2] as DataGridViewComboBoxCell;
                            // New columns need a name and a source column; their type comes from
                            // the second cell.
                            if (cell.Value != null && columnvalue.Value != null)
                            {
                                // The list column is written as "name (type)", which is the form
                                // that mappingDetails splits on '('. For name "Amount" and a type
                                // that GetColumnType maps to "Number", the result is "Amount
                                // (Number)". An empty type cell throws here and only this row is
                                // skipped.
                                ListCol = string.Format(@"{0 } ({1})", cell.Value.ToString(), GetColumnType(fieldtype.Value.ToString()));
                                DbCol = columnvalue.Value.ToString();
                                // New columns are never saved as key columns.
                                isiKey = "false";
                            }
                            else
                            {
                                ListCol = null;
                                DbCol = null;
                                isiKey = null;
                            }
                            if (ListCol != null && DbCol != null)
                            {
                                map.listColumn = ListCol;
                                map.dbColumn = DbCol;
                                map.refColumn = isiKey;
                                maplist.mappingDetails.Add(map);
                            }
                        }
                        catch (Exception ex)
                        {
                            Logger.WriteToLog("TaskSchedule", "Schedule_Save()", ex.Message);
                            MessageBox.Show("New column in row " + (i + 1) + " could not be saved: " + ex.Message, "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        }
                    }
                }
                catch (Exception ex)
                {
                    Logger.WriteToLog("TaskSchedule", "Schedule_Save()", ex.Message);
                }


                //Creating xml document for Mappings
                Directory.CreateDirectory(string.Format("{0}\\{1}", mainFolderPath, name));
                XmlSerializer s = new XmlSerializer(typeof(ColumnMappingList));
                // The writer overwrites any existing Mappings.xml, which is how edit mode replaces
                // the old mappings.
                StreamWriter w = new StreamWriter(mainFolderPath + "\\" + name + "\\Mappings.xml");
                s.Serialize(w, maplist);
                w.Close();



                //3.JoinDetails


                if (joinPreviewDetails.Count > 0)
                {
                    //Create Join Mapping Xml 

                    try
                    {
                        // Any failure in this join block is logged and the save goes on, so the
                        // task can be saved without its join files.
                        Directory.CreateDirectory(string.Format("{0}\\{1}", mainFolderPath, name));
                        XmlSerializer sJoin = new XmlSerializer(typeof(JoinMappingList));
                        StreamWriter wJoin = new StreamWriter(mainFolderPath + "\\" + name + "\\JoinMappings.xml");
                        JoinMappingList joinMapping = new JoinMappingList();

                        foreach (JoinMapping joinmap in joinPreviewDetails)
                        {
                            try
                            {
                                // The join mappings are serialized in the order of
                                // joinPreviewDetails.
                                joinMapping.mappingDetails.Add(joinmap);

                            }
                            catch (Exception ex)
                            {
                                Logger.WriteToLog("DbToSPLibrary", "WriteJoinMappings", ex.Message);
                            }


                        }
                        sJoin.Serialize(wJoin, joinMapping);
                        wJoin.Close();


                        //Creating xml document for Columnconditions, selectedtables and selectedcolumns

                        DataTable dtjoin = new DataTable("JoinMappings");
                        dtjoin.Columns.Add("WhereQuery");
                        dtjoin.Columns.Add("ColumnConditions");
                        dtjoin.Columns.Add("SelectedTables");
                        dtjoin.Columns.Add("SelectedColumns");
                        dtjoin.Columns.Add("FinalQuery");

                        // The row starts with DBNull in each column. Adding a string to a DBNull
                        // value concatenates its empty text, so the first append yields just the
                        // item and its separator.
                        DataRow drjoin = dtjoin.NewRow();
                        drjoin["WhereQuery"] = where;
                        if (columnconditionlist.Count > 0)
                        {
                            // The conditions are joined with '|' and empty entries are skipped.
                            // For "a=1", "" and "b=2" the loop builds "a=1|b=2|", and TrimEnd
                            // removes the trailing bar to give "a=1|b=2".
                            foreach (string column in columnconditionlist)
                            {
                                try
                                {
                                    if (column != "")
                                    {
                                        drjoin["ColumnConditions"] = drjoin["ColumnConditions"] + column + "|";

                                    }
                                }
                                catch (Exception ex)
                                {
                                    Logger.WriteToLog("DbToSPLibrary", "WriteJoinMappings", ex.Message);
                                }
                            }
                            drjoin["ColumnConditions"] = drjoin["ColumnConditions"].ToString().TrimEnd('|');
                        }
                        if (tables.Count > 0)
                        {
                            // The tables are joined with commas. For "Orders" and "Customers" the
                            // loop builds "Orders,Customers," and TrimEnd gives
                            // "Orders,Customers". With no tables the column stays unset.
                            foreach (string tble in tables)
                            {
                                try
                                {
                                    drjoin["SelectedTables"] = drjoin["SelectedTables"] + tble + ",";
                                }
                                catch (Exception ex)
                                {
                                    Logger.WriteToLog("DbToSPLibrary", "WriteJoinMappings", ex.Message);
                                }
                            }
                            drjoin["SelectedTables"] = drjoin["SelectedTables"].ToString().TrimEnd(',');
                        }
                        if (selectedcolumns.Count > 0)
                        {
                            // The selected columns are comma-joined the same way; unlike the
                            // tables, an empty list is saved as an empty string rather than left
                            // unset.
                            foreach (string selcolumn in selectedcolumns)
                            {
                                try
                                {
                                    drjoin["SelectedColumns"] = drjoin["SelectedColumns"] + selcolumn + ",";

                                }
                                catch (Exception ex)
                                {
                                    Logger.WriteToLog("DbToSPLibrary", "WriteJoinMappings", ex.Message);
                                }
                            }
                            drjoin["SelectedColumns"] = drjoin["SelectedColumns"].ToString().TrimEnd(',');
                        }
                        else
                        {
                            drjoin["SelectedColumns"] = string.Empty;
                        }
                        drjoin["FinalQuery"] = FinalQuery;
                        dtjoin.Rows.Add(drjoin);
                        // WriteXml writes the table name JoinMappings as the row element of
                        // JoinProperties.xml.
                        dtjoin.WriteXml(mainFolderPath + "\\" + name + "\\JoinProperties.xml");



                    }
                    catch (Exception ex)
                    {
                        Logger.WriteToLog("DbToSPLibrary", "WriteJoinMappings", ex.Message);
                    }
                }
                // The folder already exists at this point, because Mappings.xml was written into
                // it; the check leaves it unchanged.
                if (!Directory.Exists(string.Format("{0}\\{1}", mainFolderPath, name)))
                {
                    Directory.CreateDirectory(string.Format("{0}\\{1}", mainFolderPath, name));
                }
                // The properties row is added only now, so every field set above, including those
                // set in the grid and join steps, is in it when it is written.
                dt.Rows.Add(dr);

                // The properties file is named after the task, inside the task's own folder, e.g.
                // <root>\Nightly\Nightly.xml for a task named Nightly.
                dt.WriteXml(mainFolderPath + "\\" + name + "\\" + name + ".xml");
                Logger.WriteToLog("DbToSPLibrary", "TempTaskCreation()", "Task " + name + " is scheduled");

                // The runner gets the trimmed task name, the same name used for the folder, so it
                // can find these files.
                TempTaskRunner run = new TempTaskRunner(textBoxTaskName.Text.Trim());
                run.Show();
                // Setting DialogResult before Close lets the caller that showed this form as a
                // dialog see that the save succeeded.
                DialogResult = DialogResult.OK;
                Close();
            }
            catch (Exception ex)
            {
                Logger.WriteToLog("TaskSchedule", "TaskScheduler()", ex.Message);
                MessageBox.Show(ex.Message, "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        #endregion
    }
}
