using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Diagnostics;
using Microsoft.Win32;
using ExternalConnector;
using System.Security.Principal;
using System.Data.SqlClient;
using System.Data.OracleClient;
using System.Data.Odbc;
using System.Web.Services;
using System.Net;
using System.Data.OleDb;
using ExchangeMailExtractor;
using Microsoft.SharePoint.Client;
using System.Security.Cryptography;
using Pelvera.Windows.Application;
using System.Resources;
using Microsoft.Exchange.WebServices.Data;
using Microsoft.SharePoint.Client.Taxonomy;


namespace TaskRunner
{
	public partial class frmTaskRunner : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components = null;




	

		List<ExchangeFolderMapping> FolderMapping_obj = new List<ExchangeFolderMapping>();

		List<ExchangeItemMapping> ItemMapping_obj = new List<ExchangeItemMapping>();

		List<string> FolderMpngKeyList = new List<string>();


		List<ColumnMapping> ColMappingList_obj = new List<ColumnMapping>();

		List<ColumnMappingDetails> ColMappingDetailList_obj = new List<ColumnMappingDetails>();

		List<RecipientDetails> lstRecip = new List<RecipientDetails>();

		TaskXmlDetails taskXmlDetails { get { return objTaskXmlDetails; } }

		Stopwatch stopwatch = new Stopwatch();

		DateTime initTime = DateTime.Now;

		TimeSpan TotalElapsedTime = new TimeSpan();

		TimeSpan TimeSpent = new TimeSpan();

		string taskStatusMessage = "";
		string lastAttemptTime = "";

		List<string> MappedColNames_SP = new List<string>();

		string logginNameOracletoML = "";
		string passwordOracletoML = "";

		string dsnSyllabusPlus = "";

		SqlConnection conn;
		OracleConnection Orclcon;
		OdbcConnection odbConn;

		int taskRun;

	}
}
