/*
 * Acts as the application shell. The constructor lets only one copy run per session, works out the
 * data folder from settings.xml (or a CommonDocuments default), sets up LogWriter, reads license
 * state and adds the first tab. Every tab shows the same ConnectionHistory instance. The ribbon
 * handlers read the selected task from its lstDetails, open a modal form or start a runner, then
 * call LoadScheduledTasks to redraw the list. The settings.xml lookup is repeated in the
 * constructor, the About paths, delete and error-log handlers. The static callbacks given to
 * LicenseHelper copy the data folder and rewrite settings.xml when the folder changes.
 */
using ExternalConnector;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Media;
using Microsoft.Windows.Controls.Ribbon;
using Pelvera.Windows.Application.Schedule;
using System.IO;
using System.Xml.Linq;
using System.Data;
using Pelvera.Common.Licensing;
using Pelvera.Windows.Application.Logging;
using System.Windows.Controls;
using System.Windows.Documents;
using External_Data_Connector_Main.UserControls;
using System.Windows.Forms;

namespace External_Data_Connector_Main
{
    /// <summary>
    /// Interaction logic for MainWindow.xaml
    /// </summary>
    public partial class MainWindow : Window, IActions
    {
        /// <summary>
        /// The one ConnectionHistory instance for the window. connectionItems and bindingSummary
        /// use it as tab content, and every ribbon handler reads lstDetails.SelectedValue from it
        /// and calls its LoadScheduledTasks after a change, so all views share one task list.
        /// </summary>
        ConnectionHistory ConnectionHistoryControl = new ConnectionHistory();
        /// <summary>
        /// Runs the whole startup sequence. A second copy in the same session, a failed step, an
        /// expired evaluation or an Unlicensed result each lead to Close or to a logged error
        /// rather than to an exception leaving the constructor.
        /// </summary>
        public MainWindow()
        {
            InitializeComponent();
            // Any exception from the steps below is only logged by the catch at the end, and the
            // window keeps whatever state it reached by then.
            try
            {


                // The empty catch means a failure to enable visual styles for the WinForms dialogs
                // never stops startup.
                try
                {
                    System.Windows.Forms.Application.EnableVisualStyles();
                }
                catch
                {
                }

                int PID = Process.GetCurrentProcess().SessionId;
                // Lists the processes that have this process's name and run in the current
                // session. The list includes this process, so a count of 1 means no other copy is
                // open here. Two copies in the same session give 2 and take the else branch.
                // Copies in other users' sessions are not counted.
                var proc =
                   from proName in (Process.GetProcessesByName(
                   Process.GetCurrentProcess().ProcessName)).Cast<Process>()
                   where proName.SessionId == Process.GetCurrentProcess().SessionId
                   select proName;
                // ToArray runs the query once so that Length counts a fixed snapshot.
                var proc2 = proc.ToArray();


                if (proc2.Length <= 1)
                {
                    InitializeComponent();

                    // ShowDialog blocks, so nothing below runs until the splash form closes.
                    Splash objSplash = new Splash();
                    objSplash.ShowDialog();

                    string AppDataPath = string.Empty;
                    // The Config folder sits under CommonApplicationData in a fixed vendor folder,
                    // then product name and short version. It is created when absent so that
                    // AppDataFolderChange can always write settings.xml into it.
                    string XmlPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", Product.ProductName, Product.ShortVersion, "Config");
                    if (!System.IO.Directory.Exists(XmlPath))
                    {
                        System.IO.Directory.CreateDirectory(XmlPath);
                    }
                    string XmlFile = string.Format("{0}\\settings.xml", XmlPath);
                    // With no settings.xml the data folder defaults to CommonDocuments plus
                    // product name and short version joined with no separator. All the other
                    // lookups in this window use the same default.
                    if (!(System.IO.File.Exists(XmlFile)))
                    {
                        AppDataPath = string.Format("{0}\\{1}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), Product.ProductName + Product.ShortVersion);
                    }
                    else
                    {
                        // Reads the shape AppDataFolderChange writes with DataTable.WriteXml:
                        // AppdataFolder elements that each hold a Location child. Descendants
                        // finds them at any depth. When there are several, the last Location wins
                        // because each pass overwrites AppDataPath.
                        XDocument xDoc = XDocument.Load(XmlFile);
                        IEnumerable<XElement> xEle = xDoc.Descendants("AppdataFolder");
                        foreach (XElement x in xEle)
                        {
                            try
                            {
                                // If an AppdataFolder has no Location, Element returns null and
                                // .Value throws. That case is logged, and AppDataPath keeps its
                                // earlier value, which is empty if no element was read.
                                AppDataPath = x.Element("Location").Value;
                            }
                            catch (Exception ex)
                            {
                                LogWriter.GetInstance().WriteToLog("MainWindow", "AppDataFolderRead", ex.Message);
                            }
                        }
                    }

                    // The per-version folder without the Config part. It is the license helper's
                    // RegistryPath and is also passed to InitializeLicenseSettings, separately
                    // from the user-chosen AppDataPath.
                    string AppDataDirectory = string.Format("{0}\\{1}\\{2}\\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", Product.ProductName, Product.ShortVersion);
                    // Creates the data folder so the ErrorLog subfolder and task folders have a
                    // parent. An empty AppDataPath makes CreateDirectory throw; the outer catch
                    // logs it and the rest of startup is skipped.
                    if (!System.IO.Directory.Exists(AppDataPath))
                    {
                        System.IO.Directory.CreateDirectory(AppDataPath);
                    }

                    // LogWriter is a shared instance, so these settings must be applied before the
                    // first WriteToLog call below. Every later log call in the app uses them.
                    LogWriter.SetLogFileType(LogFileType.TextFile);
                    LogWriter.GetInstance().ProductLongName = "External Data Connector for SharePoint";
                    LogWriter.GetInstance().ProductName = Product.ProductName;
                    LogWriter.GetInstance().GatewaySignalName = "External Data Connector Gateway";
                    LogWriter.GetInstance().ProductVersion = Product.Version;
                    // btnerrorlog_Click resolves this same ErrorLog subfolder of the data folder
                    // when it opens the log.
                    LogWriter.GetInstance().ErrorLogPath = AppDataPath + "\\ErrorLog";
                    LogWriter.GetInstance().WriteToLog("MainWindow", "form_load", "ErrorLog");
                    // The window is shown from inside the constructor, before the license steps,
                    // so any license dialog appears with the main window already visible.
                    this.Show();

                    // The helper is configured before it is queried. Its integer result is cast
                    // straight to Product.EvalTypeEnum, so the helper's values must line up with
                    // that enum's members. The results go into static Product fields that the
                    // About paths and LicenseActivated also read or overwrite.
                    LicenseHelper l = new LicenseHelper();
                    l.RegistryPath = AppDataDirectory;
                    l.LibraryName = Product.FullName;
                    l.ProductName = "EDC";
                    l.ProductVersion = Product.Version;
                    l.CopyRight = Product.CopyRight;
                    Int32 ProductEvalType = l.LicenseActivationPeriodInDays("EDC", Product.Version, 1);
                    Product.EvalType = (Product.EvalTypeEnum)ProductEvalType;
                    Product.isEvalPeriodExpired = l.IsEvalPeriodExpired();
                    Product.isEvalPeriodStarted = l.isEvalPeriodStarted();

                    // Form1 is created here only to get the image that InitializeLicenseSettings
                    // takes.
                    ExternalConnector.Form1 modal = new ExternalConnector.Form1();
                    System.Drawing.Image showImg = modal.showImgList();

                    // License settings are initialized only for non-Std license types. Startup
                    // passes true as the second argument, while both About paths pass false. The
                    // three static methods at the end of the call are the callbacks for a
                    // data-folder change, an activation and an upgrade.
                    if (Product.EvalType != Product.EvalTypeEnum.Std)
                    {
                        l.InitializeLicenseSettings(null, true, showImg, System.Windows.Forms.Application.StartupPath,
                                                AppDataDirectory, AppDataPath, Product.ProductName + Product.ShortVersion, false, AppDataFolderChange, LicenseActivated, ProductUpgrade);
                    }
                    LogWriter.GetInstance().WriteToLog("MainWindow", "form_load", "Initialized");
                    // Close does not leave the constructor, so connectionItems below still runs
                    // after it.
                    if (Product.isEvalPeriodExpired || Product.EvalType == Product.EvalTypeEnum.Unlicensed)
                    {
                        this.Close();
                    }
                    // Adds the first tab, named ListofConnections, showing the shared
                    // ConnectionHistoryControl.
                    connectionItems("List of Connections");
                }
                else
                {
                    // Another copy already runs in this session, so this one closes without the
                    // splash, license or tab steps.
                    this.Close();
                }
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("MainWindow", "MainWindow_Load", ex.Message);
            }
        }
        /// <summary>
        /// Upgrade callback given to LicenseHelper; the bool argument is not read. Process.Start
        /// with a web address opens it in the default browser, and any failure is shown to the user
        /// in a message box.
        /// </summary>
        private static void ProductUpgrade(bool a)
        {
            try
            {
                System.Diagnostics.Process.Start("http://www.vendor.example");
            }
            catch (Exception ex)
            {
              System.Windows.MessageBox.Show(ex.Message, "OnProductUpgrade",
                      System.Windows.MessageBoxButton.OK);
            }
        }
        /// <summary>
        /// Wired from the XAML; this handler and the next three have no body, so window resize,
        /// load, close and initialization need no code here.
        /// </summary>
        private void Window_SizeChanged(object sender, SizeChangedEventArgs e)
        {

        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {

        }

        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
        }

        /// <summary>
        /// Forces the ribbon back to expanded each time it changes size. Together with the
        /// double-click block below, this keeps the ribbon from staying minimized. The dynamic
        /// variable sets IsMinimized through late binding.
        /// </summary>
        private void RibbonWindow_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            dynamic obj = sender as Ribbon;
            if (obj != null)
            {
                obj.IsMinimized = false;
            }
            e.Handled = true;
        }

