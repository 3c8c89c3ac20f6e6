using System;
using System.Data.Odbc;
using System.Data.SqlClient;
using System.DirectoryServices;
using System.IO;
using System.Linq;
using System.Security;
using System.Security.Principal;
using System.Windows.Forms;

namespace ExternalConnector
{
    /// <summary>
    /// This class used to maintain the wizard for Connection
    /// </summary>
    public partial class DBtoSPLibrary : Form
    {
        /// <summary>
        /// Procedure to get connection string based on the driver, SQL or Oracle server and Windows or Database authentication.
        /// </summary>
        /// <param name="accessType">ODBC driver name (SQL Server, MySQL, Oracle or a file based driver)</param>
        /// <returns>Connection String</returns>
        private string BuildConnectionString(string accessType)
        {
            if (accessType.ToLower().Contains("sql server"))
            {
                if (radioButtonWindowsAuthentication.Checked)
                {
                    this.connString = string.Format("Driver={0};Server={1};Database={2};Trusted_Connection=yes;", accessType, this.comboBoxServer.Text.Trim(), this.comboBoxDatabase.Text.Trim());
                    this.displayConnString = this.connString;
                }
                else
                {
                    this.connString = string.Format("Driver={0};Server={1};Database={2};UID={3};PWD={4};", new object[]
						{
							accessType,
							this.comboBoxServer.Text.Trim(),
							this.comboBoxDatabase.Text.Trim(),
							OdbcValue(this.cmbDatabaseUserName.Text),
							OdbcValue(this.textBoxSourcePassword.Text.Trim())
						});
                    this.displayConnString = string.Format("Driver={0};Server={1};Database={2};UID={3};", new object[]
						{
							accessType,
							this.comboBoxServer.Text.Trim(),
							this.comboBoxDatabase.Text.Trim(),
							this.cmbDatabaseUserName.Text
						});
                }
            }
            if (accessType.ToLower().Contains("mysql odbc"))
            {
                this.connString = string.Format("Driver={0}; Server={1}; Database={2}; User={3}; PWD={4}; Option=3", new object[]
				{
					accessType,
					this.comboBoxServer.Text.Trim(),
					this.comboBoxDatabase.Text.Trim(),
					OdbcValue(this.cmbDatabaseUserName.Text.Trim()),
					OdbcValue(this.textBoxSourcePassword.Text.Trim())
				});
                this.displayConnString = string.Format("Driver={0}; Server={1}; Database={2}; User={3}; Option=3", new object[]
				{
					accessType,
					this.comboBoxServer.Text.Trim(),
					this.comboBoxDatabase.Text.Trim(),
					this.cmbDatabaseUserName.Text.Trim()
				});
            }
            else if (accessType.ToLower().Contains("oracle"))
            {
                if (radioButtonWindowsAuthentication.Checked)
                {
                    this.connString = string.Format("Driver={0};Server={1};Trusted_Connection=yes;", accessType, this.comboBoxServer.Text.Trim());
                    this.displayConnString = this.connString;
                }
                else
                {
                    this.connString = string.Format("Driver={0};Server={1};UID={2};PWD={3};", new object[]
						{
							accessType,
							this.comboBoxServer.Text.Trim(),
							OdbcValue(this.cmbDatabaseUserName.Text),
							OdbcValue(textBoxSourcePassword.Text.Trim())
						});

                    this.displayConnString = string.Format("Driver={0};Server={1};UID={2};", accessType, this.comboBoxServer.Text.Trim(), this.cmbDatabaseUserName.Text);
                }
            }
            else if (accessType.ToLower().Contains("*.mdb") || accessType.ToLower().Contains("*.accdb") || accessType.ToLower().Contains("*.db") || accessType.ToLower().Contains("*.dbf"))
            {
                this.connString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", accessType, this.comboBoxServer.Text.Trim());
                this.displayConnString = this.connString;
            }
            else if (accessType.ToLower().Contains("*.xls") || accessType.ToLower().Contains("*.xlsx") || accessType.ToLower().Contains("*.xlsm"))
            {
                this.connString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", accessType, this.comboBoxServer.Text.Trim());
                this.displayConnString = this.connString;
            }
            else if (accessType.ToLower().Contains("*.csv"))
            {
                this.connString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", "{" + accessType + "}", Path.GetDirectoryName(this.comboBoxServer.Text.Trim()));
                this.displayConnString = this.connString;
            }
            else
            {
                if (radioButtonWindowsAuthentication.Checked)
                {
                    this.connString = string.Format("Driver={0};Server={1};Database={2};Trusted_Connection=yes;", accessType, this.comboBoxServer.Text.Trim(), this.comboBoxDatabase.Text.Trim());
                    this.displayConnString = this.connString;
                }
                else
                {
                    this.connString = string.Format("Driver={0};Server={1};Database={2};UID={3};PWD={4};", new object[]
						{
							accessType,
							this.comboBoxServer.Text.Trim(),
							this.comboBoxDatabase.Text.Trim(),
							OdbcValue(this.cmbDatabaseUserName.Text),
							OdbcValue(textBoxSourcePassword.Text.Trim())
						});

                    this.displayConnString = string.Format("Driver={0};Server={1};Database={2};UID={3};", new object[]
						{
							accessType,
							this.comboBoxServer.Text.Trim(),
							this.comboBoxDatabase.Text.Trim(),
							this.cmbDatabaseUserName.Text
						});
                }
            }
            return this.connString;
        }

