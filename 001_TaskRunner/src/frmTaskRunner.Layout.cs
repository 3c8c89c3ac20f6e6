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
        private GroupBox grpScheduleDesc;
        private Label lblSrcCaption;
        private Label lblsrc;
        private Label lblDestCaption;
        private Label lblDest;
        private ProgressBar progressBar1;
        private Label lblStatus;
        private Panel pnlDetails;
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
        private Button btnDetails;
        private Button btnEndTask;
        private Timer timercnt;
        private BackgroundWorker bgWorker;

        #region Other names of the same controls
        private ProgressBar bar { get { return progressBar1; } }
        private ProgressBar pbMain { get { return progressBar1; } }
        private ProgressBar pbTaskRunner { get { return progressBar1; } }
        private ProgressBar progressBar { get { return progressBar1; } }
        private ProgressBar progBar_Update { get { return progressBar1; } }
        private Label lbProgressText { get { return lblStatus; } }
        private Label lblControl { get { return lblStatus; } }
        private Label lblProcesssing { get { return lblStatus; } }
        private Label lblProgressBar_Update { get { return lblStatus; } }
        private BackgroundWorker backgroundWorker1 { get { return bgWorker; } }
        private BackgroundWorker bgw_Update_Import { get { return bgWorker; } }
        private Timer timer1 { get { return timercnt; } }
        private Panel pinkBox { get { return pnlDetails; } }
        #endregion

        private void InitializeComponent()
        {
            this.components = new Container();
            this.lblTaskCaption = new Label();
            this.lblscheduledesc = new Label();
            this.lblStart = new Label();
            this.grpScheduleDesc = new GroupBox();
            this.lblSrcCaption = new Label();
            this.lblsrc = new Label();
            this.lblDestCaption = new Label();
            this.lblDest = new Label();
            this.progressBar1 = new ProgressBar();
            this.lblStatus = new Label();
            this.pnlDetails = new Panel();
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
            this.btnDetails = new Button();
            this.btnEndTask = new Button();
            this.timercnt = new Timer(this.components);
            this.bgWorker = new BackgroundWorker();
            this.grpScheduleDesc.SuspendLayout();
            this.pnlDetails.SuspendLayout();
            this.SuspendLayout();

            SetLabel(this.lblTaskCaption, "lblTaskCaption", "Connection:", 10, 9, true);
            SetLabel(this.lblscheduledesc, "lblscheduledesc", "", 110, 9, false);
            SetLabel(this.lblStart, "lblStart", "Start Time :", 10, 29, false);

            // The group: source, destination, progress and status; the folder counters below them
            // show when Details opens it to 203 pixels (closed: 96).
            this.grpScheduleDesc.Name = "grpScheduleDesc";
            this.grpScheduleDesc.Text = "Copy";
            this.grpScheduleDesc.Location = new Point(8, 48);
            this.grpScheduleDesc.Size = new Size(576, 96);
            this.grpScheduleDesc.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            SetLabel(this.lblSrcCaption, "lblSrcCaption", "Source:", 8, 18, true);
            SetLabel(this.lblsrc, "lblsrc", "", 100, 18, false);
            SetLabel(this.lblDestCaption, "lblDestCaption", "Destination:", 8, 36, true);
            SetLabel(this.lblDest, "lblDest", "", 100, 36, false);
            this.progressBar1.Name = "progressBar1";
            this.progressBar1.Location = new Point(8, 55);
            this.progressBar1.Size = new Size(558, 18);
            this.progressBar1.Style = ProgressBarStyle.Marquee;
            this.progressBar1.MarqueeAnimationSpeed = 30;
            SetLabel(this.lblStatus, "lblStatus", "Processing...", 8, 76, false);
            this.grpScheduleDesc.Controls.AddRange(new Control[] { this.lblSrcCaption, this.lblsrc, this.lblDestCaption, this.lblDest, this.progressBar1, this.lblStatus, this.pnlDetails });

            this.pnlDetails.Name = "pnlDetails";
            this.pnlDetails.Location = new Point(8, 96);
            this.pnlDetails.Size = new Size(558, 100);
            this.pnlDetails.Visible = false;
            SetLabel(this.lblFolderCountCaption, "lblFolderCountCaption", "Folders to process:", 0, 6, false);
            SetLabel(this.lblFolderCount, "lblToProcessValue", "0", 200, 6, false);
            SetLabel(this.lblFoldersProcessedCaption, "lblFoldersProcessedCaption", "Folders processed:", 0, 26, false);
            SetLabel(this.lblFoldersProcessed, "lblProcessedValue", "0", 200, 26, false);
            SetLabel(this.lblCurFolderCaption, "lblCurFolderCaption", "Current folder:", 0, 46, false);
            SetLabel(this.lblCurFolder, "lblCurrentFolder", "", 200, 46, false);
            SetLabel(this.lblCurMb, "lblCOpyCurrentProgress", "", 0, 70, false);
            this.pnlDetails.Controls.AddRange(new Control[] { this.lblFolderCountCaption, this.lblFolderCount, this.lblFoldersProcessedCaption, this.lblFoldersProcessed, this.lblCurFolderCaption, this.lblCurFolder, this.lblCurMb });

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
            this.btnDetails.Name = "btnDetails";
            this.btnDetails.Text = "&Details >>";
            this.btnDetails.Location = new Point(418, 152);
            this.btnDetails.Size = new Size(80, 24);
            this.btnDetails.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnDetails.Click += new System.EventHandler(this.btnDetails_Click);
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
            this.Controls.AddRange(new Control[] { this.lblTaskCaption, this.lblscheduledesc, this.lblStart, this.grpScheduleDesc, this.lblElapsedCaption, this.elapsedTimer, this.chkkeepchange, this.btnDetails, this.btnEndTask });
            this.Font = new Font("Tahoma", 8.25F);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "frmTaskRunner";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "External Data Connector - Copy Operation";
            this.pnlDetails.ResumeLayout(false);
            this.grpScheduleDesc.ResumeLayout(false);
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
