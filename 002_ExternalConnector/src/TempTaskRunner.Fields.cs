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
using System.Security.Cryptography;
using ExchangeMailExtractor;
using System.Management.Automation;
using System.Management.Automation.Runspaces;
using System.Timers;
using System.Drawing.Imaging;
using System.ServiceModel.Channels;
using Microsoft.Exchange.WebServices.Data;
using System.Runtime.Serialization.Json;
using System.Net.NetworkInformation;
using System.Security.Cryptography.X509Certificates;

namespace ExternalConnector
{
    public partial class TempTaskRunner : System.Windows.Forms.Form
    {
        private List<ColumnMapping> colsMapList = new List<ColumnMapping>();
        private List<ColumnMappingDetails> colDetails = new List<ColumnMappingDetails>();


        private List<ExchangeFolderMapping> foldersMapping = new List<ExchangeFolderMapping>();
        private List<ExchangeItemMapping> itemsMapping = new List<ExchangeItemMapping>();


        List<string> RangeReference = new List<string>();

        GetXmlDetails getXmldata = new GetXmlDetails();

        Stopwatch stopWatch = new Stopwatch();
        DateTime jobstartTime = DateTime.Now;
        TimeSpan ts = TimeSpan.Zero;
        TimeSpan tsTotal = TimeSpan.Zero;
        string fiedInternalName = "";
        string LookUp_InternalName = "";
        string fieldName;

        private SqlConnection ADOConn;
        OracleConnection ADOConn_Oracle;
        OdbcConnection ADOConn_FileHelper;
        int userProfileCount = 0;

        private IContainer components;
    }
}