        /// <summary>
        /// Wired to the ribbon's Loaded event, not to a click. It takes the ribbon's first visual
        /// child, which must be a Grid or the cast throws, and sets its first row to zero height,
        /// hiding whatever the template places in that row.
        /// </summary>
        private void ToggleButton_Click(object sender, RoutedEventArgs e)
        {
            ((Grid)VisualTreeHelper.GetChild((DependencyObject)sender, 0)).RowDefinitions[0].Height = new GridLength(0);
        }

        /// <summary>
        /// Marking the double-click handled stops the ribbon from reacting to it, so
        /// double-clicking a tab header cannot collapse the ribbon.
        /// </summary>
        private void Ribbon_PreviewMouseDoubleClick(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            e.Handled = true;
        }

        /// <summary>
        /// Wired to tbControl's SelectionChanged; the similar name with a capital S handles
        /// listmenu. SelectionChanged bubbles, so a selection change in a list inside a tab's
        /// content, such as lstDetails, also lands here and switches back to the connection view.
        /// </summary>
        private void listmenu_selectionchanged(object sender, SelectionChangedEventArgs e)
        {
            grdConnectionHistory.Visibility = System.Windows.Visibility.Visible;
            grdHomePage.Visibility = System.Windows.Visibility.Collapsed;
        }


