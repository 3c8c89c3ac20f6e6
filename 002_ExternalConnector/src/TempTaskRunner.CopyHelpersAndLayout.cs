using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using System.Xml.Linq;
using ExternalConnector.TaxonomyWebClient;
using Ews = Microsoft.Exchange.WebServices.Data;
using SP = Microsoft.SharePoint.Client;

namespace ExternalConnector
{
    public partial class TempTaskRunner : Form
    {
        private Ews.LogicalOperator GetLogicalOperator(string operatorName)
        {
            if (operatorName.ToLower() == "and")
                return Ews.LogicalOperator.And;
            else
                return Ews.LogicalOperator.Or;
        }

        private static byte[] HexToBytes(string hex)
        {
            byte[] bytes = new byte[hex.Length / 2];
            for (int i = 0; i < hex.Length; i += 2)
            {
                bytes[i / 2] = Convert.ToByte(hex.Substring(i, 2), 16);
            }
            return bytes;
        }

        private string CreateFolderUrl(SP.ClientContext context, SP.List list, string relativePath, string rootFolderName)
        {
            string folderUrl = string.Empty;
            string targetFolder = string.Empty;
            try
            {
                context.Load(list.RootFolder, oUrl => oUrl.ServerRelativeUrl, oFolders => oFolders.Folders);
                context.ExecuteQuery();
                if (!list.EnableFolderCreation)
                {
                    list.EnableFolderCreation = true;
                    list.Update();
                }

                if (chz.TargetFolderPath == "root" || chz.TargetFolderPath == string.Empty)
                {
                    try
                    {
                        SP.ListItemCreationInformation rootInfo = new SP.ListItemCreationInformation();
                        rootInfo.UnderlyingObjectType = SP.FileSystemObjectType.Folder;
                        rootInfo.LeafName = rootFolderName;
                        SP.ListItem rootItem = list.AddItem(rootInfo);
                        rootItem["Title"] = rootFolderName;
                        rootItem.Update();
                        context.Load(rootItem);
                        context.ExecuteQuery();
                    }
                    catch (Exception ex)
                    {
                        __na20a411797ef57c2117596ae.__n0f2a9dcd9667be9004505617.eWkNW().ErrorLogPath = string.Concat(logFolder, "\\ErrorLog");
                        __na20a411797ef57c2117596ae.__n0f2a9dcd9667be9004505617.eWkNW().WriteToLog("temptaskrunner", "folderCreationUrl_rootfolder", ex.Message);
                    }
                    targetFolder = string.Format("{0}/{1}", list.RootFolder.ServerRelativeUrl, rootFolderName);
                }
                else
                {
                    targetFolder = chz.TargetFolderPath;
                }

                SP.ListItemCreationInformation folderInfo = new SP.ListItemCreationInformation();
                folderInfo.UnderlyingObjectType = SP.FileSystemObjectType.Folder;
                if (chz.TargetFolderPath == "root" || chz.TargetFolderPath == string.Empty)
                {
                    folderUrl = string.Format("{0}/{1}{2}", list.RootFolder.ServerRelativeUrl, rootFolderName, relativePath.Replace("\\", "/"));
                }
                else
                {
                    folderUrl = string.Format("{0}{1}", targetFolder, relativePath.Replace("\\", "/"));
                }

                string[] pathParts = relativePath.Split(new string[] { "\\" }, StringSplitOptions.RemoveEmptyEntries);
                folderInfo.FolderUrl = targetFolder;
                string parentUrl = targetFolder;
                if (pathParts.Length > 1)
                {
                    for (int index = 0; index < pathParts.Length - 1; index++)
                    {
                        try
                        {
                            SP.ListItemCreationInformation subFolderInfo = new SP.ListItemCreationInformation();
                            subFolderInfo.UnderlyingObjectType = SP.FileSystemObjectType.Folder;
                            if (index != 0)
                            {
                                parentUrl = string.Format("{0}/{1}", parentUrl, pathParts[index - 1]);
                            }
                            subFolderInfo.FolderUrl = parentUrl;
                            subFolderInfo.LeafName = pathParts[index];
                            SP.ListItem subFolderItem = list.AddItem(subFolderInfo);
                            subFolderItem["Title"] = pathParts[index];
                            subFolderItem.Update();
                            context.Load(subFolderItem);
                            context.ExecuteQuery();
                        }
                        catch (Exception ex)
                        {
                            __na20a411797ef57c2117596ae.__n0f2a9dcd9667be9004505617.eWkNW().ErrorLogPath = string.Concat(logFolder, "\\ErrorLog");
                            __na20a411797ef57c2117596ae.__n0f2a9dcd9667be9004505617.eWkNW().WriteToLog("temptaskrunner", "folderCreationUrl_recursivefoldercreation", ex.Message);
                        }
                    }
                    int lastSlash = folderUrl.LastIndexOf('/');
                    string parentFolderUrl = folderUrl.Substring(0, lastSlash);
                    folderInfo.FolderUrl = parentFolderUrl;
                }

                folderInfo.LeafName = pathParts[pathParts.Length - 1];
                SP.ListItem folderItem = list.AddItem(folderInfo);
                folderItem["Title"] = pathParts[pathParts.Length - 1];
                folderItem.Update();
                context.Load(folderItem);
                context.ExecuteQuery();
            }
            catch (Exception ex)
            {
                __na20a411797ef57c2117596ae.__n0f2a9dcd9667be9004505617.eWkNW().ErrorLogPath = string.Concat(logFolder, "\\ErrorLog");
                __na20a411797ef57c2117596ae.__n0f2a9dcd9667be9004505617.eWkNW().WriteToLog("temptaskrunner", "folderCreationUrl", ex.Message);
            }
            return folderUrl;
        }