        /// <summary>An ODBC connection string value, braced when it holds ; { or } so that it stays one value.</summary>
        private static string OdbcValue(string value)
        {
            return value.IndexOfAny(new[] { ';', '{', '}' }) == -1 ? value : "{" + value.Replace("}", "}}") + "}";
        }

        /// <summary>
        /// Procedure to get schedule details and assign to controls to display in edit mode.
        /// </summary>
        /// <param name="schedule">Schedule Details of the selected task.</param>
        private void LoadScheduleDetails(GetScheduleDetails schedule)
        {
            int scheduleType = this.comboBoxScheduleType.Items.IndexOf(schedule.ScheduleType);
            this.comboBoxScheduleType.SelectedIndex = scheduleType;
            this.groupBoxDaily.Visible = false;
            this.groupBoxWeekly.Visible = false;
            this.groupBoxMonthly.Visible = false;
            this.groupBoxOnce.Visible = false;
            this.idleSettings.Visible = false;
            this.textBoxTaskName.Text = schedule.TaskName;
            this.radioButtonRunLater.Checked = true;
            this.groupBoxScheduleSettings.Enabled = true;
            this.panelScheduleSettings.Enabled = true;
            this.dateTimePickerStartTime.Value = DateTime.Parse(schedule.StartTime);

            if (schedule.ScheduleType == "Daily")
            {

                this.groupBoxDaily.Visible = true;
                this.groupBoxDaily.Dock = DockStyle.Fill;
                this.groupBoxDaily.BringToFront();
                this.numericUpDownDailyInterval.Value = decimal.Parse(schedule.DaysInterval);
            }

            else if (schedule.ScheduleType == "Monthly")
            {
                this.groupBoxMonthly.Visible = true;
                this.groupBoxMonthly.Dock = DockStyle.Fill;
                this.groupBoxMonthly.BringToFront();

                this.selectedMonths = schedule.SelectedMonths;
                if (schedule.OptDayChecked.ToLower() == "false")
                {
                    this.radioButtonMonthlyWeekday.Checked = true;
                    this.comboBoxMonthlyWeek.Text = schedule.WeekPart;
                    this.comboBoxMonthlyWeekday.Text = schedule.WeekDays;
                    SelectMonths selMonths = new SelectMonths(schedule.SelectedMonths);
                }
                else
                {
                    this.numericUpDownMonthlyDay.Value = decimal.Parse(schedule.DayOfMonth);
                }
            }
            else
            {
                if (schedule.ScheduleType == "Weekly")
                {
                    this.checkBoxMonday.Checked = false;
                    this.checkBoxTuesday.Checked = false;
                    this.checkBoxWednesday.Checked = false;
                    this.checkBoxThursday.Checked = false;
                    this.checkBoxFriday.Checked = false;
                    this.checkBoxSaturday.Checked = false;
                    this.checkBoxSunday.Checked = false;
                    string[] selWeekDays = null;

                    selWeekDays = Microsoft.VisualBasic.Strings.Split(schedule.SelectedWeekDays, " | ", -1, Microsoft.VisualBasic.CompareMethod.Binary);
                    for (int i = 0; i < selWeekDays.Length; i++)
                    {
                        switch (selWeekDays[i].ToString())
                        {
                            case "MONDAY":
                                this.checkBoxMonday.Checked = true;
                                break;
                            case "TUESDAY":
                                this.checkBoxTuesday.Checked = true;
                                break;
                            case "WEDNESDAY":
                                this.checkBoxWednesday.Checked = true;
                                break;
                            case "THURSDAY":
                                this.checkBoxThursday.Checked = true;
                                break;
                            case "FRIDAY":
                                this.checkBoxFriday.Checked = true;
                                break;
                            case "SATURDAY":
                                this.checkBoxSaturday.Checked = true;
                                break;
                            case "SUNDAY":
                                this.checkBoxSunday.Checked = true;
                                break;
                            default:
                                break;
                        }
                    }
                    this.groupBoxWeekly.Visible = true;
                    this.groupBoxWeekly.Dock = DockStyle.Fill;
                    this.groupBoxWeekly.BringToFront();
                    this.numericUpDownWeeklyInterval.Value = decimal.Parse(schedule.WeeksInterval);
                }
                else
                {
                    if (schedule.ScheduleType == "Once")
                    {
                        this.groupBoxOnce.Visible = true;
                        this.groupBoxOnce.Dock = DockStyle.Fill;
                        this.groupBoxOnce.BringToFront();
                        this.dateTimePickerOnce.Value = DateTime.Parse(schedule.StartDate);
                    }
                    else
                    {
                        if (schedule.ScheduleType == "When idle")
                        {
                            this.idleSettings.Visible = true;
                            this.idleSettings.Dock = DockStyle.Fill;
                            this.idleSettings.BringToFront();
                        }
                        else
                        {
                            if (schedule.ScheduleType == "At System startup")
                            {
                            }
                            else
                            {
                                if (schedule.ScheduleType == "At Logon")
                                {
                                }
                                else
                                {
                                    this.groupBoxDaily.Visible = true;
                                    this.groupBoxDaily.Dock = DockStyle.Fill;
                                    this.groupBoxDaily.BringToFront();
                                    this.numericUpDownDailyInterval.Value = decimal.Parse(schedule.DaysInterval);
                                }
                            }
                        }
                    }
                }
            }
        }

