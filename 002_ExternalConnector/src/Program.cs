namespace ExternalConnector {
    static class Program {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [System.STAThread]
        static void Main() {
            // Exceptions that escape startup or the message loop end up in a message box instead
            // of ending the process unreported.
            try {
                System.Windows.Forms.Application.EnableVisualStyles();
                // This must come before any window is created; WinForms throws if it is called
                // afterwards.
                System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(false);
                // Run blocks until this form closes.
                System.Windows.Forms.Application.Run(new ExternalConnector.ConnectorParent());
            }
            catch (System.Exception ex) {
                System.Windows.Forms.MessageBox.Show(ex.ToString(), "ExternalConnector", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }
    }
}