        private void btnDetails_Click(object sender, EventArgs e)
        {
            if (RCVZFZ.Visible)
            {
                RCVZFZ.Visible = false;
                cis.Height = 96;
                this.Height = 255;
                cje.Text = "&Details >>";
            }
            else
            {
                RCVZFZ.Visible = true;
                cis.Height = 203;
                this.Height = 359;
                cje.Text = "<< &Details";
            }
        }

        public string GetDateRange(string condition, string value)
        {
            string range = string.Empty;
            try
            {
                DateTime day;
                DateTime firstDay;
                DateTime lastDay;
                switch (condition.ToLower())
                {
                    case "yesterday":
                        range = DateTime.Now.AddDays(-1d).ToShortDateString();
                        break;
                    case "today":
                        range = DateTime.Now.ToShortDateString();
                        break;
                    case "in the last 7 days":
                        range = string.Format("{0} to {1}", DateTime.Now.AddDays(-7d).ToShortDateString(), DateTime.Now.ToShortDateString());
                        break;
                    case "last week":
                        day = DateTime.Today;
                        while (day.DayOfWeek != DayOfWeek.Sunday)
                        {
                            day = day.AddDays(-1d);
                        }
                        firstDay = day.AddDays(-7d);
                        lastDay = day.AddDays(-1d);
                        range = string.Format("{0} to {1}", firstDay.ToShortDateString(), lastDay.ToShortDateString());
                        break;
                    case "this week":
                        day = DateTime.Today;
                        while (day.DayOfWeek != DayOfWeek.Sunday)
                        {
                            day = day.AddDays(-1d);
                        }
                        lastDay = day.AddDays(6d);
                        range = string.Format("{0} to {1}", day.ToShortDateString(), lastDay.ToShortDateString());
                        break;
                    case "last month":
                        DateTime today = DateTime.Today;
                        DateTime monthStart = new DateTime(today.Year, today.Month, 1);
                        firstDay = monthStart.AddMonths(-1);
                        lastDay = monthStart.AddDays(-1d);
                        range = string.Format("{0} to {1}", firstDay.ToShortDateString(), lastDay.ToShortDateString());
                        break;
                    case "this month":
                        firstDay = new DateTime(DateTime.Now.Year, DateTime.Now.Month, 1);
                        lastDay = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.DaysInMonth(DateTime.Now.Year, DateTime.Now.Month));
                        range = string.Format("{0} to {1}", firstDay.ToShortDateString(), lastDay.ToShortDateString());
                        break;
                    default:
                        range = value;
                        break;
                }
            }
            catch (Exception ex)
            {
                __na20a411797ef57c2117596ae.__n0f2a9dcd9667be9004505617.eWkNW().ErrorLogPath = string.Concat(logFolder, "\\ErrorLog");
                __na20a411797ef57c2117596ae.__n0f2a9dcd9667be9004505617.eWkNW().WriteToLog("temptaskrunner", "GetDateRange", ex.Message);
            }
            return range;
        }

