using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Data;

using System.Net;

namespace ExternalConnector
{
    public partial class TempTaskRunner : System.Windows.Forms.Form
    {
        public void RunSPtoDB(List<ColumnMapping> mappingDetails, GetXmlDetails xmlDetails)
        {
            fetchItemCollection(mappingDetails, xmlDetails);
        }

        public DataTable PullData(string connString, string selectStatement, GetXmlDetails xmlDetails)
        {
            DataTable dTable = new DataTable();
            try
            {
                if (progressBar1.InvokeRequired)
                {
                    progressBar1.Invoke((MethodInvoker)delegate
                    {
                        progressBar1.Style = ProgressBarStyle.Blocks;
                    });
                }
                else
                {
                    progressBar1.Style = ProgressBarStyle.Blocks;
                }

                if (xmlDetails.DataSourceProvider == 0)
                {
                    using (SqlConnection connDB = new SqlConnection(connString))
                    using (SqlCommand cmd = new SqlCommand(selectStatement, connDB))
                    using (SqlDataAdapter sqlAdap = new SqlDataAdapter(cmd))
                    {
                        connDB.Open();
                        sqlAdap.Fill(dTable);
                        connDB.Close();
                    }
                }

                else if (xmlDetails.DataSourceProvider == 1)
                {
                    using (System.Data.OracleClient.OracleConnection connDB = new System.Data.OracleClient.OracleConnection(connString))
                    using (System.Data.OracleClient.OracleCommand cmd = new System.Data.OracleClient.OracleCommand(selectStatement, connDB))
                    using (System.Data.OracleClient.OracleDataAdapter oraAdap = new System.Data.OracleClient.OracleDataAdapter(cmd))
                    {
                        connDB.Open();
                        oraAdap.Fill(dTable);
                        connDB.Close();
                    }
                }

                else if (xmlDetails.DataSourceProvider == 5)
                {
                    using (System.Data.Odbc.OdbcConnection connDB = new System.Data.Odbc.OdbcConnection(connString))
                    using (System.Data.Odbc.OdbcCommand cmd = new System.Data.Odbc.OdbcCommand(selectStatement, connDB))
                    using (System.Data.Odbc.OdbcDataAdapter odbcAdap = new System.Data.Odbc.OdbcDataAdapter(cmd))
                    {
                        connDB.Open();
                        odbcAdap.Fill(dTable);
                        connDB.Close();
                    }
                }

                else if (xmlDetails.DataSourceProvider == 4)
                {
                    using (System.Data.Odbc.OdbcConnection connDB = new System.Data.Odbc.OdbcConnection(connString))
                    using (System.Data.Odbc.OdbcCommand cmd = new System.Data.Odbc.OdbcCommand(selectStatement, connDB))
                    using (System.Data.Odbc.OdbcDataAdapter odbcAdap = new System.Data.Odbc.OdbcDataAdapter(cmd))
                    {
                        connDB.Open();
                        odbcAdap.Fill(dTable);
                        connDB.Close();
                    }
                }

                else if (xmlDetails.DataSourceProvider == 2)
                {
                    CsvToTable csvCon = new CsvToTable();
                    dTable = csvCon.csvImport(xmlDetails.DataSource);
                }
                else if (xmlDetails.DataSourceProvider == 3)
                {
                    XlsxToTable xlsCon = new XlsxToTable();
                    dTable = xlsCon.xlsUpdate(xmlDetails.DataSource);
                }

            }
            catch (Exception ex)
            {
                ErrorHandlerLib.ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorHandlerLib.WriteToLog("PullData", "PullData()", ex.Message);
            }
            return dTable;
        }