        private void BackButton_Click(object sender, EventArgs e)
        {
            try
            {
                if (this.tabControlWizard.SelectedIndex == 5 && (this.comboBoxDatabaseType.SelectedIndex <= 1 && this.comboBoxDatabaseType.SelectedIndex > 3))
                {
                    this.tabControlWizard.SelectedIndex = 4;
                }
                if (this.tabControlWizard.SelectedIndex == 3 && (this.comboBoxDatabaseType.SelectedIndex > 1 && this.comboBoxDatabaseType.SelectedIndex <= 3))
                {
                    this.tabControlWizard.SelectedIndex = 2;
                }
                if (this.tabControlWizard.SelectedIndex == 4 && (this.comboBoxDatabaseType.SelectedIndex <= 1 || this.comboBoxDatabaseType.SelectedIndex > 3))
                {
                    this.tabControlWizard.SelectedIndex = 3;
                }
                this.tabControlWizard.SelectedIndex -= 1;
                   this.bannerText(this.tabControlWizard.SelectedIndex);

                
                if (this.tabControlWizard.SelectedIndex == this.tabControlWizard.TabCount - 1)
                {
                    this.buttonNext.Enabled = false;
                    this.buttonFinish.Enabled = true;
                    this.buttonBack.Enabled = true;
                }
                else
                {
                    if (this.tabControlWizard.SelectedIndex == 0)
                    {
                        this.buttonFinish.Enabled = false;
                        this.buttonBack.Enabled = false;
                    }
                    else
                    {
                        this.buttonFinish.Enabled = false;
                        this.buttonBack.Enabled = true;
                        this.buttonNext.Enabled = true;
                    }
                }

            }
            catch (Exception ex)
            {
                new LogWriter().WriteToLog("WizardBackButton", "btnBack_CLick", ex.Message);
            }
        }

