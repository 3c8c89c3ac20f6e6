/*
 * Starts the desktop app: enables visual styles, then runs a ConnectorParent form as the main
 * window until it closes, and any exception escaping that run is caught and ignored.
 */
namespace ExternalConnector {
    static class Program {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [System.STAThread]
        static void Main() {
            try {
                System.Windows.Forms.Application.EnableVisualStyles();
                System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(false);
                System.Windows.Forms.Application.Run(new ExternalConnector.ConnectorParent());
            }
            catch {
            }
        }
    }
}
