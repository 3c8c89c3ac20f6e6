namespace ExternalConnector
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    public class TaskOptions : Form
    {
        private Panel panel1;
        private RadioButton rdbDbtoSP;
        private Label label1;
        private Label label2;
        private RadioButton rdbSptoDb;
        private Label label3;
        private RadioButton rdbDbtoSplibrary;
        private Label label4;
        private RadioButton rdbExchgtoSP;
        private Button btnOk;
        private Button btnCancel;
        private Label label5;
        private RadioButton rdbMsgtoSP;
        private IContainer components = null;
        private string taskSelectorResult;

        public TaskOptions()
        {
            this.InitializeComponent();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            if (this.rdbDbtoSP.Checked)
            {
                this.taskSelector = "dbtosp";
            }
            else if (this.rdbSptoDb.Checked)
            {
                try
                {
                    this.taskSelector = "sptodb";
                }
                catch (Exception exception)
                {
                    ConnectionParameters.GetLogmanagerInstance().WriteToLog("ConnectorParent", "sharePointToDataSourceToolStripMenuItem_Click_1", exception.Message);
                }
            }
            else if (this.rdbDbtoSplibrary.Checked)
            {
                this.taskSelector = "dbtosplibrary";
            }
            else if (this.rdbExchgtoSP.Checked)
            {
                this.taskSelector = "exchgtosp";
            }
            else
            {
                this.taskSelector = "msgtosp";
            }
            this.Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager manager = new ComponentResourceManager(typeof(TaskOptions));
            this.panel1 = new Panel();
            this.label5 = new Label();
            this.rdbMsgtoSP = new RadioButton();
            this.btnCancel = new Button();
            this.btnOk = new Button();
            this.label4 = new Label();
            this.rdbExchgtoSP = new RadioButton();
            this.label3 = new Label();
            this.rdbDbtoSplibrary = new RadioButton();
            this.label2 = new Label();
            this.rdbSptoDb = new RadioButton();
            this.label1 = new Label();
            this.rdbDbtoSP = new RadioButton();
            this.panel1.SuspendLayout();
            base.SuspendLayout();
            this.panel1.BorderStyle = BorderStyle.FixedSingle;
            this.panel1.Controls.Add(this.label5);
            this.panel1.Controls.Add(this.rdbMsgtoSP);
            this.panel1.Controls.Add(this.btnCancel);
            this.panel1.Controls.Add(this.btnOk);
            this.panel1.Controls.Add(this.label4);
            this.panel1.Controls.Add(this.rdbExchgtoSP);
            this.panel1.Controls.Add(this.label3);
            this.panel1.Controls.Add(this.rdbDbtoSplibrary);
            this.panel1.Controls.Add(this.label2);
            this.panel1.Controls.Add(this.rdbSptoDb);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Controls.Add(this.rdbDbtoSP);
            this.panel1.Dock = DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(0x205, 0x19f);
            this.panel1.TabIndex = 0;
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(0x3b, 0x149);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(0x196, 0x27);
            this.label5.TabIndex = 10;
            this.label5.Text = manager.GetString("label5.Text");
            this.rdbMsgtoSP.AutoSize = true;
            this.rdbMsgtoSP.Font = new System.Drawing.Font("Tahoma", 8.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            this.rdbMsgtoSP.Location = new System.Drawing.Point(0x16, 0x132);
            this.rdbMsgtoSP.Name = "rdbMsgtoSP";
            this.rdbMsgtoSP.Size = new System.Drawing.Size(0xc7, 0x11);
            this.rdbMsgtoSP.TabIndex = 9;
            this.rdbMsgtoSP.Text = "Message Folders to SharePoint";
            this.rdbMsgtoSP.UseVisualStyleBackColor = true;
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(0x1ab, 0x17e);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(0x4b, 0x17);
            this.btnCancel.TabIndex = 1;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            this.btnOk.DialogResult = DialogResult.OK;
            this.btnOk.Location = new System.Drawing.Point(0x15a, 0x17e);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(0x4b, 0x17);
            this.btnOk.TabIndex = 8;
            this.btnOk.Text = "OK";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new EventHandler(this.btnOk_Click);
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(0x3b, 0xfc);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(0x199, 0x27);
            this.label4.TabIndex = 7;
            this.label4.Text = manager.GetString("label4.Text");
            this.rdbExchgtoSP.AutoSize = true;
            this.rdbExchgtoSP.Font = new System.Drawing.Font("Tahoma", 8.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            this.rdbExchgtoSP.Location = new System.Drawing.Point(0x16, 0xe5);
            this.rdbExchgtoSP.Name = "rdbExchgtoSP";
            this.rdbExchgtoSP.Size = new System.Drawing.Size(182, 0x11);
            this.rdbExchgtoSP.TabIndex = 6;
            this.rdbExchgtoSP.Text = "Public Folders to SharePoint";
            this.rdbExchgtoSP.UseVisualStyleBackColor = true;
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(0x3b, 0xba);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(0x18e, 0x1a);
            this.label3.TabIndex = 5;
            this.label3.Text = "Create a connection to apply metadata from external data sources to documents in \r\nSharePoint library";
            this.rdbDbtoSplibrary.AutoSize = true;
            this.rdbDbtoSplibrary.Font = new System.Drawing.Font("Tahoma", 8.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            this.rdbDbtoSplibrary.Location = new System.Drawing.Point(0x16, 0xa3);
            this.rdbDbtoSplibrary.Name = "rdbDbtoSplibrary";
            this.rdbDbtoSplibrary.Size = new System.Drawing.Size(0x11e, 0x11);
            this.rdbDbtoSplibrary.TabIndex = 4;
            this.rdbDbtoSplibrary.Text = "Apply External metadata to SharePoint library";
            this.rdbDbtoSplibrary.UseVisualStyleBackColor = true;
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(0x3b, 0x75);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(0x16a, 0x1a);
            this.label2.TabIndex = 3;
            this.label2.Text = "Create a connection to reflect changes made in your SharePoint list to your \r\nExternal Data Source objects.";
            this.rdbSptoDb.AutoSize = true;
            this.rdbSptoDb.Font = new System.Drawing.Font("Tahoma", 8.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            this.rdbSptoDb.Location = new System.Drawing.Point(0x16, 0x5e);
            this.rdbSptoDb.Name = "rdbSptoDb";
            this.rdbSptoDb.Size = new System.Drawing.Size(0xe0, 0x11);
            this.rdbSptoDb.TabIndex = 2;
            this.rdbSptoDb.Text = "SharePoint to External Data Source";
            this.rdbSptoDb.UseVisualStyleBackColor = true;
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(0x3b, 0x33);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(0x196, 0x1a);
            this.label1.TabIndex = 1;
            this.label1.Text = "Create a connection to import External Data Source objects (tables/worksheets) into \r\nSharePoint as List Items";
            this.rdbDbtoSP.AutoSize = true;
            this.rdbDbtoSP.Checked = true;
            this.rdbDbtoSP.Font = new System.Drawing.Font("Tahoma", 8.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            this.rdbDbtoSP.Location = new System.Drawing.Point(0x16, 28);
            this.rdbDbtoSP.Name = "rdbDbtoSP";
            this.rdbDbtoSP.Size = new System.Drawing.Size(0xe0, 0x11);
            this.rdbDbtoSP.TabIndex = 0;
            this.rdbDbtoSP.TabStop = true;
            this.rdbDbtoSP.Text = "External Data Source to SharePoint";
            this.rdbDbtoSP.UseVisualStyleBackColor = true;
            base.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.ClientSize = new System.Drawing.Size(0x205, 0x19f);
            base.Controls.Add(this.panel1);
            base.FormBorderStyle = FormBorderStyle.FixedDialog;
            base.Icon = (Icon) manager.GetObject("$this.Icon");
            base.MaximizeBox = false;
            base.MinimizeBox = false;
            base.Name = "TaskOptions";
            base.ShowInTaskbar = false;
            this.Text = "EDC Connection Options";
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            base.ResumeLayout(false);
        }

        public string taskSelector
        {
            get
            {
                return this.taskSelectorResult;
            }
            set
            {
                this.taskSelectorResult = value;
            }
        }
    }
}
