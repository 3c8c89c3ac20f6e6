/*
 * Manages the schedule and column-mapping setup screens of a partial form that copies list data
 * into a database table. Saved schedule values are pushed into one of five panels. Mappings XML is
 * located through an optional settings.xml under common application data, then loaded into
 * DataGridView2. A connection string is built for SQL Server, Oracle or ODBC and used to list the
 * available tables. The field nodeIndex chooses between the scheduled-task folders and the run-now
 * folders, and treeSelectedNode names the task folder; PathQuery also writes logFolder and
 * historyPath. The grid's combo cells need their item lists filled before LoadMappingDetails runs,
 * because it only selects values already offered.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Odbc;
using System.Data.OracleClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using System.Xml.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.Exchange.WebServices.Data;
using Microsoft.SharePoint.Client;
using Pelvera.Windows.Application;

namespace ExternalConnector
{
	public partial class SPToDataSource : System.Windows.Forms.Form
	{
		/// <summary>
		/// Not wrapped in try/catch, so a malformed StartTime, DaysInterval, WeeksInterval,
		/// DayOfMonth or StartDate throws a FormatException out to the caller.
		/// </summary>
		private void LoadScheduleDetails(GetScheduleDetails e)
		{
			// IndexOf returns -1 when the type text is not an item, and setting SelectedIndex to
			// -1 leaves the combo with no selection.
			int index = this.cmbschtype.Items.IndexOf(e.ScheduleType);
			this.cmbschtype.SelectedIndex = index;
			// All five panels are hidden first so that only the panel chosen by the branch below
			// ends up visible and docked on top.
			this.pnldaily.Visible = false;
			this.pnlweekly.Visible = false;
			this.pnlmonthly.Visible = false;
			this.pnlonce.Visible = false;
			this.pnlwhenidle.Visible = false;
			this.txtSchName.Text = e.TaskName;
			this.optEnableTask.Checked = true;
            this.dtpDyStartTime.Enabled = true;
			this.dtpdstarttime.Enabled = true;
			// Parsed with the current culture, so the saved string must be in a format that
			// culture accepts.
			this.dtpdystarttime.Value = System.DateTime.Parse(e.StartTime);
			// CompareString with false is a binary comparison, so "daily" in lower case would not
			// match here and would reach the final fallback branch instead.
			if (Operators.CompareString(e.ScheduleType, "Daily", false) == 0)
			{
				this.pnldaily.Visible = true;
				this.pnldaily.Dock = DockStyle.Fill;
				this.pnldaily.BringToFront();
				this.txttaskrepeat.Value = decimal.Parse(e.DaysInterval);
			}
			else if (Operators.CompareString(e.ScheduleType, "Monthly", false) == 0)
			{
				this.pnlmonthly.Visible = true;
				this.pnlmonthly.Dock = DockStyle.Fill;
				this.pnlmonthly.BringToFront();
				this._selectedMonths = e.SelectedMonths;
				// The run type is lower-cased before comparing, so any casing of monthlydayofweek
				// selects the week-part and weekday combos; every other run type fills the
				// day-of-month number instead.
				if (Operators.CompareString(e.ScheduleRunType.ToLower(), "monthlydayofweek", false) == 0)
				{
					this.rdbedit3.Checked = true;
					this.cmbedit3.Text = e.WeekPart;
					this.cmbmonit32.Text = e.WeekDays;
					SelectMonths selectMonths = new SelectMonths(e.SelectedMonths);
				}
				else
				{
					this.txtmonthrepeat.Value = decimal.Parse(e.DayOfMonth);
				}
			}
			else if (Operators.CompareString(e.ScheduleType, "Weekly", false) == 0)
			{
				// All seven day boxes are cleared first so that only the days listed in
				// SelectedWeekDays remain checked.
				this.chkmon.Checked = false;
				this.chktue.Checked = false;
				this.chkwed.Checked = false;
				this.chkthur.Checked = false;
				this.chkfri.Checked = false;
				this.chksat.Checked = false;
				this.chksun.Checked = false;
				string[] array = null;
				// The separator includes the spaces, so "MONDAY | FRIDAY" yields two tokens that
				// check chkmon and chkfri. The tokens are compared case-sensitively against
				// upper-case names, so "Monday" checks nothing.
				array = Strings.Split(e.SelectedWeekDays, " | ", -1, CompareMethod.Binary);
				int num = 0;
				// UBound returns the last index, so <= visits every element; an empty
				// SelectedWeekDays gives one empty token that matches no day.
				while (num <= Information.UBound(array, 1))
				{
					string a = array[num];
					if (Operators.CompareString(a, "MONDAY", false) == 0)
					{
						this.chkmon.Checked = true;
					}
					else if (Operators.CompareString(a, "TUESDAY", false) == 0)
					{
						this.chktue.Checked = true;
					}
					else if (Operators.CompareString(a, "WEDNESDAY", false) == 0)
					{
						this.chkwed.Checked = true;
					}
					else if (Operators.CompareString(a, "THURSDAY", false) == 0)
					{
						this.chkthur.Checked = true;
					}
					else if (Operators.CompareString(a, "FRIDAY", false) == 0)
					{
						this.chkfri.Checked = true;
					}
					else if (Operators.CompareString(a, "SATURDAY", false) == 0)
					{
						this.chksat.Checked = true;
					}
					else if (Operators.CompareString(a, "SUNDAY", false) == 0)
					{
						this.chksun.Checked = true;
					}
					num++;
				}
				this.pnlweekly.Visible = true;
				this.pnlweekly.Dock = DockStyle.Fill;
				this.pnlweekly.BringToFront();
				this.txtwkday.Value = decimal.Parse(e.WeeksInterval);
			}
			else if (Operators.CompareString(e.ScheduleType, "Once", false) == 0)
			{
				this.pnlonce.Visible = true;
				this.pnlonce.Dock = DockStyle.Fill;
				this.pnlonce.BringToFront();
				this.txtoncetime.Value = System.DateTime.Parse(e.StartDate);
			}
			else if (Operators.CompareString(e.ScheduleType, "When idle", false) == 0)
			{
				this.pnlwhenidle.Visible = true;
				this.pnlwhenidle.Dock = DockStyle.Fill;
				this.pnlwhenidle.BringToFront();
			}
			else if (Operators.CompareString(e.ScheduleType, "At System startup", false) != 0)
			{
				if (Operators.CompareString(e.ScheduleType, "At Logon", false) != 0)
				{
					this.pnldaily.Visible = true;
					this.pnldaily.Dock = DockStyle.Fill;
					this.pnldaily.BringToFront();
					this.txttaskrepeat.Value = decimal.Parse(e.DaysInterval);
				}
			}
		}
        /// <summary>
        /// Returns the mappings read from the file and also adds one grid row per mapping. Any
        /// exception is logged, and whatever was collected before the failure is returned, so a
        /// missing file gives an empty list.
        /// </summary>
        private List<ColumnMapping> LoadMappingDetails(string tId)
        {
            var mappingColumnsToBeUpdated = new List<ColumnMapping>();
            try
            {
                string MappingFile = string.Empty;
                // The two branches differ only in the subfolder: TaskSettings when nodeIndex is 0,
                // RunnowTasks otherwise.
                if (this.nodeIndex == 0)
                {
                    string FolderPath = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                    if (!Directory.Exists(FolderPath))
                    {
                        Directory.CreateDirectory(FolderPath);
                    }
                    string settingsPath = string.Format(@"{0}\settings.xml", FolderPath);
                    if (!System.IO.File.Exists(settingsPath))
                    {
                        // With no settings.xml, the default is under common documents; for tId
                        // "T1" the name ends in
                        // ExternalDataConnector2x\TaskSettings\T1\Mappings.xml.
                        MappingFile = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", tId, "Mappings");
                    }
                    else
                    {
                        XDocument configXMLDoc = XDocument.Load(settingsPath);
                        var folderElements = configXMLDoc.Descendants("AppdataFolder");
                        // Each AppdataFolder element overwrites MappingFile, so the last one wins.
                        // An element without Location throws, is logged, and leaves the earlier
                        // value in place.
                        foreach (var element in folderElements)
                        {
                            var el = element;
                            try
                            {
                                // For Location "D:\Data" and tId "T1" this gives
                                // D:\Data\TaskSettings\T1\Mappings.xml.
                                MappingFile = string.Format(@"{0}\{1}\{2}\{3}.xml", el.Element("Location").Value, "TaskSettings", tId, "Mappings");
                            }
                            catch (Exception ex)
                            {
                                new AppLogger().WriteToLog("frmSPDetails", "AppDataFolderRead", ex.Message);
                            }
                        }
                    }
                }
                else
                {
                    string FolderPath = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                    if (!Directory.Exists(FolderPath))
                    {
                        Directory.CreateDirectory(FolderPath);
                    }
                    string settingsPath = string.Format(@"{0}\settings.xml", FolderPath);
                    if (!System.IO.File.Exists(settingsPath))
                    {
                        MappingFile = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", tId, "Mappings");
                    }
                    else
                    {
                        XDocument configXMLDoc = XDocument.Load(settingsPath);
                        var folderElements = configXMLDoc.Descendants("AppdataFolder");
                        foreach (var element in folderElements)
                        {
                            var el = element;
                            try
                            {
                                MappingFile = string.Format(@"{0}\{1}\{2}\{3}.xml", el.Element("Location").Value, "RunnowTasks", tId, "Mappings");
                            }
                            catch (Exception ex)
                            {
                                new AppLogger().WriteToLog("frmSPDetails", "AppDataFolderRead", ex.Message);
                            }
                        }
                    }
                }
                // If settings.xml had no usable AppdataFolder, MappingFile is still empty, Load
                // throws, and the outer catch returns an empty list.
                XDocument xdoc = XDocument.Load(MappingFile);
                var columns = xdoc.Descendants("Column");
                foreach (var col in columns)
                {
                    ColumnMapping columnMapping = new ColumnMapping();
                    columnMapping.listColumn = col.Element("listColumn").Value;
                    // Takes the text after the first '(' and trims only whitespace. "Title (Text)"
                    // yields "Text)". A name with no '(' throws IndexOutOfRangeException before
                    // Add, so the grid is not filled at all.
                    columnMapping.fldType = col.Element("listColumn").Value.Split('(')[1].Trim();
                    columnMapping.dbColumn = col.Element("dbColumn").Value;
                    columnMapping.refColumn = col.Element("refColumn").Value;
                    mappingColumnsToBeUpdated.Add(columnMapping);
                }

                var mappingSp = new List<string>();
                var mappingDb = new List<string>();
                // Uses Rows[i] right after each Rows.Add, which lines up only when the grid held
                // no rows before this call.
                for (int i = 0; i <= mappingColumnsToBeUpdated.Count - 1; i++)
                {
                    mappingSp = new List<string>();
                    mappingDb = new List<string>();
                    this.DataGridView2.Rows.Add();
                    ColumnMapping colmapping = mappingColumnsToBeUpdated[i];
                    // Cells 0 and 1 must be combo cells and cell 2 a check-box cell, otherwise the
                    // cast throws and the outer catch stops the remaining rows.
                    var dgvcb = (DataGridViewComboBoxCell)this.DataGridView2.Rows[i].Cells[0];
                    foreach (var item in dgvcb.Items)
                    {
                        mappingSp.Add(item.ToString());
                    }
                    // A saved column that is no longer among the cell's items leaves the cell
                    // blank instead of holding a value outside its list.
                    if (mappingSp.Contains(colmapping.listColumn))
                    {
                        dgvcb.Value = colmapping.listColumn;
                    }
                    var dgvcb2 = (DataGridViewComboBoxCell)this.DataGridView2.Rows[i].Cells[1];
                    foreach (var item in dgvcb2.Items)
                    {
                        mappingDb.Add(item.ToString());
                    }
                    if (mappingDb.Contains(colmapping.dbColumn))
                    {
                        dgvcb2.Value = colmapping.dbColumn;
                    }
                    var dgvchk = (DataGridViewCheckBoxCell)this.DataGridView2.Rows[i].Cells[2];
                    // bool.Parse accepts "True" or "false" in any casing. Any other text throws,
                    // and the outer catch ends filling at this row.
                    dgvchk.Value = bool.Parse(colmapping.refColumn);
                }
            }
            catch (Exception ex)
            {
                new AppLogger().WriteToLog("frmSPDetails()", "mappingDetails()", ex.Message);
            }
            return mappingColumnsToBeUpdated;
        }
		private void btntesttitle_Click(object sender, EventArgs e)
		{
			// The server text is emptied before ConnectionWizard runs, so nothing typed earlier
			// carries over.
			this.TextBox2.Text = string.Empty;
			this.ConnectionWizard();
		}
		/// <summary>
		/// Allows only digits and backspace (character code 8). Digits are refused once txtwkday
		/// already holds 4 characters, while backspace is always accepted. The length checked is
		/// txtwkday's, whichever box raised the event.
		/// </summary>
		private void TextBox3_KeyPress(object sender, KeyPressEventArgs e)
		{
			if (!char.IsNumber(e.KeyChar) & Strings.Asc(e.KeyChar) != 8)
			{
				e.Handled = true;
			}
			else if (Strings.Len(this.txtwkday.Text) == 4 & char.IsNumber(e.KeyChar))
			{
				e.Handled = true;
			}
		}
		/// <summary>
		/// Same digit filter, capped at 2 characters of txtmonthrepeat, which fits a day of month.
		/// </summary>
		private void TextBox5_KeyPress(object sender, KeyPressEventArgs e)
		{
			if (!char.IsNumber(e.KeyChar) & Strings.Asc(e.KeyChar) != 8)
			{
				e.Handled = true;
			}
			else if (Strings.Len(this.txtmonthrepeat.Text) == 2 & char.IsNumber(e.KeyChar))
			{
				e.Handled = true;
			}
		}
		private void rdbdaily_CheckedChanged(object sender, EventArgs e)
		{
			// The day-of-month number and its button are usable only while rdbdaily is selected in
			// the monthly panel.
			this.txtmonthrepeat.Enabled = this.rdbdaily.Checked;
			this.btmonrepeat.Enabled = this.rdbdaily.Checked;
		}
		private void chkBoldResults_CheckedChanged(object sender, EventArgs e)
		{
			// The week-part and weekday combos and Button4 follow rdbedit3, the day-of-week option
			// of the monthly panel.
			this.cmbedit3.Enabled = this.rdbedit3.Checked;
			this.cmbmonit32.Enabled = this.rdbedit3.Checked;
			this.Button4.Enabled = this.rdbedit3.Checked;
		}
		private void btmonth_Click(object sender, EventArgs e)
		{
			// The dialog opens with the current month selection. Cancelling keeps _selectedMonths
			// unchanged, and the using block disposes the dialog after ShowDialog returns.
			SelectMonths selectMonths = new SelectMonths(this._selectedMonths);
			selectMonths.StartPosition = FormStartPosition.CenterScreen;
			selectMonths.ShowDialog();
			try
			{
				using (SelectMonths selectMonths2 = selectMonths)
				{
					if (selectMonths2.DialogResult == DialogResult.OK)
					{
						this._selectedMonths = selectMonths2._selectedMonths;
					}
				}
			}
			catch (Exception ex)
			{
				new AppLogger().WriteToLog("ScheduleSettings", "cmdMonths_Click()", ex.Message);
			}
		}
		/// <summary>
		/// Same digit filter, capped at 4 characters of txttaskrepeat.
		/// </summary>
		private void TextBox1_KeyPress(object sender, KeyPressEventArgs e)
		{
			if (!char.IsNumber(e.KeyChar) & Strings.Asc(e.KeyChar) != 8)
			{
				e.Handled = true;
			}
			else if (Strings.Len(this.txttaskrepeat.Text) == 4 & char.IsNumber(e.KeyChar))
			{
				e.Handled = true;
			}
		}
		/// <summary>
		/// Resolves logFolder the same way LoadMappingDetails resolves its base folder, then builds
		/// historyPath from it. Both fields keep the new values as side effects.
		/// </summary>
		private string PathQuery()
		{
			string historyPath;
			string FolderPath = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
			if (!Directory.Exists(FolderPath))
			{
				Directory.CreateDirectory(FolderPath);
			}
			string settingsPath = string.Format("{0}\\settings.xml", FolderPath);
			if (!System.IO.File.Exists(settingsPath))
			{
				this.logFolder = string.Format("{0}\\{1}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x");
			}
			else
			{
				XDocument configXMLDoc = XDocument.Load(settingsPath);
				var folderElements = configXMLDoc.Descendants("AppdataFolder");
				foreach (var element in folderElements)
				{
					var el = element;
					try
					{
						// The last AppdataFolder element wins. If settings.xml exists but has no
						// such element, logFolder keeps whatever value it had before the call.
						this.logFolder = string.Format("{0}", el.Element("Location").Value);
					}
					catch (Exception ex)
					{
						new AppLogger().WriteToLog("SPToDataSource", "AppDataFolderRead", ex.Message);
					}
				}
			}
			if (this.nodeIndex == 0)
			{
				// For logFolder "D:\Data" and node "Task1", nodeIndex 0 gives
				// D:\Data\TaskHistory\Task1 and any other index gives
				// D:\Data\RunnowTasks\Task1\TaskHistory.
				this.historyPath = string.Format("{0}\\{1}\\{2}", this.logFolder, "TaskHistory", this.treeSelectedNode);
			}
			else
			{
				this.historyPath = string.Format("{0}\\{1}\\{2}\\{3}", this.logFolder, "RunnowTasks", this.treeSelectedNode, "TaskHistory");
			}
			historyPath = this.historyPath;
			return historyPath;
		}
		private void cmbdstype_SelectedIndexChanged(object sender, EventArgs e)
		{
			this.txtspuser.Enabled = true;
			this.txtsppassword.Enabled = true;
			this.txtspdomain.Enabled = true;
			// The list choices are cleared on every source-type change so lists loaded for the
			// previous type are not offered.
			this.cmbsplist.Items.Clear();
			// Index 3 disables user, password and domain, matching the "Use Federated
			// Authentication" text that LoadTaskSettings shows for the same index.
			if (this.cmbdstype.SelectedIndex == 3)
			{
				this.txtspuser.Enabled = false;
				this.txtsppassword.Enabled = false;
				this.txtspdomain.Enabled = false;
			}
		}
		/// <summary>
		/// Lists tables for the chosen connection into cmbdstable. Every failure inside the try is
		/// caught, so the wait cursor is always restored at the end.
		/// </summary>
		private void Button1_Click(object sender, EventArgs e)
		{
			this.Cursor = Cursors.WaitCursor;
			// Index 1 (Oracle) keeps the database name because it is used below as the owner
			// filter for the table query.
			if (this.cmbavailableType.SelectedIndex != 1)
			{
				this.cmbDatabaseName.Text = "";
			}
			this.cmbdstable.Items.Clear();
			this.cmbdstable.Text = "";
			this.OpenFileDialog1.FileName = string.Empty;
			// TextBox2 holds the server or data source, and it is required for every type.
			if (Operators.CompareString(this.TextBox2.Text, "", false) == 0)
			{
				MessageBox.Show("Database name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
			else if (this.rdbSqlAuthentication.Checked && Operators.CompareString(this.txtuserid.Text, "", false) == 0)
			{
				MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
			else
			{
				try
				{
					string connectionstring = string.Empty;
					if (this.cmbavailableType.SelectedIndex == 0)
					{
						string[] ss;
						if (this.rdbwindowsql.Checked)
						{
							// For server "srv01" and database "Sales" this gives "Data
							// Source=srv01; Initial Catalog=Sales; Integrated Security=True;".
							ss = new string[] { "Data Source=", this.TextBox2.Text.Trim(), "; Initial Catalog=", this.cmbDatabaseName.Text.Trim(), "; Integrated Security=True;" };
							connectionstring = string.Concat(ss);
						}
						else if (this.rdbSqlAuthentication.Checked)
						{
							ss = new string[] { "Data Source=", this.TextBox2.Text.Trim(), "; Initial Catalog=", this.cmbDatabaseName.Text.Trim(), "; User ID=", this.txtuserid.Text.Trim(), "; Password=", this.txtpassword.Text.Trim(), ";" };
							connectionstring = string.Concat(ss);
							ProfileManager pm = new ProfileManager();
							string[] profiles = pm.GetProfiles();
							// The login is stored in ProfileManager only when it is not already
							// there. A failure is only logged, so building the connection still
							// goes ahead.
							if (!pm.IsProfileExists(this.txtuserid.Text.Trim()))
							{
								try
								{
									pm.AddProfile(this.txtuserid.Text.Trim(), this.txtpassword.Text.Trim());
									new AppLogger().WriteToLog("AddProfile", "combobox2_Dropdown", this.txtuserid.Text.Trim() + " added to credential manager");
								}
								catch (Exception ex)
								{
									new AppLogger().WriteToLog("AddProfile", "combobox2_Dropdown", ex.Message);
								}
							}
						}
					}
					else if (this.cmbavailableType.SelectedIndex == 1)
					{
                        if (this.rdbwindowsql.Checked)
						{
                            // The builder produces the key=value syntax for the Oracle client
                            // instead of manual concatenation; the database name is not part of
                            // the Oracle string.
                            OracleConnectionStringBuilder builder = new OracleConnectionStringBuilder();
                            builder.DataSource = this.TextBox2.Text.Trim();
                            builder.IntegratedSecurity = true;
                            connectionstring = builder.ConnectionString;
						}
						else if (this.rdbSqlAuthentication.Checked)
						{
                            OracleConnectionStringBuilder builder = new OracleConnectionStringBuilder();
                            builder.DataSource = this.TextBox2.Text.Trim();
                            builder.IntegratedSecurity = false;
                            builder.UserID = this.txtuserid.Text.Trim();
                            builder.Password = this.txtpassword.Text.Trim();
                            connectionstring = builder.ConnectionString;

                            ProfileManager pm = new ProfileManager();
                            string[] profiles = pm.GetProfiles();
                            if (!pm.IsProfileExists(this.txtuserid.Text.Trim()))
                            {
                                try
                                {
                                    pm.AddProfile(this.txtuserid.Text.Trim(), this.txtpassword.Text.Trim());
                                    new AppLogger().WriteToLog("AddProfile", "combobox2_Dropdown", this.txtuserid.Text.Trim() + " added to credential manager");
                                }
                                catch (Exception ex)
                                {
                                    new AppLogger().WriteToLog("AddProfile", "combobox2_Dropdown", ex.Message);
                                }
                            }
                        }
					}
					else if (this.cmbavailableType.SelectedIndex == 4)
					{
						// For ODBC the whole string comes from odbcConnectionString using the
						// driver text.
						connectionstring = this.odbcConnectionString(this.cmbOdbcDriver.Text);
					}
					// The listing method is chosen from the driver combo's text whatever type is
					// selected. A driver text naming *.mdb, *.accdb, *.dbf or *.db lists tables
					// through the ODBC schema collection.
					if (this.cmbOdbcDriver.Text.ToLower().Contains("*.mdb") || this.cmbOdbcDriver.Text.ToLower().Contains("*.accdb") || this.cmbOdbcDriver.Text.ToLower().Contains("*.dbf") || this.cmbOdbcDriver.Text.ToLower().Contains("*.db"))
					{
						using (OdbcConnection conn = new OdbcConnection(connectionstring))
						{
							conn.Open();
							DataTable ds = conn.GetSchema(OdbcMetaDataCollectionNames.Tables);
							foreach (var dr in ds.Rows)
							{
								DataRow row = (DataRow)dr;
								// Rows whose Table_Type is "system table" in any casing are
								// skipped; user tables and other types are kept.
								if (Operators.CompareString(row["Table_Type"].ToString().ToLower(), "system table", false) != 0)
								{
									this.cmbdstable.Items.Add(row["Table_Name"].ToString());
								}
							}
							if (this.cmbdstable.Items.Count > 0)
							{
								this.cmbdstable.SelectedIndex = 0;
							}
						}
					}
					else if (this.cmbavailableType.SelectedIndex == 1 || this.cmbOdbcDriver.Text.ToLower().Contains("*.oracle"))
					{
						DataTable dtcols = new DataTable();
						if (this.cmbavailableType.SelectedIndex == 1)
						{
							using (OracleConnection conn = new OracleConnection(connectionstring))
							{
								conn.Open();
								OracleCommand cmd = new OracleCommand();
								// With no owner, all accessible tables are listed ordered by
								// owner. Otherwise the :owner bind parameter restricts the list to
								// that exact owner text.
								if (this.cmbDatabaseName.Text == string.Empty)
								{
									cmd.CommandText = "select owner,table_name from all_tables order by owner";
								}
								else
								{
									cmd.CommandText = "select owner,table_name from all_tables where owner = :owner order by table_name";
									cmd.Parameters.AddWithValue("owner", this.cmbDatabaseName.Text);
								}
								cmd.CommandType = CommandType.Text;
								cmd.Connection = conn;
								// A CommandTimeout of 0 lets the query run without a time limit.
								cmd.CommandTimeout = 0;
								OracleDataAdapter adp = new OracleDataAdapter(cmd);
								adp.Fill(dtcols);
								conn.Close();
							}
						}
						else
						{
							using (OdbcConnection conn2 = new OdbcConnection(connectionstring))
							{
								conn2.Open();
								OdbcCommand cmd2 = new OdbcCommand();
								cmd2.CommandText = "select table_name from all_tables order by table_name";
								cmd2.CommandType = CommandType.Text;
								cmd2.Connection = conn2;
								cmd2.CommandTimeout = 0;
								OdbcDataAdapter adp2 = new OdbcDataAdapter(cmd2);
								adp2.Fill(dtcols);
								conn2.Close();
							}
						}
						// Looking up the column by name is case-insensitive in a DataTable, so an
						// upper-case TABLE_NAME column matches. A row that fails is skipped
						// silently.
						foreach (var dr in dtcols.Rows)
						{
							DataRow row = (DataRow)dr;
							try
							{
								this.cmbdstable.Items.Add(row["Table_Name"].ToString());
							}
							catch
							{
							}
						}
						if (this.cmbdstable.Items.Count > 0)
						{
							this.cmbdstable.SelectedIndex = 0;
						}
					}
				}
				catch (Exception ex3)
				{
					// Any connection or query failure is logged and reported with the same generic
					// message.
					new AppLogger().WriteToLog("SPToDataSource", "button4_Click", ex3.Message);
					MessageBox.Show("Not a valid file name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Hand);
				}
			}
			this.Cursor = Cursors.Default;
		}
		/// <summary>
		/// Returns an empty string when the grid mappings pass, otherwise one message. Checks run
		/// in order and a later failure overwrites an earlier message, so the last failing check
		/// decides what is shown.
		/// </summary>
		private string Tab7_ValidateColumnMappings()
		{
			string messagesDisplayed = string.Empty;
			List<string> rtCols = new List<string>();
			List<string> dbCols = new List<string>();
			int i = 0;
			while (i <= this.DataGridView2.Rows.Count - 1)
			{
				try
				{
					var rtCntrl = this.DataGridView2.Rows[i].Cells[0] as DataGridViewComboBoxCell;
					var dbCntrl = this.DataGridView2.Rows[i].Cells[1] as DataGridViewComboBoxCell;
					// A row is counted only when both cells are non-null. rtCols gets cell-1
					// values and dbCols gets cell-0 values. A cast failure, such as a cell that is
					// not a combo, is logged with the row index.
					if (dbCntrl.Value != null && rtCntrl.Value != null)
					{
						if (dbCntrl.Value.ToString() != string.Empty)
						{
							rtCols.Add(dbCntrl.Value.ToString());
						}
						if (rtCntrl.Value.ToString() != string.Empty)
						{
							dbCols.Add(rtCntrl.Value.ToString());
						}
					}
				}
				catch (Exception ex)
				{
					new AppLogger().WriteToLog("MappingColumns", "Tab7_ColumnMappings", ex.Message + " i=" + i);
				}
				i++;
			}
			if (rtCols.Count == 0 && dbCols.Count == 0)
			{
				messagesDisplayed = "Select at least one column for mapping";
                this.tabdest.Visible = true;
			}
			// A row with "Title" in cell 0 but an empty cell 1 adds to dbCols only, so the counts
			// differ and "not valid" is returned.
			if (rtCols.Count != dbCols.Count)
			{
				messagesDisplayed = "Specified mappings not valid";
                this.tabdest.Visible = true;
			}
            // Two rows both mapped to the same cell-1 value, such as "Amount", fail here, and the
            // same check is repeated for cell-0 values below.
            if (rtCols.Distinct().Count() != rtCols.Count)
			{
				messagesDisplayed = "Specified mappings contains duplicate values";
                this.tabdest.Visible = true;
			}
            if (dbCols.Distinct().Count() != dbCols.Count)
			{
				messagesDisplayed = "Specified mappings contains duplicate values";
                this.tabdest.Visible = true;
			}

			return messagesDisplayed;
		}
		private void LoadTaskSettings()
		{
			try
			{
				// In edit mode the task name is fixed to the selected tree node and locked, so an
				// existing task cannot be renamed here.
				if (this.isEditMode)
				{
					this.txtSchName.Text = this.treeSelectedNode;
					this.txtSchName.Enabled = false;
				}
				else
				{
					this.txtSchName.Text = "";
				}
				// Indices 0 to 2 copy the list user into TextBox8, and index 3 shows a fixed
				// federated-authentication text instead.
				if (this.cmbdstype.SelectedIndex == 0)
				{
					this.TextBox8.Text = this.txtspuser.Text.Trim();
				}
				if (this.cmbdstype.SelectedIndex == 1)
				{
					this.TextBox8.Text = this.txtspuser.Text.Trim();
				}
				if (this.cmbdstype.SelectedIndex == 2)
				{
					this.TextBox8.Text = this.txtspuser.Text.Trim();
				}
				if (this.cmbdstype.SelectedIndex == 3)
				{
					this.TextBox8.Text = "Use Federated Authentication";
				}
                // TextBox9 is left untouched for ODBC (index 4). Windows authentication shows the
                // list user from txtspuser, and SQL authentication shows txtuserid.
                if (this.cmbavailableType.SelectedIndex != 4)
                {
                    if (this.rdbwindowsql.Checked)
                    {
                        this.TextBox9.Text = this.txtspuser.Text.Trim();
                    }
                    if (this.rdbSqlAuthentication.Checked)
                    {
                        this.TextBox9.Text = this.txtuserid.Text.Trim();
                    }
                }
			}
			catch (Exception ex)
			{
				new AppLogger().WriteToLog("FldValidation", "LoadTaskSettings()", ex.Message);
			}
		}
		private void selDS_KeyDown(object sender, KeyEventArgs e)
		{
			try
			{
				// Any key closes an open dropdown. If the sender is not a ComboBox, the as-cast
				// gives null and the empty catch swallows the exception; the three handlers below
				// behave identically.
				if ((sender as ComboBox).DroppedDown)
				{
					(sender as ComboBox).DroppedDown = false;
				}
			}
			catch
			{
			}
		}
		private void Combobox2_KeyDown(object sender, KeyEventArgs e)
		{
			try
			{
				if ((sender as ComboBox).DroppedDown)
				{
					(sender as ComboBox).DroppedDown = false;
				}
			}
			catch
			{
			}
		}
		private void cmbsptype_KeyDown(object sender, KeyEventArgs e)
		{
			try
			{
				if ((sender as ComboBox).DroppedDown)
				{
					(sender as ComboBox).DroppedDown = false;
				}
			}
			catch
			{
			}
		}
		private void ddlprofiles_KeyDown(object sender, KeyEventArgs e)
		{
			try
			{
				if ((sender as ComboBox).DroppedDown)
				{
					(sender as ComboBox).DroppedDown = false;
				}
			}
			catch
			{
			}
		}
		/// <summary>
		/// Adds the header X-FORMS_BASED_AUTH_ACCEPTED with value "f" to each request this event
		/// fires for. It is static and uses no form state, and the numbered variants below are
		/// identical.
		/// </summary>
		private static void Authentication_ExecutingWebRequest(object objsender, WebRequestEventArgs obje)
		{
			obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
		}
		private void CookieAuthentication_ExecutingWebRequest(object srcsender, WebRequestEventArgs reqe)
		{
			// Each request gets a fresh CookieContainer filled from the coll field, so coll must
			// hold the cookies before the client context executes. The proxy uses the process's
			// default network credentials.
			reqe.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
			reqe.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
			foreach (Cookie cookie in this.coll)
			{
				reqe.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
			}
		}
		private void CookieAuthentication_ExecutingWebRequest1(object sender, WebRequestEventArgs e)
		{
			// Same cookie and proxy setup as CookieAuthentication_ExecutingWebRequest, and the
			// numbered variants below behave the same way.
			e.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
			e.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
			foreach (Cookie cookie in this.coll)
			{
				e.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
			}
		}
		private static void Authentication_ExecutingWebRequest1(object objsender, WebRequestEventArgs obje)
		{
			obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
		}
		private static void Authentication_ExecutingWebRequest2(object objsender, WebRequestEventArgs obje)
		{
			obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
		}
		private void CookieAuthentication_ExecutingWebRequest2(object sender, WebRequestEventArgs e)
		{
			e.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
			e.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
			foreach (Cookie cookie in this.coll)
			{
				e.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
			}
		}
		private void CookieAuthentication_ExecutingWebRequest3(object srcsender, WebRequestEventArgs eSrc)
		{
			eSrc.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
			eSrc.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
			foreach (Cookie cookie in this.coll)
			{
				eSrc.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
			}
		}
		private static void Authentication_ExecutingWebRequest3(object objsender, WebRequestEventArgs obje)
		{
			obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
		}
		/// <summary>
		/// Matches only a refColumn equal to "true" in any casing, and its shape fits a
		/// Predicate&lt;ColumnMapping&gt;. A null refColumn throws on ToLower.
		/// </summary>
		private static bool MappingFormCreation_Load_searchMappings(ColumnMapping mappingColumn)
		{
			bool result;
			if (mappingColumn.refColumn.ToLower() == "true")
			{
				result = true;
			}
			else
			{
				result = false;
			}
			return result;
		}
		private void SetDataBaseName()
		{
			// Stores the trimmed database-name text in DataBaseName.
			DataBaseName = this.cmbDatabaseName.Text.Trim();
		}
		private void HideCommonLink()
		{
			this.lblcmnLink.Visible = false;
		}
		private void DisableDestinationTab()
		{
			// Disabling keeps the destination tab visible but blocks interaction; the mapping
			// validation separately sets its Visible flag.
			this.tabdest.Enabled = false;
		}
		private void ShowCommonLink()
		{
			this.lblcmnLink.Visible = true;
		}
		private void EnableDestinationTab()
		{
			this.tabdest.Enabled = true;
		}
    }
}
