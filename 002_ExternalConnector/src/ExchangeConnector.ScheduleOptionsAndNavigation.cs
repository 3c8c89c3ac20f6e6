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
		private void drpScheduleType_SelectedIndexChanged(object e, System.EventArgs g)
		{
			try
			{
				pnlDaily.Visible = false;
				pnlWeekly.Visible = false;
				pnlMonthly.Visible = false;
				pnlOnce.Visible = false;
				idleSettings.Visible = false;
				string m = drpScheduleType.Text;
				if ((object)m != null)
				switch (m)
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
			catch (System.Exception i)
			{
				Logger.GetInstance().WriteToLog("ExchangeConnector", "drpScheduleType_SelectedIndexChanged"
				, i.Message);
			}
			Refresh();
		}
		private void DisableScheduleOptions(object e, System.EventArgs g)
		{
			grpSchedule.Enabled = false;
		}
		private void EnableScheduleOptions(object e, System.EventArgs g)
		{
			grpSchedule.Enabled = true;
		}
		private void IdleMinutes_KeyPress(object e, KeyPressEventArgs g)
		{
			if (!char.IsNumber(g.KeyChar) & !(Microsoft.VisualBasic.Strings.Asc(g.KeyChar)== 8))
			{
				g.Handled = true;
			}
			else
			{
				if (Microsoft.VisualBasic.Strings.Len(numIdleMinutes.Text)== 3 & char.IsNumber(g.KeyChar))
				{
					g.Handled = true;
				}
			}
		}
		private void WeeklyInterval_KeyPress(object e, KeyPressEventArgs g)
		{
			if (!char.IsNumber(g.KeyChar) & !(Microsoft.VisualBasic.Strings.Asc(g.KeyChar)== 8))
			{
				g.Handled = true;
			}
			else
			{
				if (Microsoft.VisualBasic.Strings.Len(numWeeklyInterval.Text)== 4 & char.IsNumber(g.KeyChar))
				{
					g.Handled = true;
				}
			}
		}
		private void MonthlyDayOption_CheckedChanged(object e, System.EventArgs g)
		{
			numMonthlyDay.Enabled = rdbMonthlyDay.Checked;
			lblStatus.Enabled = rdbMonthlyDay.Checked;
		}
		private void MonthlyWeekdayOption_CheckedChanged(object e, System.EventArgs g)
		{
			cmbMonthlyWeek.Enabled = rdbMonthlyWeekday.Checked;
			cmbMonthlyWeekday.Enabled = rdbMonthlyWeekday.Checked;
			lblOfTheMonth.Enabled = rdbMonthlyWeekday.Checked;
		}
		private void MonthlyDay_KeyPress(object e, KeyPressEventArgs g)
		{
			if (!char.IsNumber(g.KeyChar) & !(Microsoft.VisualBasic.Strings.Asc(g.KeyChar)== 8))
			{
				g.Handled = true;
			}
			else
			{
				if (Microsoft.VisualBasic.Strings.Len(numMonthlyDay.Text)== 2 & char.IsNumber(g.KeyChar))
				{
					g.Handled = true;
				}
			}
		}
		private void cmdMonths_Click(object e, System.EventArgs g)
		{
			SelectMonths i = new SelectMonths(selectedMonths);
			i.StartPosition = FormStartPosition.CenterScreen;
			i.ShowDialog();
			try
			{
				using (i) {
					if (i.DialogResult == DialogResult.OK)
					{
						selectedMonths = i._selectedMonths;
					}
				}
			}
			catch (System.Exception m)
			{
				Logger.GetInstance().WriteToLog("ScheduleSettings", "cmdMonths_Click()"
				, m.Message);
			}
		}
		private void DailyInterval_KeyPress(object e, KeyPressEventArgs g)
		{
			if (!char.IsNumber(g.KeyChar) & !(Microsoft.VisualBasic.Strings.Asc(g.KeyChar)== 8))
			{
				g.Handled = true;
			}
			else
			{
				if (Microsoft.VisualBasic.Strings.Len(numDailyInterval.Text)== 4 & char.IsNumber(g.KeyChar))
				{
					g.Handled = true;
				}
			}
		}
		private Collection<Folder> GetSubFolders(Folder e, Collection<Folder> g)
		{
			FolderView i;
			FindFoldersResults m;
			System.Exception t;
			try
			{
				i = new FolderView(int.MaxValue);
				m = e.FindFolders(i);
				foreach (Folder s in m.Folders)
				{
					try
					{
						g.Add(s);
						if (s.FindFolders(i).TotalCount > 0)
						{
							GetSubFolders(s, g);
						}
					}
					catch (System.Exception @if)
					{
						t = @if;
						Logger.GetInstance().WriteToLog("ExchangeConnector", "GetSubFOlders"
						, t.Message);
					}
				}
			}
			catch (System.Exception @in)
			{
				t = @in;
				Logger.GetInstance().WriteToLog("ExchangeConnector", "GetSubFOlders"
				, t.Message);
			}
			return g;
		}
		private ExchangeVersion GetExchangeVersion(string e)
		{
			string g = e.ToLower();
			if ((object)g != null) switch (g) {
			case "exchange 2010":
				return ExchangeVersion.Exchange2010_SP2;

			case "exchange 2013":
				return ExchangeVersion.Exchange2013;

			case "exchange 2007":
				return ExchangeVersion.Exchange2007_SP1;

			}
			return ExchangeVersion.Exchange2010;
		}
		private void btnBack_Click(object e, System.EventArgs g)
		{
			try
			{
				bool i = false;
				pnlSaveTemplate.Visible = false;
				if (tabControlWizard.SelectedIndex == 5)
				{
					pnlSaveTemplate.Visible = true;
				}
				if (!rdbExchangeServer.Checked && tabControlWizard.SelectedIndex == 2 && !i)
				{
					tabControlWizard.SelectedIndex = 0;
					i = true;
				}
				if (tabControlWizard.SelectedIndex == 11 && multipleList && !i)
				{
					tabControlWizard.SelectedIndex = 9;
					i = true;
				}
				if (tabControlWizard.SelectedIndex == 10 && !multipleList && rdoSpecificFolder.Checked && !i)
				{
					tabControlWizard.SelectedIndex = 8;
					i = true;
				}
				if (tabControlWizard.SelectedIndex == 10 && !multipleList && rdoDefaultFolder.Checked && !i)
				{
					tabControlWizard.SelectedIndex = 7;
					i = true;
				}
				if (tabControlWizard.SelectedIndex == 9 && !i)
				{
					tabControlWizard.SelectedIndex = 6;
					i = true;
				}
				if (tabControlWizard.SelectedIndex == 2 && exchgConnType == "publicfolders" && !i)
				{
					i = true;
					tabControlWizard.SelectedIndex = 0;
				}
				if (!i)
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
			catch (System.Exception m)
			{
				Logger.GetInstance().WriteToLog("ExchangeConnector", "btnBack_Click"
				, m.Message);
			}
		}
		private void btnNext_Click(object e, System.EventArgs g)
		{
			try
			{
				Cursor = Cursors.WaitCursor;
				bool i = ValidateTab(tabControlWizard.SelectedIndex);
				bool m = false;
				if (i)
				{
					if (tabControlWizard.SelectedIndex == 6 && multipleList)
					{
						tabControlWizard.SelectedIndex = 9;
						m = true;
					}
					if (tabControlWizard.SelectedIndex == 7 && !multipleList && rdoSpecificFolder.Checked)
					{
						tabControlWizard.SelectedIndex = 8;
						m = true;
					}
					if (tabControlWizard.SelectedIndex == 7 && !multipleList && rdoDefaultFolder.Checked)
					{
						tabControlWizard.SelectedIndex = 10;
						m = true;
					}
					if (tabControlWizard.SelectedIndex == 8 && !m)
					{
						tabControlWizard.SelectedIndex = 10;
						m = true;
					}
					if (tabControlWizard.SelectedIndex == 9 && !m)
					{
						tabControlWizard.SelectedIndex = 11;
						m = true;
					}
					if (tabControlWizard.SelectedIndex == 0 && exchgConnType == "publicfolders")
					{
						m = true;
						tabControlWizard.SelectedIndex = 2;
					}
					if (!m)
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
			catch (System.Exception s)
			{
				Logger.GetInstance().WriteToLog("ExchangeConnector", "btnNext_Click"
				, s.Message);
			}
			finally
			{
				Cursor = Cursors.Default;
			}
		}
		private void btnCancel_Click(object e, System.EventArgs g)
		{
			if (MessageBox.Show("Are you sure you want to close this wizard?", "Connection Wizard", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
			{
				Close();
			}
		}
	}
}
