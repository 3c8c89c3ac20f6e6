using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Linq;
using System.Net;
using System.Threading;
using System.Windows.Forms;

using Microsoft.SharePoint.Client;
using System.Reflection;

using Microsoft.Win32;

using System.Globalization;
using ExternalConnector;
using System.Net.Mail;

namespace TaskRunner
{
    public partial class frmTaskRunner : System.Windows.Forms.Form
    {
        #region db to sp

        public void RunSPtoDB(List<ColumnMapping> mappingDetails, TaskXmlDetails xmlDetails)
        {
            GetSharePointToDataBaseData(mappingDetails, xmlDetails);
        }
        #endregion


        #region Pull Data

        public DataTable PullData(string connString, string selectStatement, TaskXmlDetails xmlDetails)
        {
            DataTable dt = new DataTable();
            try
            {
                if (xmlDetails.DataSourceProvider == 0) // 0 : MSSQL
                {
                    using (SqlConnection MyConnection = new SqlConnection(connString))
                    {
                        SqlCommand myCommand = new SqlCommand(selectStatement, MyConnection);
                        MyConnection.Open();
                        using (SqlDataAdapter da = new SqlDataAdapter(myCommand))
                        {
                            da.Fill(dt);
                            MyConnection.Close();
                            da.Dispose();
                        }
                    }
                }
                else if (xmlDetails.DataSourceProvider == 1)//1: ORACLE
                {
                    using (System.Data.OracleClient.OracleConnection MyConnection = new System.Data.OracleClient.OracleConnection(connString))
                    {
                        System.Data.OracleClient.OracleCommand myCommand = new System.Data.OracleClient.OracleCommand(selectStatement, MyConnection);
                        MyConnection.Open();
                        using (System.Data.OracleClient.OracleDataAdapter da = new System.Data.OracleClient.OracleDataAdapter(myCommand))
                        {
                            da.Fill(dt);
                            MyConnection.Close();
                            da.Dispose();
                        }
                    }
                }
                else if (xmlDetails.DataSourceProvider == 5) //5: ODBC
                {
                    using (System.Data.Odbc.OdbcConnection MyConnection = new System.Data.Odbc.OdbcConnection(connString))
                    {
                        System.Data.Odbc.OdbcCommand myCommand = new System.Data.Odbc.OdbcCommand(selectStatement, MyConnection);
                        MyConnection.Open();
                        using (System.Data.Odbc.OdbcDataAdapter da = new System.Data.Odbc.OdbcDataAdapter(myCommand))
                        {
                            da.Fill(dt);
                            MyConnection.Close();
                            da.Dispose();
                        }
                    }
                }
                else if (xmlDetails.DataSourceProvider == 4)
                {
                    using (System.Data.Odbc.OdbcConnection MyConnection = new System.Data.Odbc.OdbcConnection(connString))
                    {
                        System.Data.Odbc.OdbcCommand myCommand = new System.Data.Odbc.OdbcCommand(selectStatement, MyConnection);
                        MyConnection.Open();
                        using (System.Data.Odbc.OdbcDataAdapter da = new System.Data.Odbc.OdbcDataAdapter(myCommand))
                        {
                            da.Fill(dt);
                            MyConnection.Close();
                            da.Dispose();
                        }
                    }
                }
                else if (xmlDetails.DataSourceProvider == 2)// 2: CSV
                {
                    CsvToTable csv = new CsvToTable();
                    dt = csv.csvImport(xmlDetails.DataSource);
                }
                else if (xmlDetails.DataSourceProvider == 3)//3: XLS
                {
                    XlsxToTable ft = new XlsxToTable();
                    dt = ft.xlsUpdate(xmlDetails.DataSource);
                }
            }
            catch (Exception ex)
            {
                #region Write in Log file
                
                eDivision.ErrorLogPath = logFolder + "\\ErrorLog";
                eDivision.WriteToLog("PullData", "PullData()", ex.Message);
                #endregion
            }

            return dt;
        }
        #endregion