        private bool CanImpersonate(Ews.ExchangeService service, string smtpAddress)
        {
            try
            {
                service.ImpersonatedUserId = new Ews.ImpersonatedUserId(Ews.ConnectingIdType.SmtpAddress, smtpAddress);
                Ews.Folder folder = Ews.Folder.Bind(service, Ews.WellKnownFolderName.JunkEmail);
                return true;
            }
            catch
            {
                return false;
            }
        }

        private string GetTermSets(Taxonomywebservice taxonomyService, string sspId, string termSetId)
        {
            string serverTermSetTimeStamp = string.Empty;
            string termSets = string.Empty;
            try
            {
                Taxonomywebservice service = taxonomyService;
                string sspIds = WrapItem(sspId.ToString());
                string termSetIds = WrapItem(termSetId.ToString());
                int lcid = CultureInfo.CurrentUICulture.LCID;
                DateTime now = DateTime.Now;
                now = now.ToUniversalTime();
                termSets = service.GetTermSets(sspIds, termSetIds, lcid, WrapItem(now.Ticks.ToString()), WrapItem("0"), out serverTermSetTimeStamp);
            }
            catch (Exception ex)
            {
                __na20a411797ef57c2117596ae.__n0f2a9dcd9667be9004505617.eWkNW().ErrorLogPath = string.Concat(logFolder, "\\ErrorLog");
                __na20a411797ef57c2117596ae.__n0f2a9dcd9667be9004505617.eWkNW().WriteToLog("temptaskrunner", "GetTerms", ex.Message);
            }
            return termSets;
        }

        private string WrapItem(string value)
        {
            return string.Format("<is><i>{0}</i></is>", value);
        }

