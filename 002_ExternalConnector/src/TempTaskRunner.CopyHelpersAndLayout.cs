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

                if (GetInputXmlDetails.TargetFolderPath == "root" || GetInputXmlDetails.TargetFolderPath == string.Empty)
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
                        Pelvera.Common.Logger.LogManager.GetInstance().ErrorLogPath = string.Concat(logFolder, "\\ErrorLog");
                        Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("temptaskrunner", "folderCreationUrl_rootfolder", ex.Message);
                    }
                    targetFolder = string.Format("{0}/{1}", list.RootFolder.ServerRelativeUrl, rootFolderName);
                }
                else
                {
                    targetFolder = GetInputXmlDetails.TargetFolderPath;
                }

                SP.ListItemCreationInformation folderInfo = new SP.ListItemCreationInformation();
                folderInfo.UnderlyingObjectType = SP.FileSystemObjectType.Folder;
                if (GetInputXmlDetails.TargetFolderPath == "root" || GetInputXmlDetails.TargetFolderPath == string.Empty)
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
                            Pelvera.Common.Logger.LogManager.GetInstance().ErrorLogPath = string.Concat(logFolder, "\\ErrorLog");
                            Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("temptaskrunner", "folderCreationUrl_recursivefoldercreation", ex.Message);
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
                Pelvera.Common.Logger.LogManager.GetInstance().ErrorLogPath = string.Concat(logFolder, "\\ErrorLog");
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("temptaskrunner", "folderCreationUrl", ex.Message);
            }
            return folderUrl;
        }

        private void btnDetails_Click(object sender, EventArgs e)
        {
            if (pnlDetails.Visible)
            {
                pnlDetails.Visible = false;
                pnlProgress.Height = 96;
                this.Height = 255;
                btnDetails.Text = "&Details >>";
            }
            else
            {
                pnlDetails.Visible = true;
                pnlProgress.Height = 203;
                this.Height = 359;
                btnDetails.Text = "<< &Details";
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
                Pelvera.Common.Logger.LogManager.GetInstance().ErrorLogPath = string.Concat(logFolder, "\\ErrorLog");
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("temptaskrunner", "GetDateRange", ex.Message);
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
                Pelvera.Common.Logger.LogManager.GetInstance().ErrorLogPath = string.Concat(logFolder, "\\ErrorLog");
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("temptaskrunner", "GetTerms", ex.Message);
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
            TermNameMatcher matcher = new TermNameMatcher();
            matcher.term = term;
            try
            {
                IEnumerable<XElement> terms = termSetElement.Descendants("T");
                IEnumerable<XAttribute> ids = terms.Where(matcher.HasTermName).Select(t => t.Attribute("a9"));
                if (ids != null && ids.Count() > 0)
                {
                    guid = ids.First().Value.ToString();
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().ErrorLogPath = string.Concat(logFolder, "\\ErrorLog");
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("temptaskrunner", "FindTermGuid", ex.Message);
            }
            return guid;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && designerComponents != null)
            {
                designerComponents.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.designerComponents = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TempTaskRunner));
            this.timer1 = new System.Windows.Forms.Timer(this.designerComponents);
            this.progressBar1 = new System.Windows.Forms.ProgressBar();
            this.lblOverallProgress = new System.Windows.Forms.Label();
            this.lblStatus = new System.Windows.Forms.Label();
            this.lblAction = new System.Windows.Forms.Label();
            this.lblDestProvider = new System.Windows.Forms.Label();
            this.lblTaskDestination = new System.Windows.Forms.Label();
            this.lblSrcProvider = new System.Windows.Forms.Label();
            this.TimeLabel = new System.Windows.Forms.Label();
            this.btnEndTask = new System.Windows.Forms.Button();
            this.lblTaskSrc = new System.Windows.Forms.Label();
            this.pnlProgress = new System.Windows.Forms.Panel();
            this.lblCurMb = new System.Windows.Forms.Label();
            this.btnDetails = new System.Windows.Forms.Button();
            this.pnlDetails = new System.Windows.Forms.Panel();
            this.pnlDetailsSeparator = new System.Windows.Forms.Panel();
            this.lblCurFolder = new System.Windows.Forms.Label();
            this.lblProcessedValue = new System.Windows.Forms.Label();
            this.lblToProcessValue = new System.Windows.Forms.Label();
            this.lblCurFolderCaption = new System.Windows.Forms.Label();
            this.lblFoldersProcessedCaption = new System.Windows.Forms.Label();
            this.lblTotalFolders = new System.Windows.Forms.Label();
            this.ElapsedTimeLabel = new System.Windows.Forms.Label();
            this.bgWorker = new System.ComponentModel.BackgroundWorker();
            this.pnlTaskInfo = new System.Windows.Forms.Panel();
            this.lblDateTime = new System.Windows.Forms.Label();
            this.pnlHeader = new System.Windows.Forms.Panel();
            this.txtTaskValue = new System.Windows.Forms.TextBox();
            this.lblTaskName = new System.Windows.Forms.Label();
            this.pnlProgress.SuspendLayout();
            this.pnlDetails.SuspendLayout();
            this.pnlTaskInfo.SuspendLayout();
            this.pnlHeader.SuspendLayout();
            this.SuspendLayout();
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.ElapsedTimer_Tick);
            // 
            // progressBar1
            // 
            this.progressBar1.Location = new System.Drawing.Point(14, 28);
            this.progressBar1.Name = "progressBar1";
            this.progressBar1.Size = new System.Drawing.Size(643, 23);
            this.progressBar1.TabIndex = 1;
            // 
            // lblOverallProgress
            // 
            this.lblOverallProgress.AutoSize = true;
            this.lblOverallProgress.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblOverallProgress.Location = new System.Drawing.Point(12, 9);
            this.lblOverallProgress.Name = "lblOverallProgress";
            this.lblOverallProgress.Size = new System.Drawing.Size(85, 13);
            this.lblOverallProgress.TabIndex = 0;
            this.lblOverallProgress.Text = "Copying Data:";
            // 
            // lblStatus
            // 
            this.lblStatus.AutoSize = true;
            this.lblStatus.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblStatus.Location = new System.Drawing.Point(93, 58);
            this.lblStatus.Name = "lblStatus";
            this.lblStatus.Size = new System.Drawing.Size(70, 13);
            this.lblStatus.TabIndex = 9;
            this.lblStatus.Text = "Processing...";
            // 
            // lblAction
            // 
            this.lblAction.AutoSize = true;
            this.lblAction.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblAction.Location = new System.Drawing.Point(12, 58);
            this.lblAction.Name = "lblAction";
            this.lblAction.Size = new System.Drawing.Size(46, 13);
            this.lblAction.TabIndex = 2;
            this.lblAction.Text = "Action:";
            // 
            // lblDestProvider
            // 
            this.lblDestProvider.AutoSize = true;
            this.lblDestProvider.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblDestProvider.Location = new System.Drawing.Point(93, 33);
            this.lblDestProvider.Name = "lblDestProvider";
            this.lblDestProvider.Size = new System.Drawing.Size(104, 13);
            this.lblDestProvider.TabIndex = 8;
            this.lblDestProvider.Text = "Destination Provider";
            // 
            // lblTaskDestination
            // 
            this.lblTaskDestination.AutoSize = true;
            this.lblTaskDestination.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTaskDestination.Location = new System.Drawing.Point(11, 33);
            this.lblTaskDestination.Name = "lblTaskDestination";
            this.lblTaskDestination.Size = new System.Drawing.Size(75, 13);
            this.lblTaskDestination.TabIndex = 7;
            this.lblTaskDestination.Text = "Destination:";
            // 
            // lblSrcProvider
            // 
            this.lblSrcProvider.AutoEllipsis = true;
            this.lblSrcProvider.AutoSize = true;
            this.lblSrcProvider.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSrcProvider.Location = new System.Drawing.Point(92, 9);
            this.lblSrcProvider.Name = "lblSrcProvider";
            this.lblSrcProvider.Size = new System.Drawing.Size(83, 13);
            this.lblSrcProvider.TabIndex = 6;
            this.lblSrcProvider.Text = "Source Provider";
            // 
            // TimeLabel
            // 
            this.TimeLabel.AutoSize = true;
            this.TimeLabel.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.TimeLabel.Location = new System.Drawing.Point(103, 62);
            this.TimeLabel.Name = "TimeLabel";
            this.TimeLabel.Size = new System.Drawing.Size(67, 13);
            this.TimeLabel.TabIndex = 21;
            this.TimeLabel.Text = "00.00:00:00";
            // 
            // btnEndTask
            // 
            this.btnEndTask.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnEndTask.Location = new System.Drawing.Point(582, 57);
            this.btnEndTask.Name = "btnEndTask";
            this.btnEndTask.Size = new System.Drawing.Size(75, 23);
            this.btnEndTask.TabIndex = 2;
            this.btnEndTask.Text = "&Stop";
            this.btnEndTask.UseVisualStyleBackColor = true;
            this.btnEndTask.Click += new System.EventHandler(this.BtnEndTask_Click);
            // 
            // lblTaskSrc
            // 
            this.lblTaskSrc.AutoSize = true;
            this.lblTaskSrc.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTaskSrc.Location = new System.Drawing.Point(11, 9);
            this.lblTaskSrc.Name = "lblTaskSrc";
            this.lblTaskSrc.Size = new System.Drawing.Size(49, 13);
            this.lblTaskSrc.TabIndex = 5;
            this.lblTaskSrc.Text = "Source:";
            // 
            // panel3
            // 
            this.pnlProgress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlProgress.Controls.Add(this.lblCurMb);
            this.pnlProgress.Controls.Add(this.btnDetails);
            this.pnlProgress.Controls.Add(this.pnlDetails);
            this.pnlProgress.Controls.Add(this.ElapsedTimeLabel);
            this.pnlProgress.Controls.Add(this.TimeLabel);
            this.pnlProgress.Controls.Add(this.btnEndTask);
            this.pnlProgress.Controls.Add(this.progressBar1);
            this.pnlProgress.Controls.Add(this.lblOverallProgress);
            this.pnlProgress.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlProgress.Location = new System.Drawing.Point(0, 108);
            this.pnlProgress.Name = "panel3";
            this.pnlProgress.Size = new System.Drawing.Size(669, 187);
            this.pnlProgress.TabIndex = 4;
            // 
            // lblCOpyCurrentProgress
            // 
            this.lblCurMb.AutoSize = true;
            this.lblCurMb.Location = new System.Drawing.Point(103, 9);
            this.lblCurMb.Name = "lblCOpyCurrentProgress";
            this.lblCurMb.Size = new System.Drawing.Size(0, 13);
            this.lblCurMb.TabIndex = 25;
            // 
            // btnDetails
            // 
            this.btnDetails.Location = new System.Drawing.Point(501, 57);
            this.btnDetails.Name = "btnDetails";
            this.btnDetails.Size = new System.Drawing.Size(75, 23);
            this.btnDetails.TabIndex = 24;
            this.btnDetails.Text = "&Details >>";
            this.btnDetails.UseVisualStyleBackColor = true;
            this.btnDetails.Visible = false;
            this.btnDetails.Click += new System.EventHandler(this.btnDetails_Click);
            // 
            // pnlDetails
            // 
            this.pnlDetails.Controls.Add(this.pnlDetailsSeparator);
            this.pnlDetails.Controls.Add(this.lblCurFolder);
            this.pnlDetails.Controls.Add(this.lblProcessedValue);
            this.pnlDetails.Controls.Add(this.lblToProcessValue);
            this.pnlDetails.Controls.Add(this.lblCurFolderCaption);
            this.pnlDetails.Controls.Add(this.lblFoldersProcessedCaption);
            this.pnlDetails.Controls.Add(this.lblTotalFolders);
            this.pnlDetails.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlDetails.Location = new System.Drawing.Point(0, 85);
            this.pnlDetails.Name = "pnlDetails";
            this.pnlDetails.Size = new System.Drawing.Size(667, 100);
            this.pnlDetails.TabIndex = 23;
            this.pnlDetails.Visible = false;
            // 
            // panel4
            // 
            this.pnlDetailsSeparator.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.pnlDetailsSeparator.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.pnlDetailsSeparator.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlDetailsSeparator.Location = new System.Drawing.Point(0, 0);
            this.pnlDetailsSeparator.Name = "panel4";
            this.pnlDetailsSeparator.Size = new System.Drawing.Size(667, 1);
            this.pnlDetailsSeparator.TabIndex = 7;
            // 
            // lblCurrentFolder
            // 
            this.lblCurFolder.AutoSize = true;
            this.lblCurFolder.Location = new System.Drawing.Point(325, 66);
            this.lblCurFolder.Name = "lblCurrentFolder";
            this.lblCurFolder.Size = new System.Drawing.Size(56, 13);
            this.lblCurFolder.TabIndex = 6;
            this.lblCurFolder.Text = "Loading...";
            // 
            // lblProcessedValue
            // 
            this.lblProcessedValue.AutoSize = true;
            this.lblProcessedValue.Location = new System.Drawing.Point(325, 44);
            this.lblProcessedValue.Name = "lblProcessedValue";
            this.lblProcessedValue.Size = new System.Drawing.Size(13, 13);
            this.lblProcessedValue.TabIndex = 5;
            this.lblProcessedValue.Text = "0";
            // 
            // lblToProcessValue
            // 
            this.lblToProcessValue.AutoSize = true;
            this.lblToProcessValue.Location = new System.Drawing.Point(325, 21);
            this.lblToProcessValue.Name = "lblToProcessValue";
            this.lblToProcessValue.Size = new System.Drawing.Size(13, 13);
            this.lblToProcessValue.TabIndex = 4;
            this.lblToProcessValue.Text = "0";
            // 
            // label2
            // 
            this.lblCurFolderCaption.AutoSize = true;
            this.lblCurFolderCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblCurFolderCaption.Location = new System.Drawing.Point(15, 66);
            this.lblCurFolderCaption.Name = "label2";
            this.lblCurFolderCaption.Size = new System.Drawing.Size(198, 13);
            this.lblCurFolderCaption.TabIndex = 3;
            this.lblCurFolderCaption.Text = "Current folder / folder types in process:";
            // 
            // label1
            // 
            this.lblFoldersProcessedCaption.AutoSize = true;
            this.lblFoldersProcessedCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblFoldersProcessedCaption.Location = new System.Drawing.Point(15, 44);
            this.lblFoldersProcessedCaption.Name = "label1";
            this.lblFoldersProcessedCaption.Size = new System.Drawing.Size(292, 13);
            this.lblFoldersProcessedCaption.TabIndex = 2;
            this.lblFoldersProcessedCaption.Text = "Number of folders in current folder / folder type processed:";
            // 
            // lblTotalFolders
            // 
            this.lblTotalFolders.AutoSize = true;
            this.lblTotalFolders.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTotalFolders.Location = new System.Drawing.Point(15, 21);
            this.lblTotalFolders.Name = "lblTotalFolders";
            this.lblTotalFolders.Size = new System.Drawing.Size(293, 13);
            this.lblTotalFolders.TabIndex = 1;
            this.lblTotalFolders.Text = "Number of folders in current folder / folder type to process:";
            // 
            // ElapsedTimeLabel
            // 
            this.ElapsedTimeLabel.AutoSize = true;
            this.ElapsedTimeLabel.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ElapsedTimeLabel.Location = new System.Drawing.Point(15, 62);
            this.ElapsedTimeLabel.Name = "ElapsedTimeLabel";
            this.ElapsedTimeLabel.Size = new System.Drawing.Size(84, 13);
            this.ElapsedTimeLabel.TabIndex = 22;
            this.ElapsedTimeLabel.Text = "Elapsed Time:";
            // 
            // bgWorker
            // 
            this.bgWorker.WorkerReportsProgress = true;
            this.bgWorker.WorkerSupportsCancellation = true;
            this.bgWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bgWorker_DoWork);
            this.bgWorker.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.BgWorker_ProgressChanged);
            this.bgWorker.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.BgWorker_RunWorkerCompleted);
            // 
            // panel2
            // 
            this.pnlTaskInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlTaskInfo.Controls.Add(this.lblStatus);
            this.pnlTaskInfo.Controls.Add(this.lblAction);
            this.pnlTaskInfo.Controls.Add(this.lblDestProvider);
            this.pnlTaskInfo.Controls.Add(this.lblTaskDestination);
            this.pnlTaskInfo.Controls.Add(this.lblSrcProvider);
            this.pnlTaskInfo.Controls.Add(this.lblTaskSrc);
            this.pnlTaskInfo.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlTaskInfo.Location = new System.Drawing.Point(0, 28);
            this.pnlTaskInfo.Name = "panel2";
            this.pnlTaskInfo.Size = new System.Drawing.Size(669, 267);
            this.pnlTaskInfo.TabIndex = 2;
            // 
            // lblDateTime
            // 
            this.lblDateTime.AutoSize = true;
            this.lblDateTime.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblDateTime.Location = new System.Drawing.Point(11, 9);
            this.lblDateTime.Name = "lblDateTime";
            this.lblDateTime.Size = new System.Drawing.Size(89, 13);
            this.lblDateTime.TabIndex = 1;
            this.lblDateTime.Text = "Date and Time";
            // 
            // panel1
            // 
            this.pnlHeader.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlHeader.Controls.Add(this.txtTaskValue);
            this.pnlHeader.Controls.Add(this.lblTaskName);
            this.pnlHeader.Controls.Add(this.lblDateTime);
            this.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlHeader.Location = new System.Drawing.Point(0, 0);
            this.pnlHeader.Name = "panel1";
            this.pnlHeader.Size = new System.Drawing.Size(669, 28);
            this.pnlHeader.TabIndex = 3;
            // 
            // txtTaskValue
            // 
            this.txtTaskValue.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtTaskValue.Cursor = System.Windows.Forms.Cursors.Default;
            this.txtTaskValue.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtTaskValue.Location = new System.Drawing.Point(556, 7);
            this.txtTaskValue.Name = "txtTaskValue";
            this.txtTaskValue.ReadOnly = true;
            this.txtTaskValue.Size = new System.Drawing.Size(100, 14);
            this.txtTaskValue.TabIndex = 5;
            // 
            // lblTaskName
            // 
            this.lblTaskName.AutoSize = true;
            this.lblTaskName.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTaskName.Location = new System.Drawing.Point(442, 7);
            this.lblTaskName.Name = "lblTaskName";
            this.lblTaskName.Size = new System.Drawing.Size(108, 13);
            this.lblTaskName.TabIndex = 4;
            this.lblTaskName.Text = "Connection Name:";
            // 
            // TempTaskRunner
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(669, 295);
            this.Controls.Add(this.pnlProgress);
            this.Controls.Add(this.pnlTaskInfo);
            this.Controls.Add(this.pnlHeader);
            this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.Name = "TempTaskRunner";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "External Data Connector - Copy Operation";
            this.pnlProgress.ResumeLayout(false);
            this.pnlProgress.PerformLayout();
            this.pnlDetails.ResumeLayout(false);
            this.pnlDetails.PerformLayout();
            this.pnlTaskInfo.ResumeLayout(false);
            this.pnlTaskInfo.PerformLayout();
            this.pnlHeader.ResumeLayout(false);
            this.pnlHeader.PerformLayout();
            this.ResumeLayout(false);
        }

        private void SetProgressBarBlocks()
        {
            progressBar1.Style = ProgressBarStyle.Blocks;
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
