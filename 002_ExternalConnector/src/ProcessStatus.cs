/*
 * Progress window for a long step of the Exchange wizard: RunProcess shows it and raises
 * ProcessStart on a worker thread (the wizard's handler does the work, invoking itself where it
 * touches its controls); the window closes when the step ends, unless kept open.
 */
using System;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using Pelvera.Common.Logger;

namespace ExternalConnector
{
    public class ProcessStatusEventArgs : EventArgs
    {
        public ProcessStatusEventArgs(string processName, object argument)
        {
            ProcessName = processName;
            Argument = argument;
        }

        public string ProcessName { get; private set; }
        public object Argument { get; private set; }
    }

    public class ProcessStatus : Form
    {
        private readonly bool keepOpen;

        public event EventHandler<ProcessStatusEventArgs> ProcessStart;

        public ProcessStatus(bool keepOpen)
        {
            this.keepOpen = keepOpen;
            InitializeComponent();
        }

        public bool ShowProgress { get { return progressBar.Visible; } set { Call(() => progressBar.Visible = value); } }
        public bool ShowCancel { get { return btnCancel.Visible; } set { Call(() => btnCancel.Visible = value); } }
        public bool ShowStatus { get { return lblStatus.Visible; } set { Call(() => lblStatus.Visible = value); } }
        public bool Cancelled { get; private set; }

        /// <summary>Shows the window until the step named processName has run.</summary>
        public void RunProcess(object sender, string processName, object argument)
        {
            Thread worker = new Thread(() =>
            {
                try
                {
                    if (ProcessStart != null) ProcessStart(sender ?? this, new ProcessStatusEventArgs(processName, argument));
                }
                catch (Exception ex)
                {
                    LogManager.GetInstance().WriteToLog("ProcessStatus", processName, ex.Message);
                }
                if (!keepOpen) Call(Close);
            });
            worker.IsBackground = true;
            Shown += (s, e) => worker.Start();
            ShowDialog();
        }

        public void UpdateResult(string status)
        {
            Call(() => lblStatus.Text = status);
        }

        private void Call(Action action)
        {
            if (IsHandleCreated && InvokeRequired) BeginInvoke(action); else action();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Cancelled = true;
            Close();
        }

        #region Windows Form Designer generated code
        private Label lblStatus;
        private ProgressBar progressBar;
        private Button btnCancel;

        private void InitializeComponent()
        {
            this.lblStatus = new Label();
            this.progressBar = new ProgressBar();
            this.btnCancel = new Button();
            this.SuspendLayout();
            this.lblStatus.Location = new Point(12, 12);
            this.lblStatus.Size = new Size(360, 20);
            this.lblStatus.Text = "Please wait...";
            this.progressBar.Location = new Point(12, 38);
            this.progressBar.Size = new Size(360, 18);
            this.progressBar.Style = ProgressBarStyle.Marquee;
            this.btnCancel.Location = new Point(297, 66);
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            this.ClientSize = new Size(384, 100);
            this.Controls.Add(this.lblStatus);
            this.Controls.Add(this.progressBar);
            this.Controls.Add(this.btnCancel);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Processing";
            this.ResumeLayout(false);
        }
        #endregion
    }
}