        /// <summary>
        /// Dispatches on the selected item's text. ListBoxItem.ToString returns the type name, a
        /// colon and the content, and the check is a lower-case substring test. Order matters:
        /// "help" is tested first and "about edc" before "new". Any item matching none of them,
        /// which is Exit in the XAML, shuts the app down. A null SelectedItem throws and is logged.
        /// </summary>
        private void listmenu_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                System.Windows.Controls.ListBox lstBox = (System.Windows.Controls.ListBox)sender;
                if (lstBox.SelectedItem.ToString().ToLower().Contains("help"))
                {
                    // Help shows the panel holding the help-file, support and product-information
                    // buttons.
                    grdAboutImg.Visibility = System.Windows.Visibility.Visible;
                }
                else if (lstBox.SelectedItem.ToString().ToLower().Contains("product activation"))
                {
                    grdAboutImg.Visibility = System.Windows.Visibility.Collapsed;
                }
                else
                {
                    if (lstBox.SelectedItem.ToString().ToLower().Contains("about edc"))
                    {
                        // About EDC returns to the connection view and reruns the folder lookup
                        // and the license query from startup. Unlike startup and btnAbout_Click,
                        // it calls InitializeLicenseSettings for every license type, with false as
                        // the second argument.
                        grdHomePage.Visibility = Visibility.Collapsed;
                        grdConnectionHistory.Visibility = Visibility.Visible;
                        string AppDataPath = string.Empty;
                        string XmlPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", Product.ProductName, Product.ShortVersion, "Config");
                        if (!System.IO.Directory.Exists(XmlPath))
                        {
                            System.IO.Directory.CreateDirectory(XmlPath);
                        }
                        string XmlFile = string.Format("{0}\\settings.xml", XmlPath);
                        if (!(System.IO.File.Exists(XmlFile)))
                        {
                            AppDataPath = string.Format("{0}\\{1}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), Product.ProductName + Product.ShortVersion);
                        }
                        else
                        {
                            XDocument xDoc = XDocument.Load(XmlFile);
                            IEnumerable<XElement> xEle = xDoc.Descendants("AppdataFolder");
                            foreach (XElement x in xEle)
                            {
                                try
                                {
                                    AppDataPath = x.Element("Location").Value;
                                }
                                catch (Exception ex)
                                {
                                    LogWriter.GetInstance().WriteToLog("MainWindow", "AppDataFolderRead", ex.Message);
                                }
                            }
                        }
                        string AppDataDirectory = string.Format("{0}\\{1}\\{2}\\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", Product.ProductName, Product.ShortVersion);
                        LicenseHelper l = new LicenseHelper();
                        l.RegistryPath = AppDataDirectory;
                        l.LibraryName = Product.FullName;
                        l.ProductName = "EDC";
                        l.ProductVersion = Product.Version;
                        l.CopyRight = Product.CopyRight;
                        Int32 ProductEvalType = l.LicenseActivationPeriodInDays("EDC", Product.Version, 1);
                        Product.EvalType = (Product.EvalTypeEnum)ProductEvalType;
                        Product.isEvalPeriodExpired = l.IsEvalPeriodExpired();
                        Product.isEvalPeriodStarted = l.isEvalPeriodStarted();

                        ExternalConnector.Form1 modal = new ExternalConnector.Form1();
                        System.Drawing.Image showImg = modal.showImgList();
                        l.InitializeLicenseSettings(null, false, showImg, System.Windows.Forms.Application.StartupPath,
                                                AppDataDirectory, AppDataPath, Product.ProductName + Product.ShortVersion, false, AppDataFolderChange, LicenseActivated, ProductUpgrade);

                        LogWriter.GetInstance().WriteToLog("MainWindow", "form_load", "Initialized");
                        // The same rule as at startup: an expired evaluation or an Unlicensed
                        // result closes the window.
                        if (Product.isEvalPeriodExpired || Product.EvalType == Product.EvalTypeEnum.Unlicensed)
                        {
                            this.Close();
                        }
                    }
                    else if (lstBox.SelectedItem.ToString().ToLower().Contains("new"))
                    {
                        // New Connection from the File menu follows the same steps as
                        // btnconfigurationsettings_click: return to the connection view, ask for
                        // the task type, open the matching editor, then reload the list.
                        grdHomePage.Visibility = Visibility.Collapsed;
                        grdConnectionHistory.Visibility = Visibility.Visible;

                        TaskOptions txo = new TaskOptions();
                        txo.StartPosition = FormStartPosition.CenterParent;
                        txo.ShowDialog();

                        // Only an OK result continues; cancelling the type chooser opens no editor
                        // and does not reload the list.
                        if (txo.DialogResult == System.Windows.Forms.DialogResult.OK)
                        {
                            string tasktype = txo.taskSelector;
                            try
                            {
                                // Clears the query-builder state that MainForm keeps in static
                                // fields before a new editor opens, so no table, column or
                                // condition from an earlier session carries over. A failure is
                                // logged and the editor still opens.
                                ExternalConnector.MainForm.where = string.Empty;
                                ExternalConnector.MainForm.FinalQuery = string.Empty;
                                ExternalConnector.MainForm.columnconditionlist.Clear();
                                ExternalConnector.MainForm.tables.Clear();
                                ExternalConnector.MainForm.selectedcolumns.Clear();
                            }
                            catch (Exception ex)
                            {
                                LogWriter.GetInstance().WriteToLog("MainWindow", "dataSourceToSharePointToolStripMenuItem_Click()", ex.Message);
                            }
                            // Maps the chosen code to an editor. Each one gets an empty name,
                            // false and 0, the new-task shape; btneditconnection_Click passes the
                            // task name, true and the interactive flag. Any code other than the
                            // four listed, null included, opens the Exchange editor on message
                            // folders.
                            if (tasktype == "dbtosp")
                            {
                                frmSPDetails dbfrm = new frmSPDetails("", false, 0);
                                dbfrm.StartPosition = FormStartPosition.CenterScreen;
                                dbfrm.ShowDialog();
                            }
                            else if (tasktype == "sptodb")
                            {
                                try
                                {
                                    SPToDataSource spfrm = new SPToDataSource("", false, 0);
                                    spfrm.StartPosition = FormStartPosition.CenterScreen;
                                    spfrm.ShowDialog();
                                }
                                catch (Exception ex)
                                {
                                    LogWriter.GetInstance().WriteToLog("MainWindow", "sharePointToDataSourceToolStripMenuItem_Click_1", ex.Message);
                                }
                            }
                            else if (tasktype == "dbtosplibrary")
                            {
                                DBtoSPLibrary dbToSplibrary = new DBtoSPLibrary("", false, 0);
                                dbToSplibrary.StartPosition = FormStartPosition.CenterScreen;
                                dbToSplibrary.ShowDialog();
                            }
                            else if (tasktype == "exchgtosp")
                            {
                                ExchangeConnector ExchangeForm = new ExchangeConnector("", false, 0, "publicfolders");
                                ExchangeForm.StartPosition = FormStartPosition.CenterScreen;
                                ExchangeForm.ShowDialog();
                            }
                            else
                            {
                                ExchangeConnector ExchangeForm = new ExchangeConnector("", false, 0, "messagefolders");
                                ExchangeForm.StartPosition = FormStartPosition.CenterScreen;
                                ExchangeForm.ShowDialog();
                            }
                            // The editors are modal, so this reload runs after the editor closes
                            // and picks up a saved task whatever the editor's result.
                            this.ConnectionHistoryControl.LoadScheduledTasks();
                        }
                    }
                    else
                    {
                        // Reached by any item that matched none of the tests above; it ends the
                        // whole application, not just this window.
                        System.Windows.Application.Current.Shutdown();
                    }
                }

            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("mainwindowxaml", "listmenu_selectionchanged", ex.Message);
            }
        }
        /// <summary>
        /// The File toggle on the ribbon swaps to the home page. Setting SelectedIndex to 0 selects
        /// Help, which makes listmenu_SelectionChanged show the About panel. If Help is already
        /// selected, no SelectionChanged fires and the panel keeps its current visibility.
        /// </summary>
        private void BackStageButtonsClick(object sender, RoutedEventArgs e)
        {
            try
            {
                grdHomePage.Visibility = System.Windows.Visibility.Visible;
                grdConnectionHistory.Visibility = System.Windows.Visibility.Collapsed;
                listmenu.SelectedIndex = 0;
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("mainwindowxaml", "menu_click", ex.Message);
            }
        }

        /// <summary>
        /// Back leaves the home page without touching listmenu's selection.
        /// </summary>
        private void ribbonBackStageBtn_Click(object sender, RoutedEventArgs e)
        {
            grdHomePage.Visibility = System.Windows.Visibility.Collapsed;
            grdConnectionHistory.Visibility = System.Windows.Visibility.Visible;
        }

