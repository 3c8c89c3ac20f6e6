/*
 * Layout of the main window (no designer code survives): menus and a toolbar for the jobs, the
 * connection list above and the selected connection's details below.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ExternalConnector
{
    public partial class ConnectorParent
    {
        private MenuStrip menuStrip1;
        private ToolStrip toolStrip1;
        private SplitContainer splitContainer1;
        private ListView lvConnections;
        private ListView lvDetails;

        private void InitializeComponent()
        {
            this.menuStrip1 = new MenuStrip();
            this.toolStrip1 = new ToolStrip();
            this.splitContainer1 = new SplitContainer();
            this.lvConnections = new ListView();
            this.lvDetails = new ListView();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.SuspendLayout();

            ToolStripMenuItem file = new ToolStripMenuItem("&File");
            file.DropDownItems.Add("&New connection...", null, this.newToolStripMenuItem_Click);
            file.DropDownItems.Add(new ToolStripSeparator());
            file.DropDownItems.Add("E&xit", null, this.exitToolStripMenuItem_Click);
            ToolStripMenuItem connection = new ToolStripMenuItem("&Connection");
            connection.DropDownItems.Add("&Edit...", null, this.editToolStripMenuItem_Click);
            connection.DropDownItems.Add("&Copy...", null, this.toolStripButton2_Click);
            connection.DropDownItems.Add("&Delete", null, this.toolStripButton4_Click);
            connection.DropDownItems.Add("&Run now", null, this.runnowtoolstripmenuitem_click);
            connection.DropDownItems.Add(new ToolStripSeparator());
            connection.DropDownItems.Add("View &settings...", null, this.viewSettingsToolStripMenuItem_Click);
            connection.DropDownItems.Add("&History...", null, this.historyToolStripMenuItem_Click);
            connection.DropDownItems.Add("Re&fresh", null, this.refreshToolStripMenuItem_Click);
            ToolStripMenuItem tools = new ToolStripMenuItem("&Tools");
            tools.DropDownItems.Add("Stored &profiles...", null, this.profilesToolStripMenuItem_Click);
            tools.DropDownItems.Add("&Error log", null, this.errorLogToolStripMenuItem_Click);
            ToolStripMenuItem help = new ToolStripMenuItem("&Help");
            help.DropDownItems.Add("&About External Data Connector...", null, this.aboutToolStripMenuItem_Click);
            this.menuStrip1.Items.AddRange(new ToolStripItem[] { file, connection, tools, help });

            this.toolStrip1.Items.Add("New", null, this.newToolStripMenuItem_Click);
            this.toolStrip1.Items.Add("Edit", null, this.editToolStripMenuItem_Click);
            this.toolStrip1.Items.Add("Copy", null, this.toolStripButton2_Click);
            this.toolStrip1.Items.Add("Delete", null, this.toolStripButton4_Click);
            this.toolStrip1.Items.Add("Run now", null, this.runnowtoolstripmenuitem_click);
            this.toolStrip1.Items.Add(new ToolStripSeparator());
            this.toolStrip1.Items.Add("View settings", null, this.viewSettingsToolStripMenuItem_Click);
            this.toolStrip1.Items.Add("History", null, this.historyToolStripMenuItem_Click);
            this.toolStrip1.Items.Add("Refresh", null, this.refreshToolStripMenuItem_Click);

            this.lvConnections.Dock = DockStyle.Fill;
            this.lvConnections.View = View.Details;
            this.lvConnections.FullRowSelect = true;
            this.lvConnections.HideSelection = false;
            this.lvConnections.MultiSelect = false;
            this.lvConnections.Columns.Add("Name", 160);
            this.lvConnections.Columns.Add("Type", 200);
            this.lvConnections.Columns.Add("Description", 180);
            this.lvConnections.Columns.Add("Source", 200);
            this.lvConnections.Columns.Add("Destination", 200);
            this.lvConnections.SelectedIndexChanged += new EventHandler(this.lvConnections_SelectedIndexChanged);
            this.lvConnections.DoubleClick += new EventHandler(this.editToolStripMenuItem_Click);

            this.lvDetails.Dock = DockStyle.Fill;
            this.lvDetails.View = View.Details;
            this.lvDetails.FullRowSelect = true;
            this.lvDetails.Columns.Add("Property", 220);
            this.lvDetails.Columns.Add("Value", 700);

            this.splitContainer1.Dock = DockStyle.Fill;
            this.splitContainer1.Orientation = Orientation.Horizontal;
            this.splitContainer1.Panel1.Controls.Add(this.lvConnections);
            this.splitContainer1.Panel2.Controls.Add(this.lvDetails);
            this.splitContainer1.Size = new Size(960, 590);
            this.splitContainer1.SplitterDistance = 250;

            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(960, 640);
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.toolStrip1);
            this.Controls.Add(this.menuStrip1);
            this.Font = new Font("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.MainMenuStrip = this.menuStrip1;
            this.Name = "ConnectorParent";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = Product.FullName;
            this.Load += new EventHandler(this.ConnectorParent_Load);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