        public object ConvertValueToFieldType(Microsoft.SharePoint.Client.ClientContext context, Microsoft.SharePoint.Client.List lst, Microsoft.SharePoint.Client.Field field, string fieldValue, Microsoft.SharePoint.Client.ListItem item, GetXmlDetails xmlDetails)
        {
            object data = fieldValue.Trim();
            try
            {
                switch (field.FieldTypeKind)
                {
                    case Microsoft.SharePoint.Client.FieldType.Invalid:

                        if (field.TypeAsString == "BusinessData")
                        {
                            data = fieldValue.Trim();
                        }

                        else if (String.Equals(field.TypeAsString, "TaxonomyFieldType"))
                        {
                            data = GetTaxonomyFieldValueSingle(lst.Id, field.InternalName, fieldValue.Trim(), xmlDetails);
                        }

                        break;


                    case Microsoft.SharePoint.Client.FieldType.Note:

                        data = fieldValue.Trim();
                        break;


                    case Microsoft.SharePoint.Client.FieldType.Integer:
                        int number;
                        if (Int32.TryParse(fieldValue.Trim(), out number)) data = number;
                        break;

                    case Microsoft.SharePoint.Client.FieldType.DateTime:
                        DateTime date = DateTime.Now;
                        
                        if (DateTime.TryParse(fieldValue.Trim(), out date))
                        {
                            data = date;
                        }
                        break;

                    case Microsoft.SharePoint.Client.FieldType.Currency:
                        String currency = GetCurrencyValue(lst.Id, context, field.InternalName, fieldValue.Trim());
                        Double convertedcurr = 0;
                        if (currency != null)
                        {
                            convertedcurr = Double.Parse(currency);
                        }

                        data = convertedcurr;
                        break;

                    case Microsoft.SharePoint.Client.FieldType.User:
                        data = ReturnUserObject(fieldValue.Trim(), context);
                        break;

                    case Microsoft.SharePoint.Client.FieldType.Recurrence:
                        data = fieldValue.Trim();
                        if (fieldValue.Trim().ToLower() == "true")
                        {
                            item["RecurrenceData"] = RecurrData;
                            item["EventType"] = calEventType;
                        }
                        break;


                    case Microsoft.SharePoint.Client.FieldType.Choice:
                        String choice = GetChoiceObject(lst.Id, context, field.InternalName, fieldValue.Trim());
                        data = choice;
                        break;

                    case Microsoft.SharePoint.Client.FieldType.MultiChoice:
                        String[] multiChoice = GetMultiChoiceObject(lst.Id, context, field.InternalName, fieldValue.Trim());
                        data = multiChoice;
                        break;


                    case Microsoft.SharePoint.Client.FieldType.Number:
                        String number1 = GetNumberValue(lst.Id, context, field.InternalName, fieldValue.Trim());
                        Double convertednumber = 0;
                        if (number1 != null)
                        {
                            convertednumber = Double.Parse(number1);
                        }

                        data = convertednumber;
                        break;




                    case Microsoft.SharePoint.Client.FieldType.Boolean:

                        if (fieldValue.Trim().ToLower() == "yes")
                        {
                            data = "True";
                        }
                        else if (fieldValue.Trim().ToLower() == "no")
                        {
                            data = "False";
                        }
                        break;

                    case Microsoft.SharePoint.Client.FieldType.Lookup:
                        data = GetLookupValue(field, lst.Id, context, field.InternalName, fieldValue.Trim());
                        break;

                    case Microsoft.SharePoint.Client.FieldType.URL:
                        data = fieldValue.Trim();

                        break;

                    default:
                        data = fieldValue.Trim();

                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorHandlerLib.ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorHandlerLib.WriteToLog("ConvertValueToFieldType", "ConvertValueToFieldType()", ex.Message + " Field: " + field.Title);
            }
            return data;
        }
  
        private String GetCurrencyValue(Guid lstGuid, Microsoft.SharePoint.Client.ClientContext context, string fieldInternalName, String attrValue)
        {

            String convertedCurrency = null;

            try
            {

                var curr = from SiteNumFld x in siteNumFldArr
                           where x.FldInternalName == fieldInternalName
                           select x;
                if (curr.ToList().Count > 0)
                {
                    double minValue = curr.ToList()[0].FldMinValue;
                    double maxValue = curr.ToList()[0].FldMaxValue;


                    double num = Double.Parse(attrValue);


                    if (num < minValue || num > maxValue)
                    {
                        convertedCurrency = null;

                    }
                    else
                    {
                        convertedCurrency = num.ToString();
                    }

                }
            }

            catch (Exception ex)
            {
                ErrorHandlerLib.ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorHandlerLib.WriteToLog("GetCurrencyValue", "GetCurrencyValue()", ex.Message);
            }

            return convertedCurrency;

        }

