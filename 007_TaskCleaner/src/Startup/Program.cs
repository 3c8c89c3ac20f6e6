/*
 * Starts the wizard on an STA thread with visual styles; any exception escaping the form is
 * shown to the user and the process ends with a failure exit code.
 */
using System;
using System.Windows.Forms;
using TaskCleaner;

namespace TaskCleaner.Startup
{
	/// <summary>Entry point of the uninstall wizard.</summary>
	internal static class Program
	{
		[STAThread()]
		static void Main()
		{
			try
			{
				Application.EnableVisualStyles();
				Application.SetCompatibleTextRenderingDefault(false);
				Application.Run(new frmUninstaller());
			}
			catch (Exception ex)
			{
				Environment.ExitCode = 1;
				MessageBox.Show(ex.ToString(), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
	}
}
