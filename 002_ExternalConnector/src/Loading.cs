/*
 * The small "please wait" window of the wizards' long steps (they only create it).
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
            ClientSize = new Size(240, 60);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            ControlBox = false;
            Controls.Add(new Label { Text = "Loading, please wait...", Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter });
        }
    }
}