        #region Convert value to field type

        public object ConvertValueToFieldType(ClientContext context, List lst, Field field, string fieldValue, ListItem item, TaskXmlDetails xmlDetails)
        {
            object obj = fieldValue.Trim();

          

            try
            {
                switch (field.FieldTypeKind)
                {                    

                    case FieldType.DateTime:
                        DateTime dateValue = DateTime.Now;
                        if (DateTime.TryParse(fieldValue.Trim(), out dateValue))
                        {
                            obj = dateValue;
                        }
                        break;

                    case FieldType.Integer:
                        int number = 0;
                        if (int.TryParse(fieldValue.Trim(), out number)) obj = number;
                        break;

                    case FieldType.Currency:
                        string fieldValCurrency = GetCurrencyValue(lst.Id, context, field.InternalName, fieldValue.Trim());
                        double currdVal = 0;

                        if (fieldValCurrency != null)
                        {
                            currdVal = Double.Parse(fieldValCurrency);
                        }
                        obj = currdVal;
                        break;

                    case FieldType.User:
                        {
                            FieldUserValue[] up = GetUserObject(fieldValue.Trim(), context);
                            obj = up;
                            break;
                        }                        

                    case FieldType.Recurrence:
                        {
                            obj = fieldValue.Trim();
                            if (fieldValue.Trim().ToLower() == "true")
                            {
                                item["RecurrenceData"] = RecurrData;
                                item["EventType"] = calEventType;
                            }
                            break;
                        }

                    case FieldType.Choice:
                        {
                            obj = GetChoiceObject(lst.Id, context, field.InternalName, fieldValue.Trim());
                            break;
                        }

                    case FieldType.Lookup:
                        {
                            obj = GetLookupValue(field, lst.Id, context, field.InternalName, fieldValue.Trim());
                            break;
                        }

                    case FieldType.MultiChoice:
                        {
                            obj = GetMultiChoiceobject(lst.Id, context, field.InternalName, fieldValue.Trim());
                            break;
                        }

                    case FieldType.Number:
                        {
                            string fieldVal = GetNumberValue(lst.Id, context, field.InternalName, fieldValue.Trim());
                            double dVal = 0;

                            if (fieldVal != null)
                            {
                                dVal = Double.Parse(fieldVal);
                            }
                            obj = dVal;
                            break;
                        }
                    case FieldType.Boolean:
                        {
                            if (String.Equals(fieldValue.Trim().ToLower(), "yes"))
                            {
                                obj = "True";
                            }
                            else if (String.Equals(fieldValue.Trim().ToLower(), "no"))
                            {
                                obj = "False";
                            }
                            break;
                        }

                    case FieldType.Invalid:
                        {
                            if (field.TypeAsString == "BusinessData")
                            {
                                obj = fieldValue.Trim();
                            }
                            else if (string.Equals(field.TypeAsString, "TaxonomyFieldType"))
                            {
                                obj = GetTaxonomyFieldValueSingle(lst.Id, field.InternalName, fieldValue.Trim(), xmlDetails);
                            }
                            break;
                        }

                    default:
                        {
                            obj = fieldValue.Trim();
                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                
                eDivision.ErrorLogPath = logFolder + "\\ErrorLog";
                eDivision.WriteToLog("ConvertValueToFieldType", "ConvertValueToFieldType()", ex.Message + " Field: " + field.Title);
            }
            return obj;
        }

        private string GetNumberValue(Guid listId, ClientContext clientContext, string fieldInternalName, string value)
        {
            string fieldVal = null;
            try
            {
                IEnumerable<FieldDetails> fd = from field in FieldDetailList.Cast<FieldDetails>()
                                               where field.FldInternalName == fieldInternalName
                                               select field;
                if (fd.ToList().Count > 0)
                {
                    double minValue = fd.ToList()[0].FldMinValue;
                    double maxValue = fd.ToList()[0].FldMaxValue;
                    double val = double.Parse(value);

                    if (val < minValue || val > maxValue)
                    {
                        fieldVal = null;
                    }
                    else
                    {
                        fieldVal = val.ToString();
                    }
                }
                else
                {
                    fieldVal = double.Parse(value).ToString();
                }

            }
            catch (Exception ex)
            {
                
                eDivision.ErrorLogPath = logFolder + "\\ErrorLog";
                eDivision.WriteToLog("GetNumberValue", "GetNumberValue()", ex.Message);
            }
            return fieldVal;
        }
        private FieldUserValue[] GetUserObject(string value, ClientContext clientContext)
        {
            List<FieldUserValue> up = new List<FieldUserValue>();
            try
            {
                string[] userValue = value.Split(';');
                foreach (string user in userValue)
                {
                    try
                    {
                        User userObj = clientContext.Web.EnsureUser(user);
                        if (userObj != null)
                        {
                            FieldUserValue fuv = new FieldUserValue();
                            clientContext.Load(userObj, u => u.Id);
                            clientContext.ExecuteQuery();
                            fuv.LookupId = userObj.Id;
                            up.Add(fuv);
                        }
                    }
                    catch (Exception innerException)
                    {
                        
                        eDivision.ErrorLogPath = logFolder + "\\ErrorLog";
                        eDivision.WriteToLog("GetUserObject", "GetUserObject()", innerException.Message + " UserObject: " + user);
                    }
                }
            }
            catch (Exception ex)
            {
                
                eDivision.ErrorLogPath = logFolder + "\\ErrorLog";
                eDivision.WriteToLog("GetUserObject", "GetUserObject()", ex.Message);
            }
            return up.ToArray();
        }
        private string GetCurrencyValue(Guid listId, ClientContext clientContext, string fieldInternalName, string value)
        {
            string fieldVal = null;
            try
            {
                IEnumerable<CurrencyFieldDetails> fd = from field in CurrencyFieldDetailList.Cast<CurrencyFieldDetails>()
                                                       where field.FldInternalName == fieldInternalName
                                                       select field;
                if (fd.ToList().Count > 0)
                {
                    double minValue = fd.ToList()[0].FldMinValue;
                    double maxValue = fd.ToList()[0].FldMaxValue;
                    double val = double.Parse(value);

                    if (val < minValue || val > maxValue)
                    {
                        fieldVal = null;
                    }
                    else
                    {
                        fieldVal = val.ToString();
                    }
                }
              
            }
            catch (Exception ex)
            {
                
                eDivision.ErrorLogPath = logFolder + "\\ErrorLog";
                eDivision.WriteToLog("GetCurrencyValue", "GetCurrencyValue()", ex.Message);
            }
            return fieldVal;
        }
        private string userobject(string value, ClientContext clientContext)
        {
            try
            {
                Web web = clientContext.Web;

                if (value.Contains(';'))
                {
                    string[] userValue = value.Split(';');
                    value = "";
                    foreach (string user in userValue)
                    {
                        User ensuredUser = web.EnsureUser(user);
                        clientContext.Load(ensuredUser, u => u.LoginName);
                        clientContext.ExecuteQuery();
                        value = value + ensuredUser.LoginName + ";";
                    }
                }
                else
                {
                    User ensuredUser = web.EnsureUser(value);
                    clientContext.Load(ensuredUser, u => u.LoginName);
                    clientContext.ExecuteQuery();
                    value = ensuredUser.LoginName + ";";
                }
            }
            catch (Exception ex)
            {
                
                eDivision.ErrorLogPath = logFolder + "\\ErrorLog";
                eDivision.WriteToLog("userobject", "userobject()", ex.Message);
            }
            return value;
        }
        private string GetChoiceObject(Guid listId, ClientContext clientContext, string fieldInternalName, string value)
        {
            string choiceVal = null;
            try
            {
                List<string> fchoices = new List<string>();

                IEnumerable<FieldChoicesList> fcl = from fc in FldChoicesList.Cast<FieldChoicesList>()
                                                    where fc.FldInternalName == fieldInternalName
                                                    select fc;
                if (fcl.ToList().Count > 0)
                {
                    string[] str = fcl.ToList()[0].FldChoices;
                    foreach (string ch in str)
                    {
                        fchoices.Add(ch);
                    }

                    if (fchoices.Contains(value))
                        choiceVal = value;
                    else
                        choiceVal = null;
                }

            }
            catch (Exception ex)
            {
                
                eDivision.ErrorLogPath = logFolder + "\\ErrorLog";
                eDivision.WriteToLog("GetChoiceObject", "GetChoiceObject()", ex.Message);
            }
            return choiceVal;
        }
        private string[] GetMultiChoiceobject(Guid listId, ClientContext clientContext, string fieldInternalName, string value)
        {
            List<string> mcvalues = new List<string>();
            try
            {
                string[] arrayOfValues = null;
                if (value.Contains(";"))
                {
                    arrayOfValues = value.Split(';');
                }
                else if (value.Contains(","))
                {
                    arrayOfValues = value.Split(',');
                }

                List<string> fchoices = new List<string>();

                IEnumerable<FieldChoicesList> fcl = from fc in FldChoicesList.Cast<FieldChoicesList>()
                                                    where fc.FldInternalName == fieldInternalName
                                                    select fc;

                if (fcl.ToList().Count > 0)
                {
                    string[] str = fcl.ToList()[0].FldChoices;

                    foreach (string ch in str)
                    {
                        fchoices.Add(ch);
                    }                    
                    if ((arrayOfValues != null))
                    {
                        foreach (var str1 in arrayOfValues)
                        {
                            if (fchoices.Contains(str1.Trim()))
                            {
                                mcvalues.Add(str1.Trim());
                            }
                        }
                    }
                    else
                    {
                        if (fchoices.Contains(value))
                            mcvalues.Add(value);
                    }
                }
            }

            catch (Exception ex)
            {
                
                eDivision.ErrorLogPath = logFolder + "\\ErrorLog";
                eDivision.WriteToLog("GetMultiCHoiceobject", "GetMultiChoiceObject()", ex.Message);
            }
            return mcvalues.ToArray();
        }

        #endregion


        #region Sharepoint Programatic login


        public static CookieCollection GetAuthenticatedCookies(string targetSiteUrl, string loginPageUrl, System.Windows.Forms.Form parentWindow, bool isSecondAttempt)
        {
            using (ClaimsWebAuth cw = new ClaimsWebAuth(targetSiteUrl, loginPageUrl))
            {
                // Show authentication dialog
                if (parentWindow == null)
                {
                    cookieContainer = cw.Show(isSecondAttempt);
                }
                else
                {
                    cookieContainer = cw.Show(parentWindow, isSecondAttempt);
                }
                cookieString = cw.CookieString;
            }
            return cookieContainer;
        }



        /// <summary>
        /// Generate a ClientContext for accessing a target site using a security token when available.
        /// </summary>
        /// <param name="targetSiteUrl">Current site that is authenticated within. All connections are safe and will be checked based on page url.</param>
        /// <returns></returns>
        public static ClientContext GetAuthenticatedContext(string targetSiteUrl)
        {
            if (cookieContainer == null)
            {
                return null;
            }
            else
            {
                var context = new ClientContext(targetSiteUrl);
                try
                {
                    context.ExecutingWebRequest += (object sender, WebRequestEventArgs e) =>
                    {

                        e.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                        e.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                        foreach (Cookie cookieData in cookieContainer)
                        {
                            e.WebRequestExecutor.WebRequest.CookieContainer.Add(cookieData);
                        }
                    };
                }
                catch
                {
                    if (context != null) { context.Dispose(); }
                    throw;
                }
                return context;
            }
        }
        public static CookieCollection GetAuthenticatedCookies(string url)
        {
            using (ClaimsWebAuth cw = new ClaimsWebAuth())
            {
                // This will popup the login dialog.
                cookieContainer = cw.ExtractAuthCookiesFromUrl(url);
                cookieString = cw.CookieString;
            }
            return cookieContainer;
        }
        /// <summary>
        /// Raw cookie data from the Auth library. You should not need this directly.
        /// </summary>
        public static string CookieString
        {
            get
            {
                return cookieString;
            }
        }


        #endregion

        #region Background worker events

        /// <summary>
        /// Do task
        /// </summary>
        private void bgWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                if (xmlDetails.TaskType == "dbtosp")
                {
                    if (xmlDetails.DataSourceProvider != 6)//Department or Business Area
                    {
                        RunScheduledOperation(mappingDetailsDB, xmlDetails);
                        bgWorker.ReportProgress(100);
                    }
                    else
                    {
                        SyncBusinessAreaWithDepartment(mappingDetailsDB, xmlDetails);
                        bgWorker.ReportProgress(100);
                    }
                }
                else if (xmlDetails.TaskType.ToLower() == "sptodb")
                {
                    RunSPtoDB(mappingDetailsDB, xmlDetails);
                    bgWorker.ReportProgress(100);
                }
                else if (xmlDetails.TaskType.ToLower() == "dbtosplibrary")
                {
                    RunScheduledLibraryOperation(mappingDetailsDB, xmlDetails);
                    bgWorker.ReportProgress(100);
                }
                else if (xmlDetails.TaskType.ToLower() == "extosp" || xmlDetails.TaskType.ToLower() == "msgtosp")
                {
                    RunExchangetoSP(mappingDetailsDB, xmlDetails);
                    bgWorker.ReportProgress(100);
                }
            }
            catch (Exception ex)
            {
                #region Write in Log file 
                
                eDivision.ErrorLogPath = logFolder + "\\ErrorLog";

                eDivision.WriteToLog("TaskRunnerForm", "bgWorker_DoWok", ex.Message);
                #endregion
                throw;
            }
        }