        /// <summary>
        /// The compiled help file is expected next to the executable. Process.Start opens it with
        /// its associated viewer, and a missing file or viewer is only logged.
        /// </summary>
        private void btnhelpfile_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                System.Diagnostics.Process.Start(System.Windows.Forms.Application.StartupPath + "\\ExternalDataConnector.chm");
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("MainWindow", "HelpfileLaunch", ex.Message);
            }
        }

        /// <summary>
        /// Opens the support web page in the default browser through the shell.
        /// </summary>
        private void btnlicenseinfo_Click(object sender, RoutedEventArgs e)
        {
            System.Diagnostics.Process.Start("http://www.vendor.example/support/technical-support-form.htm");
        }

        /// <summary>
        /// Opens the product web page in the default browser through the shell.
        /// </summary>
        private void btnproductinfo_Click(object sender, RoutedEventArgs e)
        {
            System.Diagnostics.Process.Start("http://www.vendor.example/products/sharepoint-integration/external-data-connector.htm");
        }

        /// <summary>
        /// The ribbon's New Connection button follows the same sequence as the New branch of
        /// listmenu_SelectionChanged, so a change to the task-type mapping must be made in both
        /// places.
        /// </summary>
        private void btnconfigurationsettings_click(object sender, RoutedEventArgs e)
        {
            try
            {
                TaskOptions txo = new TaskOptions();
                txo.StartPosition = FormStartPosition.CenterParent;
                txo.ShowDialog();

                if (txo.DialogResult == System.Windows.Forms.DialogResult.OK)
                {
                    string tasktype = txo.taskSelector;
                    try
                    {
                        ExternalConnector.MainForm.where = string.Empty;
                        ExternalConnector.MainForm.FinalQuery = string.Empty;
                        ExternalConnector.MainForm.columnconditionlist.Clear();
                        ExternalConnector.MainForm.tables.Clear();
                        ExternalConnector.MainForm.selectedcolumns.Clear();
                    }
                    catch (Exception ex)
                    {
                        LogWriter.GetInstance().WriteToLog("MainWindow", "dataSourceToSharePointToolStripMenuItem_Click()", ex.Message);
                    }
                    if (tasktype == "dbtosp")
                    {
                        frmSPDetails dbfrm = new frmSPDetails("", false, 0);
                        dbfrm.StartPosition = FormStartPosition.CenterScreen;
                        dbfrm.ShowDialog();
                    }
                    else if (tasktype == "sptodb")
                    {
                        try
                        {
                            SPToDataSource spfrm = new SPToDataSource("", false, 0);
                            spfrm.StartPosition = FormStartPosition.CenterScreen;
                            spfrm.ShowDialog();
                        }
                        catch (Exception ex)
                        {
                            LogWriter.GetInstance().WriteToLog("MainWindow", "sharePointToDataSourceToolStripMenuItem_Click_1", ex.Message);
                        }
                    }
                    else if (tasktype == "dbtosplibrary")
                    {
                        DBtoSPLibrary dbToSplibrary = new DBtoSPLibrary("", false, 0);
                        dbToSplibrary.StartPosition = FormStartPosition.CenterScreen;
                        dbToSplibrary.ShowDialog();
                    }
                    else if (tasktype == "exchgtosp")
                    {
                        ExchangeConnector ExchangeForm = new ExchangeConnector("", false, 0, "publicfolders");
                        ExchangeForm.StartPosition = FormStartPosition.CenterScreen;
                        ExchangeForm.ShowDialog();
                    }
                    else
                    {
                        ExchangeConnector ExchangeForm = new ExchangeConnector("", false, 0, "messagefolders");
                        ExchangeForm.StartPosition = FormStartPosition.CenterScreen;
                        ExchangeForm.ShowDialog();
                    }
                    this.ConnectionHistoryControl.LoadScheduledTasks();
                }
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("mainwindowxaml", "btnconfigurationsettings_click", ex.Message);
            }
        }

        /// <summary>
        /// Each summary handler passes a fixed title to bindingSummary, which builds a closable tab
        /// from it.
        /// </summary>
        private void btnGeneralSummary_Click(object sender, RoutedEventArgs e)
        {
            this.bindingSummary("General Summary");
        }

        private void btnMemorySummary_Click(object sender, RoutedEventArgs e)
        {
            this.bindingSummary("Memory Summary");
        }

        private void btnNetworkSummary_Click(object sender, RoutedEventArgs e)
        {
            this.bindingSummary("Network Summary");
        }

        private void btnProcessorSummary_Click(object sender, RoutedEventArgs e)
        {
            this.bindingSummary("Processor Summary");
        }

        private void btnReplicationSummary_Click(object sender, RoutedEventArgs e)
        {
            this.bindingSummary("Replication Summary");
        }

        private void btnCurrentStatusSummary_Click(object sender, RoutedEventArgs e)
        {
            this.bindingSummary("CurrentStatus Summary");
        }

        private void btnSnapshotsSummary_Click(object sender, RoutedEventArgs e)
        {
            this.bindingSummary("Snapshots Summary");
        }

        private void btnVirtualHardDiskSummary_Click(object sender, RoutedEventArgs e)
        {
            this.bindingSummary("Virtual Hard Disk Summary");
        }

        private void btnIntegrationServicesSummary_Click(object sender, RoutedEventArgs e)
        {
            this.bindingSummary("Integration Services Summary");
        }

        private void btnDVDDrivesSummary_Click(object sender, RoutedEventArgs e)
        {
            this.bindingSummary("DVD Drives Summary");
        }

        /// <summary>
        /// Builds a tab whose header is the title, two spaces and a closebutton that gets this
        /// window as its IActions, which provides CloseTab. The tab name is the title with spaces
        /// removed, so "Memory Summary" becomes MemorySummary. Setting Name throws on a name that
        /// is not a valid identifier; that is logged and no tab is added.
        /// </summary>
        private void bindingSummary(string summaryName)
        {
            TabItem TabCloseUserControl = new TabItem();
            StackPanel StackPanel = new StackPanel();
            TextBlock TextBlc = new TextBlock();
            closebutton TabCloseControl = new closebutton(this);
            try
            {
                TextBlc.Text = summaryName + "  ";
                StackPanel.Orientation = System.Windows.Controls.Orientation.Horizontal;
                StackPanel.Children.Add(TextBlc);
                StackPanel.Children.Add(TabCloseControl);
                TabCloseUserControl.Name = (summaryName).Replace(" ", "");
                TabCloseUserControl.Visibility = System.Windows.Visibility.Visible;
                TabCloseUserControl.IsSelected = true;
                TabCloseUserControl.Header = StackPanel;
                // Like every tab, this one shows the shared ConnectionHistoryControl rather than a
                // new control, taken over from the tab that held it before.
                System.Windows.Controls.ContentControl previousHolder = LogicalTreeHelper.GetParent(this.ConnectionHistoryControl) as System.Windows.Controls.ContentControl;
                if (previousHolder != null)
                {
                    previousHolder.Content = null;
                }
                TabCloseUserControl.Content = this.ConnectionHistoryControl;
                TabCloseUserControl.VerticalAlignment = VerticalAlignment.Stretch;
                TabCloseUserControl.HorizontalAlignment = System.Windows.HorizontalAlignment.Stretch;
                TabCloseUserControl.VerticalContentAlignment = VerticalAlignment.Stretch;
                TabCloseUserControl.HorizontalContentAlignment = System.Windows.HorizontalAlignment.Stretch;
                tbControl.Items.Add(TabCloseUserControl);
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("mainwindowxaml", "addnewtabitem", ex.Message);
            }
        }
        /// <summary>
        /// Builds the main list tab. The header holds only the title, styled with TextBlockTitle
        /// from the window resources (13 pt, semi-bold), so this tab has no close button in its
        /// header. "List of Connections" gives the name ListofConnections.
        /// </summary>
        private void connectionItems(string title)
        {
            TabItem TabCloseUserControl = new TabItem();
            StackPanel StackPanel = new StackPanel();

            TextBlock TextBlc = new TextBlock();
            closebutton TabCloseControl = new closebutton(this);
            try
            {
                TextBlc.Text = title;
                TextBlc.Style = (Style)this.Resources["TextBlockTitle"];
                StackPanel.Orientation = System.Windows.Controls.Orientation.Horizontal;
                StackPanel.Children.Add(TextBlc);

                TabCloseUserControl.Name = (title).Replace(" ", "");
                TabCloseUserControl.Visibility = System.Windows.Visibility.Visible;
                TabCloseUserControl.IsSelected = true;
                TabCloseUserControl.Header = StackPanel;
                TabCloseUserControl.Content = ConnectionHistoryControl;
                TabCloseUserControl.VerticalAlignment = VerticalAlignment.Stretch;
                TabCloseUserControl.HorizontalAlignment = System.Windows.HorizontalAlignment.Stretch;
                TabCloseUserControl.VerticalContentAlignment = VerticalAlignment.Stretch;
                TabCloseUserControl.HorizontalContentAlignment = System.Windows.HorizontalAlignment.Stretch;
                tbControl.Items.Add(TabCloseUserControl);
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("mainwindowxaml", "connectionitems", ex.Message);
            }
        }
        /// <summary>
        /// Part of IActions for the closebutton headers. If every tab is removed, btnrefresh_Click
        /// rebuilds the list tab.
        /// </summary>
        public void CloseTab(TabItem tabItem)
        {
            tbControl.Items.Remove(tabItem);
        }
        /// <summary>
        /// Copies the selected task. The selection is cast to LoadTileViewDetails, and scheduleType
        /// must equal "interactive" exactly for the flag to be 1. CopyTask is modal, so the list
        /// reloads after it closes. With nothing selected the handler does nothing.
        /// </summary>
        private void btncopyconnection_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (ConnectionHistoryControl.lstDetails.SelectedValue != null)
                {
                    Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait;
                    ConnectionHistory.LoadTileViewDetails objLoadTileViewDetails =
                   (ConnectionHistory.LoadTileViewDetails)ConnectionHistoryControl.lstDetails.SelectedValue;
                    GetXmlDetails xmlDetails = ConnectionHistoryControl.FillDetails(objLoadTileViewDetails.taskName, objLoadTileViewDetails.scheduleType);
                    string taskname = objLoadTileViewDetails.taskName;
                    int IsInteractive = 0;
                    if (objLoadTileViewDetails.scheduleType == "interactive")
                    {
                        IsInteractive = 1;
                    }

                    try
                    {
                        CopyTask ct = new CopyTask(taskname, IsInteractive);
                        ct.ShowDialog();
                        ConnectionHistoryControl.LoadScheduledTasks();
                    }
                    catch (Exception ex)
                    {
                        LogWriter.GetInstance().WriteToLog("ConnectopParent", "toolstripbutton2_click", ex.Message);
                    }
                    Mouse.OverrideCursor = null;
                }
            }
            catch (Exception ex)
            {
                Mouse.OverrideCursor = null;
                LogWriter.GetInstance().WriteToLog("mainwindowxaml", "btncopyconnection_click", ex.Message);
            }
        }

        /// <summary>
        /// Deletes the selected task after a Yes on the confirmation. Scheduled and interactive
        /// tasks keep their files in different places, so the two branches build different paths
        /// before the shared delete at the end.
        /// </summary>
        private void btnDeleteConnectionclick(object sender, RoutedEventArgs e)
        {
            try
            {
                if (ConnectionHistoryControl.lstDetails.SelectedValue != null)
                {
                    Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait;

                    try
                    {
                        ConnectionHistory.LoadTileViewDetails objLoadTileViewDetails =
                       (ConnectionHistory.LoadTileViewDetails)ConnectionHistoryControl.lstDetails.SelectedValue;
                        string taskname = objLoadTileViewDetails.taskName;
                        int IsInteractive = 0;
                        if (objLoadTileViewDetails.scheduleType == "interactive")
                        {
                            IsInteractive = 1;
                        }
                        if (System.Windows.MessageBox.Show("Are you sure you want to delete the selected connection?", "Delete", System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxImage.Exclamation) == System.Windows.MessageBoxResult.Yes)
                        {
                            string TaskSettingsPath = string.Empty;
                            string TaskHistoryPath = string.Empty;
                            // A scheduled task is also removed from the task scheduler.
                            // ScheduleTaskSettings first gets the runner path and the scheduler
                            // identifiers, and a failed delete there is ignored so the folders
                            // below are still removed.
                            if (IsInteractive == 0)
                            {
                                ScheduleTaskSettings.SetScheduleTaskSettings(System.Windows.Forms.Application.StartupPath + "\\EDCTaskRunner.exe");
                                ScheduleTaskSettings.SetScheduleTaskSettings("EDCSCHEDULEMGR.JobScheduler", "EDCScheduleMgrLIB_1286");
                                try
                                {
                                    ScheduleTaskSettings.DeleteScheduleTask(taskname);
                                }
                                catch
                                {
                                }
                                string xmlPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", Product.ProductName, Product.ShortVersion, "Config");
                                if (!System.IO.Directory.Exists(xmlPath))
                                {
                                    System.IO.Directory.CreateDirectory(xmlPath);
                                }
                                string xmlFile = string.Format("{0}\\settings.xml", xmlPath);
                                if (!(System.IO.File.Exists(xmlFile)))
                                {
                                    // With no settings.xml the paths sit under the CommonDocuments
                                    // default. A task named Sales gives ...\TaskSettings\Sales and
                                    // ...\TaskHistory\Sales, two sibling folders.
                                    TaskSettingsPath = string.Format("{0}\\{1}\\{2}\\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), Product.ProductName + Product.ShortVersion, "TaskSettings", taskname);
                                    TaskHistoryPath = string.Format("{0}\\{1}\\{2}\\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), Product.ProductName + Product.ShortVersion, "TaskHistory", taskname);
                                }
                                else
                                {

                                    XDocument xDoc = XDocument.Load(xmlFile);
                                    IEnumerable<XElement> xEle = xDoc.Descendants("AppdataFolder");
                                    foreach (XElement x in xEle)
                                    {
                                        try
                                        {
                                            // With settings.xml, the same two folders sit under
                                            // each AppdataFolder Location, and the last element
                                            // read wins. If no element gives a Location, both
                                            // paths stay empty and nothing is deleted.
                                            TaskSettingsPath = string.Format("{0}\\{1}\\{2}", x.Element("Location").Value, "TaskSettings", taskname);
                                            TaskHistoryPath = string.Format("{0}\\{1}\\{2}", x.Element("Location").Value, "TaskHistory", taskname);
                                        }
                                        catch (Exception ex)
                                        {
                                            LogWriter.GetInstance().WriteToLog("MainWindow", "AppDataFolderRead", ex.Message);
                                        }
                                    }
                                }
                            }
                            else
                            {
                                string xmlPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", Product.ProductName, Product.ShortVersion, "Config");
                                if (!System.IO.Directory.Exists(xmlPath))
                                {
                                    System.IO.Directory.CreateDirectory(xmlPath);
                                }
                                string xmlFile = string.Format("{0}\\settings.xml", xmlPath);
                                if (!(System.IO.File.Exists(xmlFile)))
                                {
                                    // Interactive tasks live under RunnowTasks, and their history
                                    // is a TaskHistory folder inside the task's own folder. For
                                    // Sales, RunnowTasks\Sales\TaskHistory is inside
                                    // RunnowTasks\Sales.
                                    TaskSettingsPath = string.Format("{0}\\{1}\\{2}\\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), Product.ProductName + Product.ShortVersion, "RunnowTasks", taskname);
                                    TaskHistoryPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), Product.ProductName + Product.ShortVersion, "RunnowTasks", taskname, "TaskHistory");
                                }
                                else
                                {
                                    XDocument xDoc = XDocument.Load(xmlFile);
                                    IEnumerable<XElement> xEle = xDoc.Descendants("AppdataFolder");
                                    foreach (XElement x in xEle)
                                    {
                                        try
                                        {
                                            TaskSettingsPath = string.Format("{0}\\{1}\\{2}", x.Element("Location").Value, "RunnowTasks", taskname);
                                            TaskHistoryPath = string.Format("{0}\\{1}\\{2}\\{3}", x.Element("Location").Value, "RunnowTasks", taskname, "TaskHistory");
                                        }
                                        catch (Exception ex)
                                        {
                                            LogWriter.GetInstance().WriteToLog("MainWindow", "AppDataFolderRead", ex.Message);
                                        }
                                    }
                                }
                            }
                            // Each recursive delete is guarded by Exists. For an interactive task
                            // the first delete already removes the nested history folder, so the
                            // second Exists is false.
                            if (System.IO.Directory.Exists(TaskSettingsPath))
                            {
                                System.IO.Directory.Delete(TaskSettingsPath, true);
                            }
                            if (System.IO.Directory.Exists(TaskHistoryPath))
                            {
                                System.IO.Directory.Delete(TaskHistoryPath, true);
                            }
                            // Reloads so the deleted task leaves the list. A No on the
                            // confirmation skips both the delete and the reload.
                            ConnectionHistoryControl.LoadScheduledTasks();
                        }
                    }
                    catch (Exception ex)
                    {
                        LogWriter.GetInstance().WriteToLog("MainWindow", "toolStripButton4_Click", ex.Message);
                    }

                    Mouse.OverrideCursor = null;
                }
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("mainwindowxaml", "btnDeleteConnectionclick", ex.Message);
            }
        }

        /// <summary>
        /// Runs the selected task after confirmation. A scheduled task starts EDCTaskRunner.exe
        /// from the executable's folder as a separate process, with the task name as its argument.
        /// An interactive task runs in a TempTaskRunner window inside this process.
        /// </summary>
        private void btnrunnow_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (ConnectionHistoryControl.lstDetails.SelectedValue != null)
                {

                    try
                    {
                        ConnectionHistory.LoadTileViewDetails objLoadTileViewDetails =
                       (ConnectionHistory.LoadTileViewDetails)ConnectionHistoryControl.lstDetails.SelectedValue;
                        string taskname = objLoadTileViewDetails.taskName;
                        int IsInteractive = 0;
                        if (objLoadTileViewDetails.scheduleType == "interactive")
                        {
                            IsInteractive = 1;
                        }
                        try
                        {
                            if (IsInteractive == 0)
                            {
                                if (System.Windows.MessageBox.Show("Are you sure you want to run the selected connection?", "Run Now", System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxImage.Asterisk) == System.Windows.MessageBoxResult.Yes)
                                {
                                    // Process.Start returns once the runner starts, so the reload
                                    // below shows the list without waiting for the run to finish.
                                    Process p = Process.Start(System.Windows.Forms.Application.StartupPath + "\\EDCTaskRunner.exe", taskname);
                                    this.ConnectionHistoryControl.LoadScheduledTasks();
                                }
                            }
                            else
                            {
                                if (System.Windows.MessageBox.Show("Are you sure you want to run the selected connection?", "Run Now", System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxImage.Asterisk) == System.Windows.MessageBoxResult.Yes)
                                {
                                    ExternalConnector.TempTaskRunner obj = new ExternalConnector.TempTaskRunner(taskname);
                                    // The runner window is shown only if it has not been disposed
                                    // during construction. Show is modeless, so the reload runs at
                                    // once.
                                    if (!obj.IsDisposed)
                                    {
                                        obj.Show();
                                    }
                                    this.ConnectionHistoryControl.LoadScheduledTasks();
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            LogWriter.GetInstance().WriteToLog("MainWindow", "runnowtoolstripmenuitem_click", ex.Message);
                        }
                    }
                    catch (Exception ex)
                    {
                        LogWriter.GetInstance().WriteToLog("MainWindow", "runnowtoolstripmenuitem_click", ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("mainwindowxaml", "btnrunnow_click", ex.Message);
            }
        }

        /// <summary>
        /// Opens the error log with its associated program. The path is the data folder's ErrorLog
        /// subfolder, the same one given to LogWriter at startup, and the file name is the product
        /// name plus ErrorLog.txt. An empty path, or a log not yet written, makes Process.Start
        /// throw, which is logged.
        /// </summary>
        private void btnerrorlog_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                string ErrorLogPath = string.Empty;
                string XmlPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", Product.ProductName, Product.ShortVersion, "Config");
                if (!System.IO.Directory.Exists(XmlPath))
                {
                    System.IO.Directory.CreateDirectory(XmlPath);
                }
                string XmlFile = string.Format("{0}\\settings.xml", XmlPath);
                if (!(System.IO.File.Exists(XmlFile)))
                {
                    ErrorLogPath = string.Format("{0}\\{1}\\{2}\\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), Product.ProductName + Product.ShortVersion, "ErrorLog", Product.ProductName + "ErrorLog.txt");
                }
                else
                {
                    XDocument xDoc = XDocument.Load(XmlFile);
                    IEnumerable<XElement> xEle = xDoc.Descendants("AppdataFolder");
                    foreach (XElement x in xEle)
                    {
                        try
                        {
                            ErrorLogPath = string.Format("{0}\\{1}\\{2}", x.Element("Location").Value, "ErrorLog", Product.ProductName + "ErrorLog.txt");
                        }
                        catch (Exception ex)
                        {
                            LogWriter.GetInstance().WriteToLog("MainWindow", "AppDataFolderRead", ex.Message);
                        }
                    }
                }
                System.Diagnostics.Process.Start(ErrorLogPath);
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("ConnectopParent", "newtoolstripbutton_click", ex.Message);
            }
        }
        /// <summary>
        /// Turns a stored task-type code into display text. btneditconnection_Click compares the
        /// lower-cased result with fixed strings, so any change to these texts must be made there
        /// as well. Every code not listed, including null, maps to the message-folders text.
        /// </summary>
        public string GetTaskType(string xmlType)
        {
            if (xmlType == "dbtosp")
            {
                return "Data Source to SharePoint";
            }
            else if (xmlType == "sptodb")
            {
                return "SharePoint to Data Source";
            }
            else if (xmlType == "dbtosplibrary")
            {
                return "Data Source to SharePoint Library";
            }
            else if (xmlType == "extosp")
            {
                return "Exchange to SharePoint";
            }
            else
            {
                return "Message Folders to SharePoint";
            }
        }
        /// <summary>
        /// Edits the selected task. FillDetails reads the stored details, whose TaskType code goes
        /// through GetTaskType and is compared in lower case to choose the editor. Each editor gets
        /// the task name, true and the interactive flag, against the new-task shape of an empty
        /// name, false and 0.
        /// </summary>
        private void btneditconnection_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (ConnectionHistoryControl.lstDetails.SelectedValue != null)
                {
                    ConnectionHistory.LoadTileViewDetails objLoadTileViewDetails =
                        (ConnectionHistory.LoadTileViewDetails)ConnectionHistoryControl.lstDetails.SelectedValue;
                    GetXmlDetails xmlDetails = ConnectionHistoryControl.FillDetails(objLoadTileViewDetails.taskName, objLoadTileViewDetails.scheduleType);
                    string taskname = objLoadTileViewDetails.taskName;
                    int IsInteractive = 0;
                    if (objLoadTileViewDetails.scheduleType == "interactive")
                    {
                        IsInteractive = 1;
                    }
                    // The wait cursor is set only after FillDetails has run. The inner catch makes
                    // sure the cursor reset below still runs when an editor fails.
                    Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait;
                    try
                    {
                        string tasktype = GetTaskType(xmlDetails.TaskType);
                        if (tasktype.ToLower() == "data source to sharepoint")
                        {
                            frmSPDetails dbfrm = new frmSPDetails(taskname, true, IsInteractive);
                            dbfrm.StartPosition = FormStartPosition.CenterScreen;
                            dbfrm.ShowDialog();
                        }
                        else if (tasktype.ToLower() == "sharepoint to data source")
                        {
                            SPToDataSource spfrm = new SPToDataSource(taskname, true, IsInteractive);
                            spfrm.StartPosition = FormStartPosition.CenterScreen;
                            spfrm.ShowDialog();
                        }
                        else if (tasktype.ToLower() == "data source to sharepoint library")
                        {
                            DBtoSPLibrary dbToSplibrary = new DBtoSPLibrary(taskname, true, IsInteractive);
                            dbToSplibrary.StartPosition = FormStartPosition.CenterScreen;
                            dbToSplibrary.ShowDialog();
                        }
                        else if (tasktype.ToLower() == "exchange to sharepoint")
                        {
                            ExchangeConnector ExchangeForm = new ExchangeConnector(taskname, true, IsInteractive, "publicfolders");
                            ExchangeForm.StartPosition = FormStartPosition.CenterScreen;
                            ExchangeForm.ShowDialog();
                        }
                        else
                        {
                            ExchangeConnector ExchangeForm = new ExchangeConnector(taskname, true, IsInteractive, "messagefolders");
                            ExchangeForm.StartPosition = FormStartPosition.CenterScreen;
                            ExchangeForm.ShowDialog();
                        }
                        this.ConnectionHistoryControl.LoadScheduledTasks();
                    }
                    catch (Exception ex)
                    {
                        LogWriter.GetInstance().WriteToLog("MainWindow", "EditTask_Click", ex.Message);
                    }
                    Mouse.OverrideCursor = null;
                }
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("mainwindowxaml", "btneditconnection_click", ex.Message);
            }
        }

        /// <summary>
        /// With every tab closed, the list tab is rebuilt around the shared control. Otherwise the
        /// existing control reloads its tasks in place.
        /// </summary>
        private void btnrefresh_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait;
                if (tbControl.Items.Count == 0)
                {
                    connectionItems("List of Connections");
                }
                else
                {
                    this.ConnectionHistoryControl.LoadScheduledTasks();
                }
                Mouse.OverrideCursor = null;
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("mainwindowxaml", "btnrefresh_click", ex.Message);
            }
        }

        private void Window_Initialized(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Activation callback from LicenseHelper. The cast to Product.EvalTypeEnum relies on
        /// LicenseHelper.LicenseType using the same underlying numbers. Only Eval and Std are
        /// logged; the bool argument and the static Product fields are not changed here.
        /// </summary>
        private static void LicenseActivated(LicenseHelper.LicenseType a, bool b)
        {
            try
            {
                Product.EvalTypeEnum evalType = (Product.EvalTypeEnum)a;

                if (evalType == Product.EvalTypeEnum.Eval || evalType == Product.EvalTypeEnum.Std)
                {
                    LogWriter.GetInstance().WriteToLog("MainWindow", "OnLicenseActivated", "New document limit was set");
                }
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("MainWindow", "OnLicenseActivated", ex.Message);
            }
        }
        /// <summary>
        /// Callback from LicenseHelper when the user picks a new data folder. On Yes it copies the
        /// whole old folder tree to the new one, then rewrites settings.xml. On No, nothing is
        /// copied and settings.xml stays as it was, so every later lookup still uses the old
        /// folder.
        /// </summary>
        private static void AppDataFolderChange(string oldPath, string Newpath)
        {
            try
            {
                if (System.Windows.MessageBox.Show("Do you want to copy all the application and configuration setings to the new folder location?", "Application Data",
                                        System.Windows.MessageBoxButton.YesNo,
                                        System.Windows.MessageBoxImage.Question) == System.Windows.MessageBoxResult.Yes)
                {
                    string XmlPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", Product.ProductName, Product.ShortVersion, "Config");
                    if (!System.IO.Directory.Exists(XmlPath))
                    {
                        System.IO.Directory.CreateDirectory(XmlPath);
                    }
                    string XmlFile = string.Format("{0}\\settings.xml", XmlPath);
                    // Copy logs its own failures and does not throw, so settings.xml is rewritten
                    // even when part of the copy fails.
                    Copy(oldPath, Newpath);
                    // DataTable.WriteXml with a table named AppdataFolder writes one AppdataFolder
                    // element holding Location under a DocumentElement root, which is what the
                    // readers' Descendants("AppdataFolder") and Element("Location") expect. For
                    // Newpath D:\EDCData, a later delete of scheduled task Sales targets
                    // D:\EDCData\TaskSettings\Sales.
                    DataTable dt = new DataTable("AppdataFolder");
                    dt.Columns.Add("Location");
                    DataRow dr = dt.NewRow();
                    dr["Location"] = Newpath;
                    dt.Rows.Add(dr);
                    // WriteXml overwrites the whole file, so only the new Location is kept.
                    dt.WriteXml(XmlFile);
                }
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("MainWindow", "OnAppDataFolderChange", ex.Message);
            }
        }

        /// <summary>
        /// Builds DirectoryInfo objects for both paths and starts the recursive copy. An invalid
        /// path makes the constructor throw, which is logged here rather than passed to the caller.
        /// </summary>
        public static void Copy(string sourceDirectory, string targetDirectory)
        {
            try
            {
                DirectoryInfo diSource = new DirectoryInfo(sourceDirectory);
                DirectoryInfo diTarget = new DirectoryInfo(targetDirectory);
                CopyAll(diSource, diTarget);
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("mainwindowxaml", "copy", ex.Message);
            }
        }
        /// <summary>
        /// Copies recursively, depth first, creating the target when absent and overwriting
        /// existing files. A failed file copy ends this folder's pass through the outer catch. Each
        /// subfolder has its own try, so a failing subtree is logged and its siblings are still
        /// copied.
        /// </summary>
        public static void CopyAll(DirectoryInfo source, DirectoryInfo target)
        {
            try
            {
                if (!Directory.Exists(target.FullName))
                {
                    Directory.CreateDirectory(target.FullName);
                }

                foreach (FileInfo fi in source.GetFiles())
                {
                    fi.CopyTo(Path.Combine(target.ToString(), fi.Name), true);
                }

                foreach (DirectoryInfo diSourceSubDir in source.GetDirectories())
                {
                    try
                    {
                        // CreateSubdirectory returns the folder even when it already exists, so
                        // copying into a folder that already holds part of the tree works.
                        DirectoryInfo nextTargetSubDir = target.CreateSubdirectory(diSourceSubDir.Name);
                        CopyAll(diSourceSubDir, nextTargetSubDir);
                    }
                    catch (Exception ex)
                    {
                        LogWriter.GetInstance().WriteToLog("mainwindowxaml", "copyall_foreach", ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("mainwindowxaml", "copyall", ex.Message);

            }
        }

        /// <summary>
        /// Reruns the folder lookup and license query like the About EDC branch of
        /// listmenu_SelectionChanged. Like startup, it initializes license settings only for
        /// non-Std types, but passes false as the second argument.
        /// </summary>
        private void btnAbout_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                string AppDataPath = string.Empty;
                string XmlPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", Product.ProductName, Product.ShortVersion, "Config");
                if (!System.IO.Directory.Exists(XmlPath))
                {
                    System.IO.Directory.CreateDirectory(XmlPath);
                }
                string XmlFile = string.Format("{0}\\settings.xml", XmlPath);
                if (!(System.IO.File.Exists(XmlFile)))
                {
                    AppDataPath = string.Format("{0}\\{1}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), Product.ProductName + Product.ShortVersion);
                }
                else
                {

                    XDocument xDoc = XDocument.Load(XmlFile);
                    IEnumerable<XElement> xEle = xDoc.Descendants("AppdataFolder");
                    foreach (XElement x in xEle)
                    {
                        try
                        {
                            AppDataPath = x.Element("Location").Value;
                        }
                        catch (Exception ex)
                        {
                            LogWriter.GetInstance().WriteToLog("MainWindow", "AppDataFolderRead", ex.Message);
                        }
                    }
                }
                string AppDataDirectory = string.Format("{0}\\{1}\\{2}\\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", Product.ProductName, Product.ShortVersion);
                LicenseHelper l = new LicenseHelper();
                l.RegistryPath = AppDataDirectory;
                l.LibraryName = Product.FullName;
                l.ProductName = "EDC";
                l.ProductVersion = Product.Version;
                l.CopyRight = Product.CopyRight;
                Int32 ProductEvalType = l.LicenseActivationPeriodInDays("EDC", Product.Version, 1);
                Product.EvalType = (Product.EvalTypeEnum)ProductEvalType;
                Product.isEvalPeriodExpired = l.IsEvalPeriodExpired();
                Product.isEvalPeriodStarted = l.isEvalPeriodStarted();

                ExternalConnector.Form1 modal = new ExternalConnector.Form1();
                System.Drawing.Image showImg = modal.showImgList();
                if (Product.EvalType != Product.EvalTypeEnum.Std)
                {
                    l.InitializeLicenseSettings(null, false, showImg, System.Windows.Forms.Application.StartupPath,
                                               AppDataDirectory, AppDataPath, Product.ProductName + Product.ShortVersion, false, AppDataFolderChange, LicenseActivated, ProductUpgrade);
                }
                LogWriter.GetInstance().WriteToLog("MainWindow", "form_load", "Initialized");
                if (Product.isEvalPeriodExpired || Product.EvalType == Product.EvalTypeEnum.Unlicensed)
                {
                    this.Close();
                }
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("mainwindowxaml", "btnAbout_Click", ex.Message);
            }
        }

        /// <summary>
        /// Opens the same help file as btnhelpfile_Click, with the same logging when it cannot be
        /// opened.
        /// </summary>
        private void Button_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                System.Diagnostics.Process.Start(System.Windows.Forms.Application.StartupPath + "\\ExternalDataConnector.chm");
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog("MainWindow", "HelpfileLaunch", ex.Message);
            }
        }
    }
}
