using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.OleDb;
using System.DirectoryServices;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Reflection;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.Web.Services.Protocols;
using System.Windows.Forms;
using System.Xml.Linq;
using Microsoft.Exchange.WebServices.Data;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ExchangeMailExtractor;

namespace ExternalConnector
{
    public partial class ExchangeConnector : Form
    {
        private void GetPublicFolders(ExchangeMail objexchangemail)
        {
            try
            {
                List<WellKnownFolderName> folderName = new List<WellKnownFolderName>();

                folderName.Add(WellKnownFolderName.PublicFoldersRoot);
           


                objexchangemail.GetAllFolders(folderName, Service);
               
                var folderCOll = objexchangemail.FolderCollection;

                if (tvExchangeStructure.InvokeRequired)
                {
                    tvExchangeStructure.Invoke((MethodInvoker)(()=>
                    {
                        tvExchangeStructure.Nodes[0].Nodes.Clear();
                    }));
                }
                else
                {
                    tvExchangeStructure.Nodes[0].Nodes.Clear();
                }

                TreeNode parentNode = new TreeNode();
                if (tvExchangeStructure.InvokeRequired)
                {
                    tvExchangeStructure.Invoke((MethodInvoker)(()=>
                    {
                        parentNode = tvExchangeStructure.Nodes[0];
                    }));
                }
                else
                {
                    parentNode = tvExchangeStructure.Nodes[0];
                }

                TreeNode topNode = new TreeNode();
                if (tvExchangeStructure.InvokeRequired)
                {
                    tvExchangeStructure.Invoke((MethodInvoker)(()=>
                    {
                        topNode = tvExchangeStructure.Nodes[0];
                    }));
                }
                else
                {
                    topNode = tvExchangeStructure.Nodes[0];
                }

                int currentCOunt = 0;

                foreach (folderCollection folderName1 in folderCOll)
                {
                    try
                    {
                        if (!isCancelled)
                        {
                            currentCOunt++;
                            string[] folderPath = folderName1.FolderPath.Split('\\');



                            TreeNode folderNode = new TreeNode();
                            if (topNode.Nodes[folderPath[1]] == null)
                            {
                                if (tvExchangeStructure.InvokeRequired)
                                {
                                    lblStatus.Invoke((MethodInvoker)(() =>
                                    {
                                        lblStatus.Text = string.Format("Loading Public Folders {0} of {1}", currentCOunt, folderCOll.Count);
                                    }));
                                    tvExchangeStructure.Invoke((MethodInvoker)(() =>
                                    {
                                        folderNode = topNode.Nodes.Add(folderPath[1], folderPath[1]);
                                        folderNode.Tag = folderName1.Id;
                                    }));

                                }
                                else
                                {
                                    lblStatus.Text = string.Format("Loading Public Folders {0} of {1}", currentCOunt, folderCOll.Count);
                                    folderNode = topNode.Nodes.Add(folderPath[1], folderPath[1]);
                                    folderNode.Tag = folderName1.Id;

                                }

                            }
                            else
                            {
                                if (lblStatus.InvokeRequired)
                                {
                                    lblStatus.Invoke((MethodInvoker)(() =>
                                    {
                                        lblStatus.Text = string.Format("Loading Public Folders {0} of {1}", currentCOunt, folderCOll.Count);
                                    }));
                                }
                                else
                                {

                                    lblStatus.Text = string.Format("Loading Public Folders {0} of {1}", currentCOunt, folderCOll.Count);

                                }
                                folderNode = topNode.Nodes[folderPath[1]];
                            }

                            if (folderPath.Length > 2)
                            {
                                AddExchangePublicNodes(folderNode, folderPath, folderName1, "");
                            }
                        }

                    }
                    catch (Exception ex)
                    {
                        LogManager().WriteToLog("ExchangeConnector", "getpublicfolders_foldercoll", ex.Message);
                    }
                }
                if (lblStatus.InvokeRequired)
                {
                    lblStatus.Invoke((MethodInvoker)(()=>
                    {
                        lblStatus.Text = "Loading folders...";
                    }));
                }
                else
                {
                    lblStatus.Text = "Loading folders...";
                
                }
                if (objexchangemail.strError != string.Empty && objexchangemail.strError != null)
                {
                    LogManager().WriteToLog("ExchangeConnector", "getpublicfolders()", objexchangemail.strError);

                }
            }
            catch (Exception ex)
            {
                LogManager().WriteToLog("ExchangeConnector", "getpublicfolders", ex.Message);

            }
        }
        private void checkAllChildNodes(TreeNode oNode, bool isChecked)
        {
            foreach (TreeNode node in oNode.Nodes)
            {
                try
                {
                    node.Checked = isChecked;
                    if (node.Nodes.Count > 0)
                    {
                        /* If the current child node has child nodes, --> */
                        /* call this method recursively --> */
                        this.checkAllChildNodes(node, isChecked);
                    }
                }
                catch (Exception ex)
                {
                    LogManager().WriteToLog("ExchangeConnector", "checkallchildnodes", ex.Message);
                }
            }
        }
        private void tvexchangestructure_aftercheck(object sender, TreeViewEventArgs e)
        {
            try
            {
                if (e.Action != TreeViewAction.Unknown)
                {
                    if (e.Node.Nodes.Count > 0)
                    {
                        /* Calls the checkAllChildNodes method, --> */
                        /* passing the current checked node as the parameter. --> */
                        this.checkAllChildNodes(e.Node, e.Node.Checked);
                    }
                }
            }
            catch (Exception ex)
            {
                LogManager().WriteToLog("ExchangeConnector", "tvexchangestructure_aftercheck", ex.Message);
            }
        }

