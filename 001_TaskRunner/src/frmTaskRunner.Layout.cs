/*
 * The progress window's layout (the designer code the runner lacks), modelled on 002's
 * TempTaskRunner: connection name and start time, a group with source, destination, progress
 * bar and status (it grows to show the folder counters of an Exchange copy), elapsed time, the
 * keep-changes box, Details and Stop, the timer and the background worker with the handlers the
 * code has. Each control is declared once; the other names the pieces use for it follow as
 * properties.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TaskRunner
{
    public partial class frmTaskRunner
    {
        private Label lblTaskCaption;
        private Label lblscheduledesc;
        private Label lblStart;
        private GroupBox fh;
        private Label lblSrcCaption;
        private Label lblsrc;
        private Label lblDestCaption;
        private Label lblDest;
        private ProgressBar fi;
        private Label fl;
        private Panel RCVZFZ;
        private Label lblFolderCountCaption;
        private Label lblFolderCount;
        private Label lblFoldersProcessedCaption;
        private Label lblFoldersProcessed;
        private Label lblCurFolderCaption;
        private Label lblCurFolder;
        private Label lblCurMb;
        private Label lblElapsedCaption;
        private Label elapsedTimer;
        private CheckBox chkkeepchange;
        private Button fv;
        private Button btnEndTask;
        private Timer timercnt;
        private BackgroundWorker bgWorker;

        #region Other names of the same controls
        private ProgressBar bar { get { return fi; } }
        private ProgressBar pbMain { get { return fi; } }
        private ProgressBar pbTaskRunner { get { return fi; } }
        private ProgressBar progressBar { get { return fi; } }
        private ProgressBar progBar_Update { get { return fi; } }
        private Label lbProgressText { get { return fl; } }
        private Label lblControl { get { return fl; } }
        private Label lblProcesssing { get { return fl; } }
        private Label lblStatus { get { return fl; } }
        private Label lblProgressBar_Update { get { return fl; } }
        private BackgroundWorker backgroundWorker1 { get { return bgWorker; } }
        private BackgroundWorker bgw_Update_Import { get { return bgWorker; } }
        private Timer timer1 { get { return timercnt; } }
        private Panel pinkBox { get { return RCVZFZ; } }
        private GroupBox grpScheduleDesc { get { return fh; } }
        private Label ft { get { return lblFolderCount; } }
        private Label fs { get { return lblFoldersProcessed; } }
        private Label hVqGk { get { return lblCurFolder; } }
        private Label pn5LMZ { get { return lblCurMb; } }
        #endregion

        private void InitializeComponent()
        {
            this.components = new Container();
            this.lblTaskCaption = new Label();
            this.lblscheduledesc = new Label();
            this.lblStart = new Label();
            this.fh = new GroupBox();
            this.lblSrcCaption = new Label();
            this.lblsrc = new Label();
            this.lblDestCaption = new Label();
            this.lblDest = new Label();
            this.fi = new ProgressBar();
            this.fl = new Label();
            this.RCVZFZ = new Panel();
            this.lblFolderCountCaption = new Label();
            this.lblFolderCount = new Label();
            this.lblFoldersProcessedCaption = new Label();
            this.lblFoldersProcessed = new Label();
            this.lblCurFolderCaption = new Label();
            this.lblCurFolder = new Label();
            this.lblCurMb = new Label();
            this.lblElapsedCaption = new Label();
            this.elapsedTimer = new Label();
            this.chkkeepchange = new CheckBox();
            this.fv = new Button();
            this.btnEndTask = new Button();
            this.timercnt = new Timer(this.components);
            this.bgWorker = new BackgroundWorker();
            this.fh.SuspendLayout();
            this.RCVZFZ.SuspendLayout();
            this.SuspendLayout();

            SetLabel(this.lblTaskCaption, "lblTaskCaption", "Connection:", 10, 9, true);
            SetLabel(this.lblscheduledesc, "lblscheduledesc", "", 110, 9, false);
            SetLabel(this.lblStart, "lblStart", "Start Time :", 10, 29, false);

            // The group: source, destination, progress and status; the folder counters below them
            // show when Details opens it to 203 pixels (closed: 96).
            this.fh.Name = "grpScheduleDesc";
            this.fh.Text = "Copy";
            this.fh.Location = new Point(8, 48);
            this.fh.Size = new Size(576, 96);
            this.fh.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            SetLabel(this.lblSrcCaption, "lblSrcCaption", "Source:", 8, 18, true);
            SetLabel(this.lblsrc, "lblsrc", "", 100, 18, false);
            SetLabel(this.lblDestCaption, "lblDestCaption", "Destination:", 8, 36, true);
            SetLabel(this.lblDest, "lblDest", "", 100, 36, false);
            this.fi.Name = "progressBar1";
            this.fi.Location = new Point(8, 55);
            this.fi.Size = new Size(558, 18);
            this.fi.Style = ProgressBarStyle.Marquee;
            this.fi.MarqueeAnimationSpeed = 30;
            SetLabel(this.fl, "lblStatus", "Processing...", 8, 76, false);
            this.fh.Controls.AddRange(new Control[] { this.lblSrcCaption, this.lblsrc, this.lblDestCaption, this.lblDest, this.fi, this.fl, this.RCVZFZ });

            this.RCVZFZ.Name = "pnlDetails";
            this.RCVZFZ.Location = new Point(8, 96);
            this.RCVZFZ.Size = new Size(558, 100);
            this.RCVZFZ.Visible = false;
            SetLabel(this.lblFolderCountCaption, "lblFolderCountCaption", "Folders to process:", 0, 6, false);
            SetLabel(this.lblFolderCount, "lblToProcessValue", "0", 200, 6, false);
            SetLabel(this.lblFoldersProcessedCaption, "lblFoldersProcessedCaption", "Folders processed:", 0, 26, false);
            SetLabel(this.lblFoldersProcessed, "lblProcessedValue", "0", 200, 26, false);
            SetLabel(this.lblCurFolderCaption, "lblCurFolderCaption", "Current folder:", 0, 46, false);
            SetLabel(this.lblCurFolder, "lblCurrentFolder", "", 200, 46, false);
            SetLabel(this.lblCurMb, "lblCOpyCurrentProgress", "", 0, 70, false);
            this.RCVZFZ.Controls.AddRange(new Control[] { this.lblFolderCountCaption, this.lblFolderCount, this.lblFoldersProcessedCaption, this.lblFoldersProcessed, this.lblCurFolderCaption, this.lblCurFolder, this.lblCurMb });

            // Below the group, kept at the window's bottom edge when it grows.
            SetLabel(this.lblElapsedCaption, "ElapsedTimeLabel", "Elapsed Time:", 10, 156, true);
            SetLabel(this.elapsedTimer, "TimeLabel", "00.00:00:00", 110, 156, false);
            this.lblElapsedCaption.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.elapsedTimer.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.chkkeepchange.Name = "chkkeepchange";
            this.chkkeepchange.Text = "Keep changes";
            this.chkkeepchange.Location = new Point(10, 178);
            this.chkkeepchange.Size = new Size(200, 20);
            this.chkkeepchange.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.fv.Name = "btnDetails";
            this.fv.Text = "&Details >>";
            this.fv.Location = new Point(418, 152);
            this.fv.Size = new Size(80, 24);
            this.fv.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.fv.Click += new System.EventHandler(this.btnDetails_Click);
            this.btnEndTask.Name = "btnEndTask";
            this.btnEndTask.Text = "&Stop";
            this.btnEndTask.Location = new Point(504, 152);
            this.btnEndTask.Size = new Size(80, 24);
            this.btnEndTask.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnEndTask.Click += new System.EventHandler(this.btnEndTask_Click);

            this.timercnt.Interval = 1000;
            this.timercnt.Tick += new System.EventHandler(this.ElapsedTimer_Tick);
            this.bgWorker.WorkerReportsProgress = true;
            this.bgWorker.WorkerSupportsCancellation = true;
            this.bgWorker.DoWork += new DoWorkEventHandler(this.bgWorker_DoWork);
            this.bgWorker.ProgressChanged += new ProgressChangedEventHandler(this.bgWorker_ProgressChanged);
            this.bgWorker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(this.bgWorker_RunWorkerCompleted);

            this.ClientSize = new Size(592, 215);
            this.Controls.AddRange(new Control[] { this.lblTaskCaption, this.lblscheduledesc, this.lblStart, this.fh, this.lblElapsedCaption, this.elapsedTimer, this.chkkeepchange, this.fv, this.btnEndTask });
            this.Font = new Font("Tahoma", 8.25F);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "frmTaskRunner";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "External Data Connector - Copy Operation";
            this.RCVZFZ.ResumeLayout(false);
            this.fh.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private static void SetLabel(Label label, string name, string text, int x, int y, bool bold)
        {
            label.Name = name;
            label.Text = text;
            label.Location = new Point(x, y);
            label.AutoSize = true;
            if (bold)
            {
                label.Font = new Font("Tahoma", 8.25F, FontStyle.Bold);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
