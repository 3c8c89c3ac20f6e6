/*
 * TabControl that answers message 0x1328 with 1 outside design mode; every other message reaches
 * the base handler.
 */
using System;
using System.Windows.Forms;


namespace TaskCleaner.Controls
{
    internal class HeaderlessTabControl : TabControl
    {
        // Mono never sends 0x1328 and lays the pages out in DisplayRectangle: the whole client
        // area hides the tab strip there too.
        public override System.Drawing.Rectangle DisplayRectangle
        {
            get { return this.DesignMode ? base.DisplayRectangle : this.ClientRectangle; }
        }

        protected override void WndProc(ref Message m)
        {
            if (m.Msg == 0x1328 && !this.DesignMode) m.Result = (IntPtr)1;
            else base.WndProc(ref m);
        }
    }
}
