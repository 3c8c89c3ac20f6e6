/*
 * The small "please wait" window the wizards create while they read a data source or a site.
 */
using System.Drawing;
using System.Windows.Forms;

namespace ExternalConnector
{
    public class Loading : Form
    {
        public Loading()
        {
            Text = "Loading";
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            StartPosition = FormStartPosition.CenterScreen;
            ClientSize = new Size(220, 60);
            ShowInTaskbar = false;
            Controls.Add(new Label { Text = "Please wait...", AutoSize = true, Location = new Point(20, 22) });
        }
    }
}