        private void AddExchangePublicNodes(TreeNode publicNode, string[] folderPath, folderCollection folderName, string smtpAddress)
        {
            for (int i = 2; i <= folderPath.Length - 1; i++)
            {
                try
                {
                    if (i == folderPath.Length - 1)
                    {
                        if (tvExchangeStructure.InvokeRequired)
                        {
                            if (smtpAddress == string.Empty)
                            {
                                tvExchangeStructure.Invoke((MethodInvoker)(()=>
                                {
                                    publicNode = publicNode.Nodes.Add(folderPath[i], folderPath[i]);
                                }));
                                tvExchangeStructure.Invoke((MethodInvoker)(()=>
                                {
                                    publicNode.Tag = folderName.Id; 
                                }));
                            }
                            else
                            {
                                tvExchangeStructure.Invoke((MethodInvoker)(()=>
                                {
                                    publicNode = publicNode.Nodes.Add(folderPath[i], folderPath[i]);
                                }));
                                tvExchangeStructure.Invoke((MethodInvoker)(()=>
                                {
                                    publicNode.Tag = folderName.Id + "|" + smtpAddress; 
                                }));
                            }
                        }
                        else
                        {
                            if (smtpAddress == string.Empty)
                            {
                                publicNode = publicNode.Nodes.Add(folderPath[i], folderPath[i]);

                                publicNode.Tag = folderName.Id;
                            }
                            else
                            {
                                publicNode = publicNode.Nodes.Add(folderPath[i], folderPath[i]);
                                publicNode.Tag = folderName.Id + "|" + smtpAddress;

                            }

                        }
                    }
                    else
                    {
                        if (tvExchangeStructure.InvokeRequired)
                        {
                            tvExchangeStructure.Invoke((MethodInvoker)(()=>
                            {
                                publicNode = publicNode.Nodes[folderPath[i]];
                            }));
                        }
                        else
                            publicNode = publicNode.Nodes[folderPath[i]];
                    }

                }
                catch (Exception ex)
                {
                    LogManager().WriteToLog("ExchangeConnector", "subnodeadd", ex.Message);
                }
            }
        }