        private Microsoft.SharePoint.Client.FieldUserValue[] ReturnUserObject(String userNames, Microsoft.SharePoint.Client.ClientContext context)
        {
            List<Microsoft.SharePoint.Client.FieldUserValue> userValueCollection = new List<Microsoft.SharePoint.Client.FieldUserValue>();
            try
            {
                String[] userNamesSplit = userNames.Split(';');
                foreach (String userName in userNamesSplit)
                {
                    try
                    {
                        Microsoft.SharePoint.Client.User user = context.Web.EnsureUser(userName);
                        if (user != null)
                        {
                            Microsoft.SharePoint.Client.FieldUserValue userValue = new Microsoft.SharePoint.Client.FieldUserValue();
                            context.Load(user, us => us.Id);
                            context.ExecuteQuery();
                            userValue.LookupId = user.Id;
                            userValueCollection.Add(userValue);
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorHandlerLib.ErrorLogPath = logFolder + "\\ErrorLog";
                        ErrorHandlerLib.WriteToLog("GetUserObject", "GetUserObject()", ex.Message + " UserObject: " + userName);
                    }

                }

            }
            catch (Exception ex)
            {
                ErrorHandlerLib.ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorHandlerLib.WriteToLog("GetUserObject", "GetUserObject()", ex.Message);
            }
            return userValueCollection.ToArray();
        }

        private String GetNumberValue(Guid lstGuid, Microsoft.SharePoint.Client.ClientContext context, string fieldInternalName, String attrValue)
        {


            String convertedNumber = null;

            try
            {

                var number = from NumFld x in numFldArr
                             where x.FldInternalName == fieldInternalName
                             select x;
                if (number.ToList().Count > 0)
                {
                    double minValue = number.ToList()[0].FldMinValue;
                    double maxValue = number.ToList()[0].FldMaxValue;


                    double num = Double.Parse(attrValue);


                    if (num < minValue || num > maxValue)
                    {
                        convertedNumber = null;

                    }
                    else
                    {
                        convertedNumber = num.ToString();
                    }

                }
                else
                {
                    convertedNumber = Double.Parse(attrValue).ToString();
                }
            }

            catch (Exception ex)
            {
                ErrorHandlerLib.ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorHandlerLib.WriteToLog("GetNumberValue", "GetNumberValue()", ex.Message);
            }

            return convertedNumber;

        }

        public static CookieCollection GetAuthenticatedCookies(string targetSiteUrl, string loginPageUrl, Form parentWindow , bool isSecondAttempt)
        {
            #region "CSOM-ONLINE-ADFS-MODERNAUTH-SCRIBBLE"
            using (var claimsWebAuth = new ClaimsWebAuth(targetSiteUrl, loginPageUrl))
            {
                if (parentWindow == null)
                {
                    cookies = claimsWebAuth.Show(isSecondAttempt);
                }
                else
                {
                    cookies = claimsWebAuth.Show(parentWindow, isSecondAttempt);
                }
                cookieString = claimsWebAuth.CookieString;
            }

            return cookies;
            #endregion
        }

        public static Microsoft.SharePoint.Client.ClientContext GetAuthenticatedContext(string targetSiteUrl)
        {
            if (cookies == null)
                return null;

            Microsoft.SharePoint.Client.ClientContext ctx = new Microsoft.SharePoint.Client.ClientContext(targetSiteUrl);
            try
            {
                ctx.ExecutingWebRequest += new EventHandler<Microsoft.SharePoint.Client.WebRequestEventArgs>((sender, e) =>
                {
                    e.WebRequestExecutor.WebRequest.CookieContainer = new System.Net.CookieContainer();
                    e.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
                    foreach (Cookie cookie in cookies)
                    {
                        e.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                    }
                });

                return ctx;
            }
            catch
            {
                if (ctx != null)
                {
                    ctx.Dispose();
                }
                throw;
            }
        }

        public static CookieCollection GetAuthenticatedCookies(string url)
        {
            using (var claimsWebAuth = new ClaimsWebAuth())
            {
                cookies = claimsWebAuth.ExtractAuthCookiesFromUrl(url);
                cookieString = claimsWebAuth.CookieString;
            }
            return cookies;
        }

        public static String CookieString
        {
            get { return cookieString; }
        }

        private String GetUserObject(String userNames, Microsoft.SharePoint.Client.ClientContext context)
        {
            try
            {
                Microsoft.SharePoint.Client.Web web = context.Web;
                if (userNames.Contains(';'))
                {
                    String[] userNamesSplit = userNames.Split(';');
                    userNames = "";
                    foreach (String userName in userNamesSplit)
                    {
                        userNames += ((Microsoft.SharePoint.Client.Principal)web.EnsureUser(userName)).LoginName + ";";
                    }
                }
                else
                {
                    userNames = ((Microsoft.SharePoint.Client.Principal)web.EnsureUser(userNames)).LoginName + ";";
                }
            }
            catch (Exception ex)
            {
                ErrorHandlerLib.ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorHandlerLib.WriteToLog("userobject", "userobject()", ex.Message);
            }

            return userNames;
        }

        private String GetChoiceObject(Guid lstGuid, Microsoft.SharePoint.Client.ClientContext context, string fieldInternalName, String attrValue)
        {

            String convertedChoice = null;

            try
            {
                List<String> choices = new List<String>();
                var choice = from Fld x in fldArr
                             where x.FldInternamName == fieldInternalName
                             select x;
                if (choice.ToList().Count > 0)
                {
                    String[] choiceColl = choice.ToList()[0].FldChoices;

                    foreach (String ch in choiceColl)
                    {
                        choices.Add(ch);
                    }


                    if (choices.Contains(attrValue))
                        convertedChoice = attrValue;
                    else
                        convertedChoice = null;

                }
            }

            catch (Exception ex)
            {
                ErrorHandlerLib.ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorHandlerLib.WriteToLog("GetChoiceObject", "GetChoiceObject()", ex.Message);
            }

            return convertedChoice;

        }

        private String[] GetMultiChoiceObject(Guid lstGuid, Microsoft.SharePoint.Client.ClientContext context, string fieldInternalName, String attrValue)
        {
            List<String>  convertedChoiceColl = new List<String>();
            try
            {
                String[] attrValueSplit = null;

                if (attrValue.Contains(';'))
                {
                    attrValueSplit = attrValue.Split(';');
                }
                else if (attrValue.Contains(','))
                {
                    attrValueSplit = attrValue.Split(',');
                }
                List<String> choices = new List<String>();
                var choice = from Fld x in fldArr
                             where x.FldInternamName == fieldInternalName
                             select x;
                if (choice.ToList().Count > 0)
                {
                    String[] choiceColl = choice.ToList()[0].FldChoices;

                    foreach (String ch in choiceColl)
                    {
                        choices.Add(ch);
                    }

                    if (attrValueSplit != null)
                    {
                        foreach (String s in attrValueSplit)
                        {
                            if (choices.Contains(s.Trim()))
                            {
                                convertedChoiceColl.Add(s.Trim());
                            }
                        }
                    }
                    else
                    {

                        if (choices.Contains(attrValue))
                            convertedChoiceColl.Add(attrValue);

                    }

                }
            }

            catch (Exception ex)
            {
                ErrorHandlerLib.ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorHandlerLib.WriteToLog("GetMultiCHoiceobject", "GetMultiChoiceObject()", ex.Message);
            }

            return convertedChoiceColl.ToArray();

        }

        private void bgWorker_DoWork(object sender, System.ComponentModel.DoWorkEventArgs e)
        {
            try
            {
                if (bgWorker.CancellationPending)
                {
                    e.Cancel = true;
                    return;
                }

                if (GetInputXmlDetails.TaskType.ToLower() == "dbtosp")
                {
                    if (GetInputXmlDetails.DataSourceProvider != 6)
                    {
                        RunScheduledOperation(columnMap, GetInputXmlDetails);
                        bgWorker.ReportProgress(100);
                    }
                    else
                    {
                        RunPstImport(columnMap, GetInputXmlDetails);
                        bgWorker.ReportProgress(100);
                    }
                }
                else if (GetInputXmlDetails.TaskType.ToLower() == "sptodb")
                {
                    RunSPtoDB(columnMap, GetInputXmlDetails);
                    bgWorker.ReportProgress(100);
                }
                else if (GetInputXmlDetails.TaskType.ToLower() == "dbtosplibrary")
                {
                    RunScheduledLibraryOperation(columnMap, GetInputXmlDetails);
                    bgWorker.ReportProgress(100);
                }
                else if (GetInputXmlDetails.TaskType.ToLower() == "extosp" || GetInputXmlDetails.TaskType.ToLower() == "msgtosp")
                {
                    RunExchangetoSP(columnMap, GetInputXmlDetails);
                    bgWorker.ReportProgress(100);
                }

            }
            catch (Exception ex)
            {
                ErrorHandlerLib.ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorHandlerLib.WriteToLog("temptaskrunner", "bgWorker_ProgressChanged", ex.Message);
            }

        }

    }
}
