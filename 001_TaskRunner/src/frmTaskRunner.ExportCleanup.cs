using System;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using ExchangeMailExtractor;
using System.Web;
using System.Net.Mail;
using System.Xml.Linq;
using ExternalConnector;
using System.Net.NetworkInformation;
using System.Data.SqlClient;

namespace TaskRunner {
    public partial class frmTaskRunner : Form {
        private void DeleteExportFolderItems() {
            try {
                string appdatafolder = string.Empty;
                string xmlPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}",
                Environment.GetFolderPath
                    (Environment.SpecialFolder.CommonApplicationData),
                    "Pelvera",
                    "ExternalDataConnector",
                    "2x",
                    "Config");

                if (!Directory.Exists(xmlPath)) {
                    Directory.CreateDirectory(xmlPath);
                }

                var xmlFile = string.Format("{0}\\settings.xml",
                    xmlPath);

                if(!System.IO.File.Exists(xmlFile)) {
                    appdatafolder = string.Format("{0}\\{1}\\{2}",
                                                System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDocuments),
                                                "ExternalDataConnector2x",
                                                "Export");
                } else {
                    var elements = XDocument.Load(xmlFile);
                    var connection = elements.Descendants("AppdataFolder");

                    foreach (var item in connection) {
                        try {
                            appdatafolder = string.Format("{0}\\{1}",
                                                item.Element("Location").Value,
                                                "Export");
                        } catch (Exception ex) {
                            ExportService.GetClientSilverlightService().WriteToLog
                                ("PublishFile", "AppDataFolderRead", ex.Message);
                        }
                    }
                }

                if (System.IO.Directory.Exists(appdatafolder)) {
                    DirectoryInfo di = new DirectoryInfo(appdatafolder);
                    foreach (FileInfo file in di.GetFiles())
                        try {
                            file.Delete();
                        } catch (Exception ex) {
                            ExportService.GetClientSilverlightService().ErrorLogPath = string.Concat(logFolder, "\\ErrorLog");
                            ExportService.GetClientSilverlightService().WriteToLog("taskrunnerform",
                                    "DeleteExportFolderItems_foreach", ex.Message);
                        }
                }
            } catch (Exception ex) {
                ExportService.GetClientSilverlightService().ErrorLogPath = string.Concat(logFolder, "\\ErrorLog");
                ExportService.GetClientSilverlightService().WriteToLog("taskrunnerform",
                                "DeleteExportFolderItems", ex.Message);
            }
        }
        }
}
