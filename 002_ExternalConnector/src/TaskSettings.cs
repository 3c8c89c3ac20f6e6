/*
 * Shows a read-only report of a task's settings as an HTML page in an embedded browser inside a
 * fixed-size dialog. The constructor takes seven lists of property/value pairs, one per report
 * section. When the form loads, CreateHTML, CreateBODY and EndHTML run in that order, all writing
 * into one shared StringBuilder, and EndHTML hands the finished text to the browser. Each
 * non-empty list becomes a titled section with a two-column table holding one row per pair, while
 * an empty list produces nothing. Apart from the browser, the only control is a Close button.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace ExternalConnector {
    public class TaskSettings : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Panel panel2;
        /// <summary>
        /// Renders the generated page; it fills panel2, which in turn fills everything above the
        /// bottom button strip.
        /// </summary>
        private System.Windows.Forms.WebBrowser _contentBrowser;
        /// <summary>
        /// Standard designer disposal: the component container is released only when disposing is
        /// true, and the base form then disposes its child controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Designer layout: a 666x609 client area split into a 38-pixel button strip docked at the
        /// bottom and a browser panel filling the remaining 666x571. The Load handler wired here is
        /// what triggers page generation.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TaskSettings));
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnClose = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this._contentBrowser = new System.Windows.Forms.WebBrowser();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.btnClose);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 571);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(666, 38);
            this.panel1.TabIndex = 1;
            // 
            // btnClose
            // 
            this.btnClose.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnClose.Location = new System.Drawing.Point(582, 8);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.TabIndex = 0;
            this.btnClose.Text = "Close";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this._contentBrowser);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(0, 0);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(666, 571);
            this.panel2.TabIndex = 2;
            // 
            // _contentBrowser
            // 
            this._contentBrowser.Dock = System.Windows.Forms.DockStyle.Fill;
            this._contentBrowser.Location = new System.Drawing.Point(0, 0);
            this._contentBrowser.MinimumSize = new System.Drawing.Size(20, 20);
            this._contentBrowser.Name = "_contentBrowser";
            this._contentBrowser.Size = new System.Drawing.Size(666, 571);
            this._contentBrowser.TabIndex = 1;
            // 
            // TaskSettings
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(666, 609);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "TaskSettings";
            this.ShowInTaskbar = false;
            this.Text = "Task Settings";
            this.Load += new System.EventHandler(this.TaskSettings_Load);
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Designer component container; Dispose releases it only when it is non-null.
        /// </summary>
        System.ComponentModel.IContainer components = null;

        /// <summary>
        /// One row of the Connection Details section: Property becomes the left cell and Value the
        /// right cell. The six other DetailsView classes have the same shape and each feeds its own
        /// section; a null Value renders as an empty cell.
        /// </summary>
        public class ConnectionDetailsView
        {
            string connProp;
            public string Property
            {
                set
                {
                    connProp=value;
                }
                get
                {
                    return this.connProp;
                }
            }
            string connVal;
            public string Value
            {
                set
                {
                    connVal=value;
                }
                get
                {
                    return this.connVal;
                }
            }
        }

        /// <summary>
        /// One row of the Source Details section, shaped like ConnectionDetailsView.
        /// </summary>
        public class SourceDetailsView
        {
            string srcProp;
            public string Property
            {
                set
                {
                    srcProp = value;
                }
                get
                {
                    return this.srcProp;
                }
            }
            string srcVal;
            public string Value
            {
                set
                {
                    srcVal = value;
                }
                get
                {
                    return this.srcVal;
                }
            }
        }

        /// <summary>
        /// One row of the Destination Details section.
        /// </summary>
        public class DestinationDetailsView
        {
            string destProp;
            public string Property
            {
                set
                {
                    destProp=value;
                }
                get
                {
                    return this.destProp;
                }
            }
            string destVal;
            public string Value
            {
                set
                {
                    destVal=value;
                }
                get
                {
                    return this.destVal;
                }
            }
        }
        /// <summary>
        /// One row of the Mapping Details section.
        /// </summary>
        public class MappingDetailsView
        {
            string mappingProp;
            public string Property
            {
                set
                {
                    mappingProp=value;
                }
                get
                {
                    return this.mappingProp;
                }
            }
            string mappingval;
            public string Value
            {
                set
                {
                    mappingval=value;
                }
                get
                {
                    return this.mappingval;
                }
            }
        }
        /// <summary>
        /// One row of the Publish Details section.
        /// </summary>
        public class PublishDetailsView
        {
            string pubProp;
            public string Property
            {
                set
                {
                    pubProp=value;
                }
                get
                {
                    return this.pubProp;
                }
            }
            string pubval;
            public string Value
            {
                set
                {
                    pubval=value;
                }
                get
                {
                    return this.pubval;
                }
            }
        }
        /// <summary>
        /// One row of the Export Details section.
        /// </summary>
        public class ExportDetailsView
        {
            string expProp;
            public string Property
            {
                set
                {
                    expProp=value;
                }
                get
                {
                    return this.expProp;
                }
            }
            string expVal;
            public string Value
            {
                set
                {
                    expVal=value;
                }
                get
                {
                    return this.expVal;
                }
            }
        }
        /// <summary>
        /// One row of the Schedule Details section.
        /// </summary>
        public class ScheduleDetailsView
        {
            string schProp;
            public string Property
            {
                set
                {
                    schProp=value;
                }
                get
                {
                    return this.schProp;
                }
            }
            string schVal;
            public string Value
            {
                set
                {
                    schVal=value;
                }
                get
                {
                    return this.schVal;
                }
            }
        }

        /// <summary>
        /// Shared buffer written by the Load sequence; CreateHTML replaces it with a fresh builder
        /// and EndHTML sets it to null, so only that sequence should touch it.
        /// </summary>
        StringBuilder contentHtml = new StringBuilder();
        /// <summary>
        /// These empty starting lists are replaced by the constructor's arguments, so the form
        /// renders the caller's own list objects; each argument must be non-null because
        /// AddTableBasics reads Count on every list.
        /// </summary>
        List<ConnectionDetailsView> conView = new List<ConnectionDetailsView>();
        List<SourceDetailsView> sView = new List<SourceDetailsView>();
        List<DestinationDetailsView> dView = new List<DestinationDetailsView>();
        List<MappingDetailsView> mView = new List<MappingDetailsView>();
        List<PublishDetailsView> puView = new List<PublishDetailsView>();
        List<ExportDetailsView> eView = new List<ExportDetailsView>();
        List<ScheduleDetailsView> sdView = new List<ScheduleDetailsView>();

        /// <summary>
        /// Builds the controls first, then stores the seven section lists; nothing is rendered
        /// until the Load event fires.
        /// </summary>
        public TaskSettings(List<ConnectionDetailsView> connView, List<SourceDetailsView> srcView, List<DestinationDetailsView> destView, List<MappingDetailsView> mappingView, List<PublishDetailsView> pubView, List<ExportDetailsView> expView, List<ScheduleDetailsView> scheduleView)
        {
            InitializeComponent();
            this.conView = connView;
            this.sView = srcView;
            this.dView = destView;
            this.mView = mappingView;
            this.puView = pubView;
            this.eView = expView;
            this.sdView = scheduleView;
        }

        /// <summary>
        /// Order matters: CreateHTML creates the builder and writes the head, CreateBODY appends
        /// the body and all sections, and EndHTML closes the document. Because EndHTML leaves the
        /// builder null, any further pass has to start with CreateHTML.
        /// </summary>
        private void TaskSettings_Load(object sender, EventArgs e)
        {
            CreateHTML();
            CreateBODY();
            EndHTML();
        }

        private void EndHTML()
        {
            contentHtml.AppendLine("</HTML>");
            // Assigning DocumentText makes the browser load the page from this string.
            _contentBrowser.DocumentText = contentHtml.ToString();
            // The text now lives in the browser, so the builder is emptied and released; a later
            // CreateHTML allocates a new one.
            contentHtml.Remove(0, contentHtml.Length);
            contentHtml = null;
        }

        private void CreateBODY()
        {
            contentHtml.AppendLine("<BODY>");

            // Every section table is written inside the BODY.
            AddTableBasics();
        }

        /// <summary>
        /// Writes up to seven sections in a fixed order: connection, source, destination, mapping,
        /// publish, export, schedule. A section whose list is empty is skipped entirely, header
        /// included. Each section is wrapped in a P element, titled by AddHeader and filled with
        /// one AddRow per pair in list order; for example, a source list of two pairs yields a
        /// Source Details title followed by a two-row table.
        /// </summary>
        private void AddTableBasics()
        {
            if (conView.Count > 0)
            {
                closeP();
                AddHeader("Connection Details");
                StartTable(false);

                // Covers indices 0 through Count-1, the same range as rowCounter < Count.
                for (int rowCounter = 0; rowCounter <= conView.Count - 1; rowCounter++)
                {
                    // A null Value is swapped for an empty string because AddRow calls Replace on
                    // it, which would throw on null.
                    if (conView[rowCounter].Value != null)
                    {
                        AddRow(conView[rowCounter].Property, conView[rowCounter].Value);
                    }
                    else
                    {
                        AddRow(conView[rowCounter].Property, string.Empty);
                    }
                }

                CloseTable();
                EndP();
            }
            // Same pattern as the connection section, applied in turn to each of the remaining
            // lists.
            if (sView.Count > 0)
            {
                closeP();
                AddHeader("Source Details");
                StartTable(false);

                for (int rowCounter = 0; rowCounter <= sView.Count - 1; rowCounter++)
                {
                    if (sView[rowCounter].Value != null)
                    {
                        AddRow(sView[rowCounter].Property, sView[rowCounter].Value);
                    }
                    else
                    {
                        AddRow(sView[rowCounter].Property, string.Empty);
                    }
                }
                CloseTable();
                EndP();
            }

            if (dView.Count > 0)
            {
                closeP();
                AddHeader("Destination Details");
                StartTable(false);

                for (int rowCounter = 0; rowCounter <= dView.Count - 1; rowCounter++)
                {
                    if (dView[rowCounter].Value != null)
                    {
                        AddRow(dView[rowCounter].Property, dView[rowCounter].Value);
                    }
                    else
                    {
                        AddRow(dView[rowCounter].Property, string.Empty);
                    }
                }
                CloseTable();
                EndP();
            }
            if (mView.Count > 0)
            {
                closeP();
                AddHeader("Mapping Details");
                StartTable(false);

                for (int rowCounter = 0; rowCounter <= mView.Count - 1; rowCounter++)
                {
                    if (mView[rowCounter].Value != null)
                    {
                        AddRow(mView[rowCounter].Property, mView[rowCounter].Value);
                    }
                    else
                    {
                        AddRow(mView[rowCounter].Property, string.Empty);
                    }
                }
                CloseTable();
                EndP();
            }
            if (puView.Count > 0)
            {
                closeP();
                AddHeader("Publish Details");
                StartTable(false);

                for (int rowCounter = 0; rowCounter <= puView.Count - 1; rowCounter++)
                {
                    if (puView[rowCounter].Value != null)
                    {
                        AddRow(puView[rowCounter].Property, puView[rowCounter].Value);
                    }
                    else
                    {
                        AddRow(puView[rowCounter].Property, string.Empty);
                    }
                }
                CloseTable();
                EndP();
            }
            if (eView.Count > 0)
            {
                closeP();
                AddHeader("Export Details");
                StartTable(false);

                for (int rowCounter = 0; rowCounter <= eView.Count - 1; rowCounter++)
                {
                    if (eView[rowCounter].Value != null)
                    {
                        AddRow(eView[rowCounter].Property, eView[rowCounter].Value);
                    }
                    else
                    {
                        AddRow(eView[rowCounter].Property, string.Empty);
                    }
                }
                CloseTable();
                EndP();
            }
            if (sdView.Count > 0)
            {
                closeP();
                AddHeader("Schedule Details");
                StartTable(false);

                for (int rowCounter = 0; rowCounter <= sdView.Count - 1; rowCounter++)
                {
                    if (sdView[rowCounter].Value != null)
                    {
                        AddRow(sdView[rowCounter].Property, sdView[rowCounter].Value);
                    }
                    else
                    {
                        AddRow(sdView[rowCounter].Property, string.Empty);
                    }
                }
                CloseTable();
                EndP();
            }
        }
        /// <summary>
        /// Closes the data table opened by StartTable; AddHeader closes its own title table.
        /// </summary>
        void CloseTable()
        {
            contentHtml.AppendLine("\t</TABLE>");
        }

        /// <summary>
        /// Closes the paragraph that closeP opened at the start of the section.
        /// </summary>
        void EndP()
        {
            contentHtml.AppendLine("</P>");
        }

        /// <summary>
        /// Plain row: both flags are false, so the value is escaped and linked only by the
        /// batch-file name rule.
        /// </summary>
        void AddRow(string _Property, string _Value)
        {
            AddRow(_Property, _Value, false, false);
        }

        /// <summary>
        /// Writes one two-cell row, with the property in a left cell at 40% width followed by the
        /// value. Unless isInternal is true, &lt; and &gt; in the value become entities, so the
        /// value a&lt;b&gt; shows as literal text instead of markup. When isPath is true the value
        /// links to ViewMetadataExportPath; otherwise a property named exactly "Batch descriptor
        /// file" gets a viewbatchfile link.
        /// </summary>
        void AddRow(string _Property, string _Value, bool isPath, bool isInternal)
        {
            contentHtml.AppendLine("\t<TR>");
            contentHtml.AppendLine("\t<TD WIDTH=40%><P ALIGN=LEFT>" + _Property + "</P></TD>");

            if (isInternal)
            {
            }
            else
            {

                _Value = _Value.Replace("<", "&lt;");
                _Value = _Value.Replace(">", "&gt;");
            }

            if (isPath)
            {
                contentHtml.AppendLine("\t<TD><A HREF=ViewMetadataExportPath>" + _Value + "</A></TD>");
            }
            else
            {
                // An exact, case-sensitive match on the displayed property name decides whether
                // the value gets a link.
                if (_Property == "Batch descriptor file")
                {
                    contentHtml.AppendLine("\t<TD><A HREF=viewbatchfile>" + _Value + "</A></TD>");

                }
                else
                {
                    contentHtml.AppendLine("\t<TD>" + _Value + "</TD>");
                }
            }
            contentHtml.AppendLine("\t</TR>");
            // The blank line only spaces out the generated source.
            contentHtml.AppendLine("");
        }

        /// <summary>
        /// Opens a full-width table with an outer border but no inner rules, its border coloured
        /// like the system button face.
        /// </summary>
        void StartTable(bool _addWidth)
        {
            contentHtml.AppendLine("\t<TABLE WIDTH=100% BORDER=1 CELLPADDING=4 CELLSPACING=0 RULES=NONE BORDERCOLOR=BUTTONFACE>");
        }
        /// <summary>
        /// A section title is its own borderless one-cell table with a button-face background and
        /// bold text, written just before the data table.
        /// </summary>
        void AddHeader(string _header)
        {
            contentHtml.AppendLine("<TABLE BORDER=0 BORDERCOLOR=\"#000000\" CELLPADDING=4 CELLSPACING=0 >");
            contentHtml.AppendLine("<TR><TD style=background-color:buttonface;Color:buttontext;><P><B>" + _header + "</B></P></TD></TR>");
            contentHtml.AppendLine("</TABLE>");
        }

        /// <summary>
        /// Opens the P element that EndP later closes; every section is wrapped this way.
        /// </summary>
        void closeP()
        {
            contentHtml.AppendLine("<P>");
        }



        /// <summary>
        /// Starts a fresh builder, discarding any earlier content, and writes the head with a style
        /// sheet: Tahoma 10pt text, collapsed table borders, top-aligned rows and system-coloured
        /// header cells. The Error, Info and Done classes are defined here for any markup that uses
        /// them.
        /// </summary>
        void CreateHTML()
        {
            contentHtml = new StringBuilder();
            contentHtml.AppendLine("<HTML>");
            contentHtml.AppendLine("<HEAD>");
            contentHtml.AppendLine("<STYLE>");
            contentHtml.AppendLine("BODY   {FONT-FAMILY:Tahoma;FONT-SIZE:10PT}");
            contentHtml.AppendLine("TABLE  {Border-Collapse:Collapse;Border:1Px Raised;}");
            contentHtml.AppendLine("TR     {Vertical-Align:Top}");
            contentHtml.AppendLine("TD     {FONT-FAMILY:Tahoma;FONT-SIZE:10PT}");
            contentHtml.AppendLine("TH     {Font-Size:10pt;background-color:buttonface;Color:buttontext;Border:1Px Solid #a9a9a9;Text-Align:Left}");
            contentHtml.AppendLine("HR     {Height:1Px;Color:Black}");
            contentHtml.AppendLine(".Error {Color:Red}");
            contentHtml.AppendLine(".Info  {Color:Blue}");
            contentHtml.AppendLine(".Done  {Color:Black}");
            contentHtml.AppendLine("</STYLE>");
            contentHtml.AppendLine("</HEAD>");
        }

        /// <summary>
        /// Closes the form; if it was opened with ShowDialog, that call then returns.
        /// </summary>
        private void btnClose_Click(Object sender, EventArgs e)
        {
            this.Close();
        }
    }
}
