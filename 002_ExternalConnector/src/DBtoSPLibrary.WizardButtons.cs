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
                if (cco.Checked)
                {
                    this.connString = string.Format("Driver={0};Server={1};Database={2};Trusted_Connection=yes;", accessType, this.ccp.Text.Trim(), this.W90IGZ.Text.Trim());
                    this.displayConnString = this.connString;
                }
                else
                {
                    this.connString = string.Format("Driver={0};Server={1};Database={2};UID={3};PWD={4};", new object[]
						{
							accessType,
							this.ccp.Text.Trim(),
							this.W90IGZ.Text.Trim(),
							OdbcValue(this.su3w1.Text),
							OdbcValue(this.ccl.Text.Trim())
						});
                    this.displayConnString = string.Format("Driver={0};Server={1};Database={2};UID={3};", new object[]
						{
							accessType,
							this.ccp.Text.Trim(),
							this.W90IGZ.Text.Trim(),
							this.su3w1.Text
						});
                }
            }
            if (accessType.ToLower().Contains("mysql odbc"))
            {
                this.connString = string.Format("Driver={0}; Server={1}; Database={2}; User={3}; PWD={4}; Option=3", new object[]
				{
					accessType,
					this.ccp.Text.Trim(),
					this.W90IGZ.Text.Trim(),
					OdbcValue(this.su3w1.Text.Trim()),
					OdbcValue(this.ccl.Text.Trim())
				});
                this.displayConnString = string.Format("Driver={0}; Server={1}; Database={2}; User={3}; Option=3", new object[]
				{
					accessType,
					this.ccp.Text.Trim(),
					this.W90IGZ.Text.Trim(),
					this.su3w1.Text.Trim()
				});
            }
            else if (accessType.ToLower().Contains("oracle"))
            {
                if (cco.Checked)
                {
                    this.connString = string.Format("Driver={0};Server={1};Trusted_Connection=yes;", accessType, this.ccp.Text.Trim());
                    this.displayConnString = this.connString;
                }
                else
                {
                    this.connString = string.Format("Driver={0};Server={1};UID={2};PWD={3};", new object[]
						{
							accessType,
							this.ccp.Text.Trim(),
							OdbcValue(this.su3w1.Text),
							OdbcValue(ccl.Text.Trim())
						});

                    this.displayConnString = string.Format("Driver={0};Server={1};UID={2};", accessType, this.ccp.Text.Trim(), this.su3w1.Text);
                }
            }
            else if (accessType.ToLower().Contains("*.mdb") || accessType.ToLower().Contains("*.accdb") || accessType.ToLower().Contains("*.db") || accessType.ToLower().Contains("*.dbf"))
            {
                this.connString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", accessType, this.ccp.Text.Trim());
                this.displayConnString = this.connString;
            }
            else if (accessType.ToLower().Contains("*.xls") || accessType.ToLower().Contains("*.xlsx") || accessType.ToLower().Contains("*.xlsm"))
            {
                this.connString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", accessType, this.ccp.Text.Trim());
                this.displayConnString = this.connString;
            }
            else if (accessType.ToLower().Contains("*.csv"))
            {
                this.connString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", "{" + accessType + "}", Path.GetDirectoryName(this.ccp.Text.Trim()));
                this.displayConnString = this.connString;
            }
            else
            {
                if (cco.Checked)
                {
                    this.connString = string.Format("Driver={0};Server={1};Database={2};Trusted_Connection=yes;", accessType, this.ccp.Text.Trim(), this.W90IGZ.Text.Trim());
                    this.displayConnString = this.connString;
                }
                else
                {
                    this.connString = string.Format("Driver={0};Server={1};Database={2};UID={3};PWD={4};", new object[]
						{
							accessType,
							this.ccp.Text.Trim(),
							this.W90IGZ.Text.Trim(),
							OdbcValue(this.su3w1.Text),
							OdbcValue(ccl.Text.Trim())
						});

                    this.displayConnString = string.Format("Driver={0};Server={1};Database={2};UID={3};", new object[]
						{
							accessType,
							this.ccp.Text.Trim(),
							this.W90IGZ.Text.Trim(),
							this.su3w1.Text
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
            int scheduleType = this.ces.Items.IndexOf(schedule.ScheduleType);
            this.ces.SelectedIndex = scheduleType;
            this.ceo.Visible = false;
            this.ced.Visible = false;
            this.cei.Visible = false;
            this.ceb.Visible = false;
            this.AiZokZ.Visible = false;
            this.cew.Text = schedule.TaskName;
            this.cdw.Checked = true;
            this.aRtfPZ.Enabled = true;
            this.cdx.Enabled = true;
            this.T0rKR.Value = DateTime.Parse(schedule.StartTime);

            if (schedule.ScheduleType == "Daily")
            {

                this.ceo.Visible = true;
                this.ceo.Dock = DockStyle.Fill;
                this.ceo.BringToFront();
                this.cep.Value = decimal.Parse(schedule.DaysInterval);
            }

            else if (schedule.ScheduleType == "Monthly")
            {
                this.cei.Visible = true;
                this.cei.Dock = DockStyle.Fill;
                this.cei.BringToFront();

                this.selectedMonths = schedule.SelectedMonths;
                if (schedule.OptDayChecked.ToLower() == "false")
                {
                    this.cek.Checked = true;
                    this.cel.Text = schedule.WeekPart;
                    this.cen.Text = schedule.WeekDays;
                    SelectMonths selMonths = new SelectMonths(schedule.SelectedMonths);
                }
                else
                {
                    this.cem.Value = decimal.Parse(schedule.DayOfMonth);
                }
            }
            else
            {
                if (schedule.ScheduleType == "Weekly")
                {
                    this.ceh.Checked = false;
                    this.ArHZx.Checked = false;
                    this.cef.Checked = false;
                    this.yXepuZ.Checked = false;
                    this.ceg.Checked = false;
                    this.vWG0nZ.Checked = false;
                    this.UlUCKZ.Checked = false;
                    string[] selWeekDays = null;

                    selWeekDays = Microsoft.VisualBasic.Strings.Split(schedule.SelectedWeekDays, " | ", -1, Microsoft.VisualBasic.CompareMethod.Binary);
                    for (int i = 0; i < selWeekDays.Length; i++)
                    {
                        switch (selWeekDays[i].ToString())
                        {
                            case "MONDAY":
                                this.ceh.Checked = true;
                                break;
                            case "TUESDAY":
                                this.ArHZx.Checked = true;
                                break;
                            case "WEDNESDAY":
                                this.cef.Checked = true;
                                break;
                            case "THURSDAY":
                                this.yXepuZ.Checked = true;
                                break;
                            case "FRIDAY":
                                this.ceg.Checked = true;
                                break;
                            case "SATURDAY":
                                this.vWG0nZ.Checked = true;
                                break;
                            case "SUNDAY":
                                this.UlUCKZ.Checked = true;
                                break;
                            default:
                                break;
                        }
                    }
                    this.ced.Visible = true;
                    this.ced.Dock = DockStyle.Fill;
                    this.ced.BringToFront();
                    this.cee.Value = decimal.Parse(schedule.WeeksInterval);
                }
                else
                {
                    if (schedule.ScheduleType == "Once")
                    {
                        this.ceb.Visible = true;
                        this.ceb.Dock = DockStyle.Fill;
                        this.ceb.BringToFront();
                        this.flb9MZ.Value = DateTime.Parse(schedule.StartDate);
                    }
                    else
                    {
                        if (schedule.ScheduleType == "When idle")
                        {
                            this.AiZokZ.Visible = true;
                            this.AiZokZ.Dock = DockStyle.Fill;
                            this.AiZokZ.BringToFront();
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
                                    this.ceo.Visible = true;
                                    this.ceo.Dock = DockStyle.Fill;
                                    this.ceo.BringToFront();
                                    this.cep.Value = decimal.Parse(schedule.DaysInterval);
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
                if (this.JbBUqZ.SelectedIndex == 5 && (this.LdOQr.SelectedIndex <= 1 && this.LdOQr.SelectedIndex > 3))
                {
                    this.JbBUqZ.SelectedIndex = 4;
                }
                if (this.JbBUqZ.SelectedIndex == 3 && (this.LdOQr.SelectedIndex > 1 && this.LdOQr.SelectedIndex <= 3))
                {
                    this.JbBUqZ.SelectedIndex = 2;
                }
                if (this.JbBUqZ.SelectedIndex == 4 && (this.LdOQr.SelectedIndex <= 1 || this.LdOQr.SelectedIndex > 3))
                {
                    this.JbBUqZ.SelectedIndex = 3;
                }
                this.JbBUqZ.SelectedIndex -= 1;
                   this.bannerText(this.JbBUqZ.SelectedIndex);

                
                if (this.JbBUqZ.SelectedIndex == this.JbBUqZ.TabCount - 1)
                {
                    this.cca.Enabled = false;
                    this.kGm06.Enabled = true;
                    this.AbDta.Enabled = true;
                }
                else
                {
                    if (this.JbBUqZ.SelectedIndex == 0)
                    {
                        this.kGm06.Enabled = false;
                        this.AbDta.Enabled = false;
                    }
                    else
                    {
                        this.kGm06.Enabled = false;
                        this.AbDta.Enabled = true;
                        this.cca.Enabled = true;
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
                bool flag = this.OdWeaZ(this.JbBUqZ.SelectedIndex);
                if (flag)
                {
                    if (this.JbBUqZ.SelectedIndex == 3 && this.LdOQr.SelectedIndex <= 1)
                    {
                        this.JbBUqZ.SelectedIndex = 4;
                    }
                    if (this.JbBUqZ.SelectedIndex == 2 && (this.LdOQr.SelectedIndex <= 1 || this.LdOQr.SelectedIndex > 3))
                    {
                        this.JbBUqZ.SelectedIndex = 3;
                    }
                    if (this.JbBUqZ.SelectedIndex == 1 && this.LdOQr.SelectedIndex > 1 && this.LdOQr.SelectedIndex <= 3)
                    {
                        this.JbBUqZ.SelectedIndex = 2;
                    }
                    if (this.JbBUqZ.SelectedIndex == 3)
                    {
                        this.cfe.Checked = false;
                        this.VBQ57Z();
                    }
                    this.JbBUqZ.SelectedIndex = this.JbBUqZ.SelectedIndex + 1;
                    this.bannerText(this.JbBUqZ.SelectedIndex);
                }
                if (this.JbBUqZ.SelectedIndex == this.JbBUqZ.TabCount - 1)
                {
                    this.cca.Enabled = false;
                    this.kGm06.Enabled = true;
                    this.AbDta.Enabled = true;
                }
                else
                {
                    if (this.JbBUqZ.SelectedIndex == 0)
                    {
                        this.kGm06.Enabled = false;
                        this.AbDta.Enabled = false;
                    }
                    else
                    {
                        this.kGm06.Enabled = false;
                        this.AbDta.Enabled = true;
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
                if (this.cew.Text.Trim().IndexOfAny(Path.GetInvalidFileNameChars()) != -1)
                {
                    validName = false;
                }
                if (validName)
                {
                    if (this.NkoNRZ.Checked)
                    {
                        this.TempTaskCreation();
                    }
                    else
                    {
                        if (this.cdw.Checked)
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
            this.cgl();
            this.Cursor = Cursors.Default;
        }


    }

}
