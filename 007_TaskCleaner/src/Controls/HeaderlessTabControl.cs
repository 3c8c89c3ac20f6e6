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
        protected override void WndProc(ref Message m)
        {
            if (m.Msg == 0x1328 && !this.DesignMode) m.Result = (IntPtr)1;
            else base.WndProc(ref m);
        }
    }
}