        /// <summary>
        /// Progress changed
        /// </summary>
        private void bgWorker_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            try
            {
                if (bar.InvokeRequired)
                {
                    bar.Invoke(((MethodInvoker)delegate { bar.Value = e.ProgressPercentage; }));
                }
                else
                {
                    bar.Value = e.ProgressPercentage;
                }
            }
            catch (Exception ex)
            {
                #region Write in Log file 
                eDivision.ErrorLogPath = logFolder + "\\ErrorLog";

                eDivision.WriteToLog("TaskRunnerForm", "bgWorker_ProgressChanged", ex.Message);
                #endregion
            }
        }


        /// <summary>
        /// Task completed
        /// </summary>
        private void bgWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            string eventLogRes = string.Empty;
            try
            {                               
                if (taskCancelled)
                {
                    if (lbProgressText.InvokeRequired)
                    {
                        lbProgressText.Invoke(((MethodInvoker)delegate { lbProgressText.Text = "Copy terminated."; }));
                    }
                    else
                    {
                        lbProgressText.Text = "Copy terminated.";
                    }


                    eventLogRes = "Copy terminated";
                    eDivision.ErrorLogPath = logFolder + "\\ErrorLog";
                    eDivision.WriteToLog("ScheduledTask", "RunWorkerCompletedEventArgs()", "Task Canceled");
                }
                else if (e.Error != null)
                {
                    if (lbProgressText.InvokeRequired)
                    {
                        lbProgressText.Invoke(((MethodInvoker)delegate { lbProgressText.Text = "Error while performing background operation."; }));
                    }
                    else
                    {
                        lbProgressText.Text = "Error while performing background operation.";
                    }
                    eventLogRes = "Error while performing background operation";
                    eDivision.ErrorLogPath = logFolder + "\\ErrorLog";
                    eDivision.WriteToLog("ScheduledTask", "RunWorkerCompletedEventArgs()", "Error while performing background operation");
                }
                else
                {
                    if (lbProgressText.InvokeRequired)
                    {
                        lbProgressText.Invoke(((MethodInvoker)delegate { lbProgressText.Text = "Copy Complete..."; }));
                    }
                    else
                    {
                        lbProgressText.Text = "Copy Complete...";
                    }
                    eventLogRes = "Copy Complete";
                    eDivision.ErrorLogPath = logFolder + "\\ErrorLog";
                    eDivision.WriteToLog("ScheduledTask", "RunWorkerCompletedEventArgs()", "Task Completed");
                }                

                linuxTaskEndTime = DateTime.Now.ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture);
                        