        private void lnkFinish_Click(object sender, EventArgs e)
        {
            try
            {
                bool checkNamingConventionsObj = true;
                if (txtConnectionName.Text.Trim().IndexOfAny(Path.GetInvalidFileNameChars()) != -1)
                {
                    checkNamingConventionsObj = false;
                    MessageBox.Show("Connection name contains some special characters. Remove them and click Finish to save the connection", "Connection", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }

                if (checkNamingConventionsObj)
                {
                    if (rdbRunNow.Checked)
                    {
                        this.TempTaskCreation();
                    }
                    else if (rdbSchedule.Checked)
                    {
                        this.ScheduleTaskCreation();
                    }
                }
            }
            catch (Exception ex)
            {
                LogManager().WriteToLog("ExchangeConnector", "btnFinishClick", ex.Message);
            }
        }

        private void backgroundWorker1_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                if (!bwLoadData.CancellationPending)
                {
                    if (progressBarFolders.InvokeRequired)
                    {
                        tvExchangeStructure.Invoke((MethodInvoker)(()=>
                        {
                            progressBarFolders.Visible = true;
                        }));
                    }
                    else
                    {
                        progressBarFolders.Visible = true;
                    }
                    eDc9qZ = false;


                   GetPublicFOlderStructure();
                    

                }
            }
            catch (Exception ex)
            {
                LogManager().WriteToLog("ExchangeConnector", "backgroundWorker1_DoWork", ex.Message);

            }
        }

