using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Net;
using System.Data.SqlClient;
using System.Data.OracleClient;
using System.Data.Odbc;
using System.DirectoryServices;
using System.Diagnostics;
using Microsoft.VisualBasic.FileIO;
using System.Security.Principal;
using System.Web;
using System.Web.Services;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using System.Resources;
using OC = ExternalConnector.SitesSvc;
using UG = ExternalConnector.UsersnGroupsSvc;
using System.Security.Cryptography;
using ExchangeMailExtractor;
using System.Management.Automation;
using System.Management.Automation.Runspaces;
using System.Timers;
using System.Drawing.Imaging;
using System.ServiceModel.Channels;
using Microsoft.Exchange.WebServices.Data;
using System.Runtime.Serialization.Json;
using Microsoft.IdentityModel.Web;
using System.Net.NetworkInformation;
using System.Security.Cryptography.X509Certificates;
using Microsoft.IdentityModel;

namespace ExternalConnector
{
    public partial class TempTaskRunner : System.Windows.Forms.Form
    {
        public ExchangeService Service;
        public CookieCollection coll = new CookieCollection();
        public CookieCollection srcCollection = new CookieCollection();
        private List<ColumnMapping> colsMapList = new List<ColumnMapping>();
        public string ModuleName = "";
        private List<ColumnMappingDetails> colDetails = new List<ColumnMappingDetails>();

        public string RecurrData = "";
        public int calEventType = 1;

        private List<ExchangeFolderMapping> foldersMapping = new List<ExchangeFolderMapping>();
        private List<ExchangeItemMapping> itemsMapping = new List<ExchangeItemMapping>();

        private List<RecipientDetails> recipients = new List<RecipientDetails>();

        List<string> RangeReference = new List<string>();

        GetXmlDetails getXmldata = new GetXmlDetails();

        Stopwatch stopWatch = new Stopwatch();
        DateTime jobstartTime = DateTime.Now;
        TimeSpan ts = TimeSpan.Zero;
        TimeSpan tsTotal = TimeSpan.Zero;
        string fiedInternalName = "";
        string LookUp_InternalName = "";
        public string _TaskName;
        string fieldName;

        private SqlConnection ADOConn;
        OracleConnection ADOConn_Oracle;
        OdbcConnection ADOConn_FileHelper;
        int userProfileCount = 0;

        private IContainer components;
    }
}
