using System;
using System.ServiceModel;
using System.Windows.Forms;
using System.Management.Automation;
using System.Web.Services;
using System.Management.Automation.Runspaces;
using System.Collections.ObjectModel;
using System.Security.Cryptography;
using Microsoft.Exchange.WebServices.Data;


namespace ExternalConnector
{
	public partial class ExchangeConnector : Form
	{
		private void drpScheduleType_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			try
			{
				pnlDaily.Visible = false;
				pnlWeekly.Visible = false;
				pnlMonthly.Visible = false;
				pnlOnce.Visible = false;
				idleSettings.Visible = false;
				string scheduleType = drpScheduleType.Text;
				if (scheduleType != null)
				switch (scheduleType)
				{
				case "Daily":
					pnlDaily.Visible = true;
					pnlDaily.Dock = DockStyle.Fill;
					pnlDaily.BringToFront();
				break;

				case "Weekly":
					pnlWeekly.Visible = true;
					pnlWeekly.Dock = DockStyle.Fill;
					pnlWeekly.BringToFront();
				break;

				case "Monthly":
					pnlMonthly.Visible = true;
					pnlMonthly.Dock = DockStyle.Fill;
					pnlMonthly.BringToFront();
				break;

				case "Once":
					pnlOnce.Visible = true;
					pnlOnce.Dock = DockStyle.Fill;
					pnlOnce.BringToFront();
				break;

				case "When idle":
					idleSettings.Visible = true;
					idleSettings.Dock = DockStyle.Fill;
					idleSettings.BringToFront();
				break;

				}
				switch (drpScheduleType.SelectedIndex)
				{
				case 0:
				case 1:
				case 2:
				case 3:
					dtpStartTime.Enabled = true;
				break;

				case 4:
				case 5:
				case 6:
					dtpStartTime.Enabled = false;
				break;

				}
			}
			catch (System.Exception ex)
			{
				Logger.GetInstance().WriteToLog("ExchangeConnector", "drpScheduleType_SelectedIndexChanged"
				, ex.Message);
			}
			Refresh();
		}
		private void DisableScheduleOptions(object sender, System.EventArgs e)
		{
			grpSchedule.Enabled = false;
		}
		private void EnableScheduleOptions(object sender, System.EventArgs e)
		{
			grpSchedule.Enabled = true;
		}
		private void IdleMinutes_KeyPress(object sender, KeyPressEventArgs e)
		{
			if (!char.IsNumber(e.KeyChar) & !(Microsoft.VisualBasic.Strings.Asc(e.KeyChar)== 8))
			{
				e.Handled = true;
			}
			else
			{
				if (Microsoft.VisualBasic.Strings.Len(numIdleMinutes.Text)== 3 & char.IsNumber(e.KeyChar))
				{
					e.Handled = true;
				}
			}
		}
		private void WeeklyInterval_KeyPress(object sender, KeyPressEventArgs e)
		{
			if (!char.IsNumber(e.KeyChar) & !(Microsoft.VisualBasic.Strings.Asc(e.KeyChar)== 8))
			{
				e.Handled = true;
			}
			else
			{
				if (Microsoft.VisualBasic.Strings.Len(numWeeklyInterval.Text)== 4 & char.IsNumber(e.KeyChar))
				{
					e.Handled = true;
				}
			}
		}
		private void MonthlyDayOption_CheckedChanged(object sender, System.EventArgs e)
		{
			numMonthlyDay.Enabled = rdbMonthlyDay.Checked;
			lblStatus.Enabled = rdbMonthlyDay.Checked;
		}
		private void MonthlyWeekdayOption_CheckedChanged(object sender, System.EventArgs e)
		{
			cmbMonthlyWeek.Enabled = rdbMonthlyWeekday.Checked;
			cmbMonthlyWeekday.Enabled = rdbMonthlyWeekday.Checked;
			lblOfTheMonth.Enabled = rdbMonthlyWeekday.Checked;
		}
		private void MonthlyDay_KeyPress(object sender, KeyPressEventArgs e)
		{
			if (!char.IsNumber(e.KeyChar) & !(Microsoft.VisualBasic.Strings.Asc(e.KeyChar)== 8))
			{
				e.Handled = true;
			}
			else
			{
				if (Microsoft.VisualBasic.Strings.Len(numMonthlyDay.Text)== 2 & char.IsNumber(e.KeyChar))
				{
					e.Handled = true;
				}
			}
		}
		private void cmdMonths_Click(object sender, System.EventArgs e)
		{
			SelectMonths selectMonths = new SelectMonths(selectedMonths);
			selectMonths.StartPosition = FormStartPosition.CenterScreen;
			selectMonths.ShowDialog();
			try
			{
				using (selectMonths) {
					if (selectMonths.DialogResult == DialogResult.OK)
					{
						selectedMonths = selectMonths._selectedMonths;
					}
				}
			}
			catch (System.Exception ex)
			{
				Logger.GetInstance().WriteToLog("ScheduleSettings", "cmdMonths_Click()"
				, ex.Message);
			}
		}
		private void DailyInterval_KeyPress(object sender, KeyPressEventArgs e)
		{
			if (!char.IsNumber(e.KeyChar) & !(Microsoft.VisualBasic.Strings.Asc(e.KeyChar)== 8))
			{
				e.Handled = true;
			}
			else
			{
				if (Microsoft.VisualBasic.Strings.Len(numDailyInterval.Text)== 4 & char.IsNumber(e.KeyChar))
				{
					e.Handled = true;
				}
			}
		}
		private Collection<Folder> GetSubFolders(Folder folder, Collection<Folder> folders)
		{
			FolderView folderView;
			FindFoldersResults results;
			System.Exception error;
			try
			{
				folderView = new FolderView(int.MaxValue);
				results = folder.FindFolders(folderView);
				foreach (Folder subFolder in results.Folders)
				{
					try
					{
						folders.Add(subFolder);
						if (subFolder.FindFolders(folderView).TotalCount > 0)
						{
							GetSubFolders(subFolder, folders);
						}
					}
					catch (System.Exception ex)
					{
						error = ex;
						Logger.GetInstance().WriteToLog("ExchangeConnector", "GetSubFOlders"
						, error.Message);
					}
				}
			}
			catch (System.Exception ex)
			{
				error = ex;
				Logger.GetInstance().WriteToLog("ExchangeConnector", "GetSubFOlders"
				, error.Message);
			}
			return folders;
		}
		private ExchangeVersion GetExchangeVersion(string version)
		{
			string lowerVersion = version.ToLower();
			if (lowerVersion != null) switch (lowerVersion) {
			case "exchange 2010":
				return ExchangeVersion.Exchange2010_SP2;

			case "exchange 2013":
				return ExchangeVersion.Exchange2013;

			case "exchange 2007":
				return ExchangeVersion.Exchange2007_SP1;

			}
			return ExchangeVersion.Exchange2010;
		}
		private void btnBack_Click(object sender, System.EventArgs e)
		{
			try
			{
				bool tabChanged = false;
				pnlSaveTemplate.Visible = false;
				if (tabControlWizard.SelectedIndex == 5)
				{
					pnlSaveTemplate.Visible = true;
				}
				if (!rdbExchangeServer.Checked && tabControlWizard.SelectedIndex == 2 && !tabChanged)
				{
					tabControlWizard.SelectedIndex = 0;
					tabChanged = true;
				}
				if (tabControlWizard.SelectedIndex == 11 && multipleList && !tabChanged)
				{
					tabControlWizard.SelectedIndex = 9;
					tabChanged = true;
				}
				if (tabControlWizard.SelectedIndex == 10 && !multipleList && rdoSpecificFolder.Checked && !tabChanged)
				{
					tabControlWizard.SelectedIndex = 8;
					tabChanged = true;
				}
				if (tabControlWizard.SelectedIndex == 10 && !multipleList && rdoDefaultFolder.Checked && !tabChanged)
				{
					tabControlWizard.SelectedIndex = 7;
					tabChanged = true;
				}
				if (tabControlWizard.SelectedIndex == 9 && !tabChanged)
				{
					tabControlWizard.SelectedIndex = 6;
					tabChanged = true;
				}
				if (tabControlWizard.SelectedIndex == 2 && exchgConnType == "publicfolders" && !tabChanged)
				{
					tabChanged = true;
					tabControlWizard.SelectedIndex = 0;
				}
				if (!tabChanged)
				{
					tabControlWizard.SelectedIndex -= 1;
				}
				ShowTab(tabControlWizard.SelectedIndex);
				if (tabControlWizard.SelectedIndex == tabControlWizard.TabCount - 1)
				{
					btnNext.Enabled = false;
					btnFinish.Enabled = true;
					btnBack.Enabled = true;
				}
				else if (tabControlWizard.SelectedIndex == 0)
				{
					btnFinish.Enabled = false;
					btnBack.Enabled = false;
				}
				else
				{
					btnFinish.Enabled = false;
					btnBack.Enabled = true;
					btnNext.Enabled = true;
				}
			}
			catch (System.Exception ex)
			{
				Logger.GetInstance().WriteToLog("ExchangeConnector", "btnBack_Click"
				, ex.Message);
			}
		}
		private void btnNext_Click(object sender, System.EventArgs e)
		{
			try
			{
				Cursor = Cursors.WaitCursor;
				bool isValid = ValidateTab(tabControlWizard.SelectedIndex);
				bool tabChanged = false;
				if (isValid)
				{
					if (tabControlWizard.SelectedIndex == 6 && multipleList)
					{
						tabControlWizard.SelectedIndex = 9;
						tabChanged = true;
					}
					if (tabControlWizard.SelectedIndex == 7 && !multipleList && rdoSpecificFolder.Checked)
					{
						tabControlWizard.SelectedIndex = 8;
						tabChanged = true;
					}
					if (tabControlWizard.SelectedIndex == 7 && !multipleList && rdoDefaultFolder.Checked)
					{
						tabControlWizard.SelectedIndex = 10;
						tabChanged = true;
					}
					if (tabControlWizard.SelectedIndex == 8 && !tabChanged)
					{
						tabControlWizard.SelectedIndex = 10;
						tabChanged = true;
					}
					if (tabControlWizard.SelectedIndex == 9 && !tabChanged)
					{
						tabControlWizard.SelectedIndex = 11;
						tabChanged = true;
					}
					if (tabControlWizard.SelectedIndex == 0 && exchgConnType == "publicfolders")
					{
						tabChanged = true;
						tabControlWizard.SelectedIndex = 2;
					}
					if (!tabChanged)
					{
						tabControlWizard.SelectedIndex += 1;
					}
					ShowTab(tabControlWizard.SelectedIndex);
					if (tabControlWizard.SelectedIndex == tabControlWizard.TabCount - 1)
					{
						btnNext.Enabled = false;
						btnFinish.Enabled = true;
						btnBack.Enabled = true;
					}
					else if (tabControlWizard.SelectedIndex == 0)
					{
						btnFinish.Enabled = false;
						btnBack.Enabled = false;
					}
					else
					{
						btnFinish.Enabled = false;
						btnBack.Enabled = true;
					}
				}
				Cursor = Cursors.Default;
			}
			catch (System.Exception ex)
			{
				Logger.GetInstance().WriteToLog("ExchangeConnector", "btnNext_Click"
				, ex.Message);
			}
			finally
			{
				Cursor = Cursors.Default;
			}
		}
		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			if (MessageBox.Show("Are you sure you want to close this wizard?", "Connection Wizard", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
			{
				Close();
			}
		}
	}
}