        private void backgroundWorker1_Completed(object sender, RunWorkerCompletedEventArgs e)
        {
            try
            {
                progressBarFolders.Visible = false;
                if (isEditMode && taskDetails.SelectedFolderOption == "availablefolders")
                {
                    string xmlPath = string.Empty;




                    if (nodeIndex == 0)
                    {
                        string appdataPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                        if (!Directory.Exists(appdataPath))
                        {
                            Directory.CreateDirectory(appdataPath);
                        }

                        string configFilePath = string.Format("{0}\\settings.xml", appdataPath);

                        if (!File.Exists(configFilePath))
                        {
                            xmlPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", treeSelectedNode, "SelectedFolders");
                        }
                        else
                        {
                            XDocument xdoc1 = XDocument.Load(configFilePath);
                            IEnumerable<XElement> appdataFolderLocation = xdoc1.Descendants("AppdataFolder");
                            foreach (XElement ele in appdataFolderLocation)
                            {
                                try
                                {
                                    xmlPath = String.Format("{0}\\{1}\\{2}\\{3}.xml", ele.Element("Location").Value, "TaskSettings", treeSelectedNode, "SelectedFolders");
                                }

                                catch (Exception ex)
                                {
                                    LogManager().WriteToLog("ExchangeConnector", "AppDataFolderRead", ex.Message);
                                }
                            }
                        }


                    }
                    else
                    {
                        string appdataPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                        if (!Directory.Exists(appdataPath))
                        {
                            Directory.CreateDirectory(appdataPath);
                        }

                        string configFilePath = string.Format("{0}\\settings.xml", appdataPath);
                        if (!File.Exists(configFilePath))
                        {
                            xmlPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", treeSelectedNode, "SelectedFolders");
                        }
                        else
                        {
                            XDocument xdoc1 = XDocument.Load(configFilePath);
                            IEnumerable<XElement> appdataFolderLocation = xdoc1.Descendants("AppdataFolder");
                            foreach (XElement ele in appdataFolderLocation)
                            {
                                try
                                {
                                    xmlPath = String.Format("{0}\\{1}\\{2}\\{3}.xml", ele.Element("Location").Value, "RunnowTasks", treeSelectedNode, "SelectedFolders");
                                }

                                catch (Exception ex)
                                {
                                    LogManager().WriteToLog("ExchangeConnector", "AppDataFolderRead", ex.Message);
                                }
                            }
                        }
                    }


                    

                    if (File.Exists(xmlPath))
                    {
                        XDocument xdoc = XDocument.Load(xmlPath);

                        IEnumerable<XElement> childEle = xdoc.Descendants("FolderIds");
                        foreach (XElement ele in childEle)
                        {
                            try
                            {
                                selectedFoldersId.Add(ele.Element("FolderId").Value.ToString());
                            }
                            catch (Exception ex)
                            {
                                LogManager().WriteToLog("ExchangeConnector", "bgworker_runcompleted_folderIds", ex.Message);
                            }
                        }
                        foreach (TreeNode node in tvExchangeStructure.Nodes)
                        {
                            try
                            {
                                foreach (TreeNode node1 in node.Nodes)
                                {
                                    try
                                    {
                                        if (node1.Tag != null)
                                        {
                                            if (selectedFoldersId.Contains(node1.Tag.ToString()))
                                            {
                                                node1.Checked = true;
                                            }
                                        }
                                        if (node1.Nodes.Count > 0)
                                        {
                                            Reloadchildnodes(node1, ref checkedNodes);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        LogManager().WriteToLog("ExchangeConnector", "backgroundWorker1_Completed_tvExchangeStructure.Nodes", ex.Message);
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                LogManager().WriteToLog("ExchangeConnector", "backgroundWorker1_Completed_tvExchangeStructure.Nodes", ex.Message);
                            }
                        }

                    }
                }
            }
            catch (Exception ex)
            {
                LogManager().WriteToLog("ExchangeConnector", "backgroundWorker1_Completed", ex.Message);
            }
        }

        private void drpExchangeVersion_SelectedIndexChanged(object sender, EventArgs e)
        {

            try
            {
                txtExchangeServerName.Visible = true;
                lblExchangeServer.Visible = true;
                grpActiveDirectory.Enabled = true;
                if (!rdbExchangeServer.Checked)
                {
                    txtExchangeServerName.Visible = false;
                    lblExchangeServer.Visible = false;
                    grpActiveDirectory.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                LogManager().WriteToLog("ExchangeCOnnector", "drpExchangeVersion_SelectedIndexChanged()", ex.Message);
            }
        }

        private static WebProxy setProxy()
        {
            WebProxy objProxySettings = WebProxy.GetDefaultProxy();
            try
            {

                if (objProxySettings.Address != null)
                {

                    objProxySettings.Credentials = CredentialCache.DefaultNetworkCredentials;
                    WebRequest.DefaultWebProxy = new WebProxy(objProxySettings.Address, objProxySettings.BypassProxyOnLocal, objProxySettings.BypassList, objProxySettings.Credentials);
                }
            }
            catch (Exception ex)
            {
                LogManager().WriteToLog("ExchangeCOnnector", "setProxy()", ex.Message);
            }
            return objProxySettings;
        }

        private static bool ValidateServerCertificate(string sender)
        {
            return true;
        }

        private void btnUserProfile_Click(object sender, EventArgs e)
        {
            try
            {
                ManagedProfiles profilesform = new ManagedProfiles();
                profilesform.ShowDialog();
                profilesform.Dispose();
                cmbExchangeUserName.Items.Clear();
                ProfileManager profrman = new ProfileManager();
                string[] users = profrman.GetProfiles();
                cmbExchangeUserName.Items.AddRange(users);
               this.Refresh();
            }
            catch (Exception ex)
            {
                LogManager().WriteToLog("ExchangeConnector", "btnUserProfile_Click", ex.Message);
            }
        }

        private void drpExUserName_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                ProfileManager profman = new ProfileManager();
                if (cmbExchangeUserName.Text != "" && cmbExchangeUserName.Text != null)
                {
                    NetworkCredential objnwcred = (NetworkCredential)profman.GetNetworkCredential(cmbExchangeUserName.Text);
                    cmbExchangeUserName.Text = objnwcred.UserName;
                    txtExchangePassword.Text = objnwcred.Password;
                }
            
            
            
            }
            catch (Exception ex)
            {
                LogManager().WriteToLog("ExchangeConnector", "drpExUserName_SelectedIndexChanged", ex.Message);

            }
        }
    }
}