        public string FindTermGuid(XElement termSetElement, string term)
        {
            string guid = string.Empty;
            ew matcher = new ew();
            matcher.term = term;
            try
            {
                IEnumerable<XElement> terms = termSetElement.Descendants("T");
                IEnumerable<XAttribute> ids = terms.Where(matcher.dgh).Select(t => t.Attribute("a9"));
                if (ids != null && ids.Count() > 0)
                {
                    guid = ids.First().Value.ToString();
                }
            }
            catch (Exception ex)
            {
                __na20a411797ef57c2117596ae.__n0f2a9dcd9667be9004505617.eWkNW().ErrorLogPath = string.Concat(logFolder, "\\ErrorLog");
                __na20a411797ef57c2117596ae.__n0f2a9dcd9667be9004505617.eWkNW().WriteToLog("temptaskrunner", "FindTermGuid", ex.Message);
            }
            return guid;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && yvjqFZ != null)
            {
                yvjqFZ.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.yvjqFZ = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TempTaskRunner));
            this.cik = new System.Windows.Forms.Timer(this.yvjqFZ);
            this.cil = new System.Windows.Forms.ProgressBar();
            this.cim = new System.Windows.Forms.Label();
            this.cin = new System.Windows.Forms.Label();
            this.rNEoT = new System.Windows.Forms.Label();
            this.cio = new System.Windows.Forms.Label();
            this.hGgd3 = new System.Windows.Forms.Label();
            this.cip = new System.Windows.Forms.Label();
            this.ciq = new System.Windows.Forms.Label();
            this.haAhY = new System.Windows.Forms.Button();
            this.cir = new System.Windows.Forms.Label();
            this.cis = new System.Windows.Forms.Panel();
            this.pn5LMZ = new System.Windows.Forms.Label();
            this.cje = new System.Windows.Forms.Button();
            this.RCVZFZ = new System.Windows.Forms.Panel();
            this.cjd = new System.Windows.Forms.Panel();
            this.hVqGk = new System.Windows.Forms.Label();
            this.cjb = new System.Windows.Forms.Label();
            this.cjc = new System.Windows.Forms.Label();
            this.H4ILlZ = new System.Windows.Forms.Label();
            this.H5dqoZ = new System.Windows.Forms.Label();
            this.cja = new System.Windows.Forms.Label();
            this.cit = new System.Windows.Forms.Label();
            this.ciu = new System.ComponentModel.BackgroundWorker();
            this.civ = new System.Windows.Forms.Panel();
            this.ciw = new System.Windows.Forms.Label();
            this.cix = new System.Windows.Forms.Panel();
            this.ciz = new System.Windows.Forms.TextBox();
            this.ciy = new System.Windows.Forms.Label();
            this.cis.SuspendLayout();
            this.RCVZFZ.SuspendLayout();
            this.civ.SuspendLayout();
            this.cix.SuspendLayout();
            this.SuspendLayout();
            // 
            // cik
            // 
            this.cik.Tick += new System.EventHandler(this.ElapsedTimer_Tick);
            // 
            // progressBar1
            // 
            this.cil.Location = new System.Drawing.Point(14, 28);
            this.cil.Name = "progressBar1";
            this.cil.Size = new System.Drawing.Size(643, 23);
            this.cil.TabIndex = 1;
            // 
            // lblOverallProgress
            // 
            this.cim.AutoSize = true;
            this.cim.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cim.Location = new System.Drawing.Point(12, 9);
            this.cim.Name = "lblOverallProgress";
            this.cim.Size = new System.Drawing.Size(85, 13);
            this.cim.TabIndex = 0;
            this.cim.Text = "Copying Data:";
            // 
            // lblStatus
            // 
            this.cin.AutoSize = true;
            this.cin.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cin.Location = new System.Drawing.Point(93, 58);
            this.cin.Name = "lblStatus";
            this.cin.Size = new System.Drawing.Size(70, 13);
            this.cin.TabIndex = 9;
            this.cin.Text = "Processing...";
            // 
            // lblAction
            // 
            this.rNEoT.AutoSize = true;
            this.rNEoT.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rNEoT.Location = new System.Drawing.Point(12, 58);
            this.rNEoT.Name = "lblAction";
            this.rNEoT.Size = new System.Drawing.Size(46, 13);
            this.rNEoT.TabIndex = 2;
            this.rNEoT.Text = "Action:";
            // 
            // lblDestProvider
            // 
            this.cio.AutoSize = true;
            this.cio.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cio.Location = new System.Drawing.Point(93, 33);
            this.cio.Name = "lblDestProvider";
            this.cio.Size = new System.Drawing.Size(104, 13);
            this.cio.TabIndex = 8;
            this.cio.Text = "Destination Provider";
            // 
            // lblTaskDestination
            // 
            this.hGgd3.AutoSize = true;
            this.hGgd3.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.hGgd3.Location = new System.Drawing.Point(11, 33);
            this.hGgd3.Name = "lblTaskDestination";
            this.hGgd3.Size = new System.Drawing.Size(75, 13);
            this.hGgd3.TabIndex = 7;
            this.hGgd3.Text = "Destination:";
            // 
            // lblSrcProvider
            // 
            this.cip.AutoEllipsis = true;
            this.cip.AutoSize = true;
            this.cip.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cip.Location = new System.Drawing.Point(92, 9);
            this.cip.Name = "lblSrcProvider";
            this.cip.Size = new System.Drawing.Size(83, 13);
            this.cip.TabIndex = 6;
            this.cip.Text = "Source Provider";
            // 
            // TimeLabel
            // 
            this.ciq.AutoSize = true;
            this.ciq.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ciq.Location = new System.Drawing.Point(103, 62);
            this.ciq.Name = "TimeLabel";
            this.ciq.Size = new System.Drawing.Size(67, 13);
            this.ciq.TabIndex = 21;
            this.ciq.Text = "00.00:00:00";
            // 
            // btnEndTask
            // 
            this.haAhY.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.haAhY.Location = new System.Drawing.Point(582, 57);
            this.haAhY.Name = "btnEndTask";
            this.haAhY.Size = new System.Drawing.Size(75, 23);
            this.haAhY.TabIndex = 2;
            this.haAhY.Text = "&Stop";
            this.haAhY.UseVisualStyleBackColor = true;
            this.haAhY.Click += new System.EventHandler(this.BtnEndTask_Click);
            // 
            // lblTaskSrc
            // 
            this.cir.AutoSize = true;
            this.cir.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cir.Location = new System.Drawing.Point(11, 9);
            this.cir.Name = "lblTaskSrc";
            this.cir.Size = new System.Drawing.Size(49, 13);
            this.cir.TabIndex = 5;
            this.cir.Text = "Source:";
            // 
            // panel3
            // 
            this.cis.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.cis.Controls.Add(this.pn5LMZ);
            this.cis.Controls.Add(this.cje);
            this.cis.Controls.Add(this.RCVZFZ);
            this.cis.Controls.Add(this.cit);
            this.cis.Controls.Add(this.ciq);
            this.cis.Controls.Add(this.haAhY);
            this.cis.Controls.Add(this.cil);
            this.cis.Controls.Add(this.cim);
            this.cis.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.cis.Location = new System.Drawing.Point(0, 108);
            this.cis.Name = "panel3";
            this.cis.Size = new System.Drawing.Size(669, 187);
            this.cis.TabIndex = 4;
            // 
            // lblCOpyCurrentProgress
            // 
            this.pn5LMZ.AutoSize = true;
            this.pn5LMZ.Location = new System.Drawing.Point(103, 9);
            this.pn5LMZ.Name = "lblCOpyCurrentProgress";
            this.pn5LMZ.Size = new System.Drawing.Size(0, 13);
            this.pn5LMZ.TabIndex = 25;
            // 
            // btnDetails
            // 
            this.cje.Location = new System.Drawing.Point(501, 57);
            this.cje.Name = "btnDetails";
            this.cje.Size = new System.Drawing.Size(75, 23);
            this.cje.TabIndex = 24;
            this.cje.Text = "&Details >>";
            this.cje.UseVisualStyleBackColor = true;
            this.cje.Visible = false;
            this.cje.Click += new System.EventHandler(this.btnDetails_Click);
            // 
            // pnlDetails
            // 
            this.RCVZFZ.Controls.Add(this.cjd);
            this.RCVZFZ.Controls.Add(this.hVqGk);
            this.RCVZFZ.Controls.Add(this.cjb);
            this.RCVZFZ.Controls.Add(this.cjc);
            this.RCVZFZ.Controls.Add(this.H4ILlZ);
            this.RCVZFZ.Controls.Add(this.H5dqoZ);
            this.RCVZFZ.Controls.Add(this.cja);
            this.RCVZFZ.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.RCVZFZ.Location = new System.Drawing.Point(0, 85);
            this.RCVZFZ.Name = "pnlDetails";
            this.RCVZFZ.Size = new System.Drawing.Size(667, 100);
            this.RCVZFZ.TabIndex = 23;
            this.RCVZFZ.Visible = false;
            // 
            // panel4
            // 
            this.cjd.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.cjd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.cjd.Dock = System.Windows.Forms.DockStyle.Top;
            this.cjd.Location = new System.Drawing.Point(0, 0);
            this.cjd.Name = "panel4";
            this.cjd.Size = new System.Drawing.Size(667, 1);
            this.cjd.TabIndex = 7;
            // 
            // lblCurrentFolder
            // 
            this.hVqGk.AutoSize = true;
            this.hVqGk.Location = new System.Drawing.Point(325, 66);
            this.hVqGk.Name = "lblCurrentFolder";
            this.hVqGk.Size = new System.Drawing.Size(56, 13);
            this.hVqGk.TabIndex = 6;
            this.hVqGk.Text = "Loading...";
            // 
            // lblProcessedValue
            // 
            this.cjb.AutoSize = true;
            this.cjb.Location = new System.Drawing.Point(325, 44);
            this.cjb.Name = "lblProcessedValue";
            this.cjb.Size = new System.Drawing.Size(13, 13);
            this.cjb.TabIndex = 5;
            this.cjb.Text = "0";
            // 
            // lblToProcessValue
            // 
            this.cjc.AutoSize = true;
            this.cjc.Location = new System.Drawing.Point(325, 21);
            this.cjc.Name = "lblToProcessValue";
            this.cjc.Size = new System.Drawing.Size(13, 13);
            this.cjc.TabIndex = 4;
            this.cjc.Text = "0";
            // 
            // label2
            // 
            this.H4ILlZ.AutoSize = true;
            this.H4ILlZ.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.H4ILlZ.Location = new System.Drawing.Point(15, 66);
            this.H4ILlZ.Name = "label2";
            this.H4ILlZ.Size = new System.Drawing.Size(198, 13);
            this.H4ILlZ.TabIndex = 3;
            this.H4ILlZ.Text = "Current folder / folder types in process:";
            // 
            // label1
            // 
            this.H5dqoZ.AutoSize = true;
            this.H5dqoZ.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.H5dqoZ.Location = new System.Drawing.Point(15, 44);
            this.H5dqoZ.Name = "label1";
            this.H5dqoZ.Size = new System.Drawing.Size(292, 13);
            this.H5dqoZ.TabIndex = 2;
            this.H5dqoZ.Text = "Number of folders in current folder / folder type processed:";
            // 
            // lblTotalFolders
            // 
            this.cja.AutoSize = true;
            this.cja.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cja.Location = new System.Drawing.Point(15, 21);
            this.cja.Name = "lblTotalFolders";
            this.cja.Size = new System.Drawing.Size(293, 13);
            this.cja.TabIndex = 1;
            this.cja.Text = "Number of folders in current folder / folder type to process:";
            // 
            // ElapsedTimeLabel
            // 
            this.cit.AutoSize = true;
            this.cit.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cit.Location = new System.Drawing.Point(15, 62);
            this.cit.Name = "ElapsedTimeLabel";
            this.cit.Size = new System.Drawing.Size(84, 13);
            this.cit.TabIndex = 22;
            this.cit.Text = "Elapsed Time:";
            // 
            // ciu
            // 
            this.ciu.WorkerReportsProgress = true;
            this.ciu.WorkerSupportsCancellation = true;
            this.ciu.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bgWorker_DoWork);
            this.ciu.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.BgWorker_ProgressChanged);
            this.ciu.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.BgWorker_RunWorkerCompleted);
            // 
            // panel2
            // 
            this.civ.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.civ.Controls.Add(this.cin);
            this.civ.Controls.Add(this.rNEoT);
            this.civ.Controls.Add(this.cio);
            this.civ.Controls.Add(this.hGgd3);
            this.civ.Controls.Add(this.cip);
            this.civ.Controls.Add(this.cir);
            this.civ.Dock = System.Windows.Forms.DockStyle.Fill;
            this.civ.Location = new System.Drawing.Point(0, 28);
            this.civ.Name = "panel2";
            this.civ.Size = new System.Drawing.Size(669, 267);
            this.civ.TabIndex = 2;
            // 
            // lblDateTime
            // 
            this.ciw.AutoSize = true;
            this.ciw.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ciw.Location = new System.Drawing.Point(11, 9);
            this.ciw.Name = "lblDateTime";
            this.ciw.Size = new System.Drawing.Size(89, 13);
            this.ciw.TabIndex = 1;
            this.ciw.Text = "Date and Time";
            // 
            // panel1
            // 
            this.cix.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.cix.Controls.Add(this.ciz);
            this.cix.Controls.Add(this.ciy);
            this.cix.Controls.Add(this.ciw);
            this.cix.Dock = System.Windows.Forms.DockStyle.Top;
            this.cix.Location = new System.Drawing.Point(0, 0);
            this.cix.Name = "panel1";
            this.cix.Size = new System.Drawing.Size(669, 28);
            this.cix.TabIndex = 3;
            // 
            // txtTaskValue
            // 
            this.ciz.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.ciz.Cursor = System.Windows.Forms.Cursors.Default;
            this.ciz.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ciz.Location = new System.Drawing.Point(556, 7);
            this.ciz.Name = "txtTaskValue";
            this.ciz.ReadOnly = true;
            this.ciz.Size = new System.Drawing.Size(100, 14);
            this.ciz.TabIndex = 5;
            // 
            // lblTaskName
            // 
            this.ciy.AutoSize = true;
            this.ciy.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ciy.Location = new System.Drawing.Point(442, 7);
            this.ciy.Name = "lblTaskName";
            this.ciy.Size = new System.Drawing.Size(108, 13);
            this.ciy.TabIndex = 4;
            this.ciy.Text = "Connection Name:";
            // 
            // TempTaskRunner
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(669, 295);
            this.Controls.Add(this.cis);
            this.Controls.Add(this.civ);
            this.Controls.Add(this.cix);
            this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.Name = "TempTaskRunner";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "External Data Connector - Copy Operation";
            this.cis.ResumeLayout(false);
            this.cis.PerformLayout();
            this.RCVZFZ.ResumeLayout(false);
            this.RCVZFZ.PerformLayout();
            this.civ.ResumeLayout(false);
            this.civ.PerformLayout();
            this.cix.ResumeLayout(false);
            this.cix.PerformLayout();
            this.ResumeLayout(false);
        }

        private void SetProgressBarBlocks()
        {
            cil.Style = ProgressBarStyle.Blocks;
        }

        private void SourceContext_ExecutingWebRequest(object srcsender, SP.WebRequestEventArgs eSrc)
        {
            eSrc.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
            eSrc.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
            foreach (Cookie cookie in srcCollection)
            {
                eSrc.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
            }
        }

        private static void SourceContext_AcceptFormsAuth(object objsender, SP.WebRequestEventArgs obje)
        {
            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
        }

        private void Context_ExecutingWebRequest(object senderWebRequest, SP.WebRequestEventArgs eWebRequest)
        {
            eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
            eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
            foreach (Cookie cookie in coll)
            {
                eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
            }
        }

        private static void Context_AcceptFormsAuth(object objsender, SP.WebRequestEventArgs obje)
        {
            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
        }
    }
}