                WriteTaskLogInfoToSPList(eventLogRes);

                try
                {
                    if (xmlDetails.CompleteAction != string.Empty && xmlDetails.CompleteAction != null)
                    {
                        Process.Start(xmlDetails.CompleteAction);
                    }
                }
                catch (Exception ex)
                {
                    eDivision.ErrorLogPath = logFolder + "\\ErrorLog";
                    eDivision.WriteToLog("ScheduledTask", "ProcessStart()", ex.Message);
                }

                if (this.InvokeRequired)
                {
                    this.Invoke(((MethodInvoker)delegate { Close(); }));
                }
                else
                {
                    Close();
                }        
        
                taskCancelled = false;                
            }
            catch (Exception ex)
            {
                #region Write in Log file 
                eDivision.ErrorLogPath = logFolder + "\\ErrorLog";

                eDivision.WriteToLog("TaskRunnerForm", "bgWork_RunWorkerCompleted", ex.Message);
                #endregion
            }
        }



        #endregion


        #region Button events
       
        #region end task
        /// <summary>
        /// End task
        /// </summary>
        private void btnEndTask_Click(object sender, EventArgs e)
        {
            string eventLogRes = string.Empty;
            try
            {
                if (MessageBox.Show("This action will terminate the copy operation." + Environment.NewLine +
                                    "Items may have been partially copied." + Environment.NewLine +
                                    "Are you sure you want to proceed?", "End Copy", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes)
                {
                    //Terminate Task
                    taskCancelled = true;
                    bgWorker.CancelAsync();
                    eventLogRes = "Copy Canceled";
                    linuxTaskEndTime = DateTime.Now.ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture);
                    WriteTaskLogInfoToSPList(eventLogRes);
                    if (lbProgressText.InvokeRequired)
                    {
                        lbProgressText.Invoke(((MethodInvoker)delegate
                        {
                            lbProgressText.Text = "Connection terminated. Finishing Process.. Please Wait..";
                        }));
                    }
                    else
                    {
                        lbProgressText.Text = "Connection terminated. Finishing Process.. Please Wait..";
                    }
                    if (this.InvokeRequired)
                    {
                        this.Invoke(((MethodInvoker)delegate { Close(); }));
                    }
                    else
                    {
                        Close();
                    }
                }
            }
            catch (Exception ex)
            {
                #region Write in Log file 
                eDivision.ErrorLogPath = logFolder + "\\ErrorLog";

                eDivision.WriteToLog("TaskRunnerForm", "btnEndTask_Click", ex.Message);
                #endregion
            }
        }
        #endregion

        
        #endregion       
               

        #region Timer related events

        #region elapsed timer event
        /// <summary>
        /// Elapsed time hanlder.
        /// </summary>
        private void ElapsedTimer_Tick(object sender, EventArgs e)
        {
            try
            {
                if (rachedTaskTimer.IsRunning)
                {
                    TimeSpan ts = rachedTaskTimer.Elapsed;
                    elapsedTimer.Text = String.Format("{0:00}.{1:00}:{2:00}:{3:00}", ts.Days, ts.Hours, ts.Minutes, ts.Seconds);
                }
            }
            catch (Exception ex)
            {
                elapsedTimer.Text = string.Empty;
                #region Write in Log file 
                eDivision.ErrorLogPath = logFolder + "\\ErrorLog";

                eDivision.WriteToLog("TaskRunnerForm", "ElapsedTimer_Tick", ex.Message);
                #endregion
            }
        }
        #endregion
        #endregion      
    }
}
