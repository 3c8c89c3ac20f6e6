/*
 * A TabControl without tab headers: the wizards move between its pages in code. Windows asks for
 * the page area with message 0x1328 (TCM_ADJUSTRECT), answered so the pages cover the headers (as
 * 007's HeaderlessTabControl does); Mono's TabControl lays its pages out in DisplayRectangle,
 * which here is the whole client area.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ExternalConnector
{
    public class WizardTabControl : TabControl
    {
        public override Rectangle DisplayRectangle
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