        private void NextButton_Click(object sender, EventArgs e)
        {
            try
            {
                this.Cursor = Cursors.WaitCursor;
                bool flag = this.ValidateTab(this.tabControlWizard.SelectedIndex);
                if (flag)
                {
                    if (this.tabControlWizard.SelectedIndex == 3 && this.comboBoxDatabaseType.SelectedIndex <= 1)
                    {
                        this.tabControlWizard.SelectedIndex = 4;
                    }
                    if (this.tabControlWizard.SelectedIndex == 2 && (this.comboBoxDatabaseType.SelectedIndex <= 1 || this.comboBoxDatabaseType.SelectedIndex > 3))
                    {
                        this.tabControlWizard.SelectedIndex = 3;
                    }
                    if (this.tabControlWizard.SelectedIndex == 1 && this.comboBoxDatabaseType.SelectedIndex > 1 && this.comboBoxDatabaseType.SelectedIndex <= 3)
                    {
                        this.tabControlWizard.SelectedIndex = 2;
                    }
                    if (this.tabControlWizard.SelectedIndex == 3)
                    {
                        this.checkBoxCreateColumns.Checked = false;
                        this.loadMappings();
                    }
                    this.tabControlWizard.SelectedIndex = this.tabControlWizard.SelectedIndex + 1;
                    this.bannerText(this.tabControlWizard.SelectedIndex);
                }
                if (this.tabControlWizard.SelectedIndex == this.tabControlWizard.TabCount - 1)
                {
                    this.buttonNext.Enabled = false;
                    this.buttonFinish.Enabled = true;
                    this.buttonBack.Enabled = true;
                }
                else
                {
                    if (this.tabControlWizard.SelectedIndex == 0)
                    {
                        this.buttonFinish.Enabled = false;
                        this.buttonBack.Enabled = false;
                    }
                    else
                    {
                        this.buttonFinish.Enabled = false;
                        this.buttonBack.Enabled = true;
                    }
                }
                this.Cursor = Cursors.Default;

            }
            catch (Exception ex)
            {
                this.Cursor = Cursors.Default;
                new LogWriter().WriteToLog("WizardNextButton", "btnNext-Click()", ex.Message);
            }

        }

        private void FinishButton_Click(object sender, EventArgs e)
        {
            try
            {
                bool validName = true;
                if (this.textBoxTaskName.Text.Trim().IndexOfAny(Path.GetInvalidFileNameChars()) != -1)
                {
                    validName = false;
                }
                if (validName)
                {
                    if (this.radioButtonRunNow.Checked)
                    {
                        this.TempTaskCreation();
                    }
                    else
                    {
                        if (this.radioButtonRunLater.Checked)
                        {
                            this.ScheduleTaskCreation();
                        }
                    }
                }
                else
                {
                    MessageBox.Show("Connection name contains some special characters. Remove them and click Finish to save the connection", "Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
            catch (Exception ex)
            {
                new LogWriter().WriteToLog("WizardFinishButton", "btnFinishClick", ex.Message);
                MessageBox.Show(ex.Message, "Connection", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void CancelButton_Click(object sender, EventArgs e)
        {
            if (MessageBox.Show("Are you sure you want to close this wizard?", "Connection Wizard", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                this.Close();
            }
        }

        private void LoadButton_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            this.validateSite();
            this.Cursor = Cursors.Default;
        }


    }

}
