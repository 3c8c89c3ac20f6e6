/*
 * Holds the field metadata lists and run counters shared by the TempTaskRunner form, plus small
 * handlers that set the progress bar style and the status text in label1 and that prepare each
 * SharePoint client request. The lists hold per-field numeric ranges, choice values and lookup
 * targets. Because the lists and the record counters are static, every instance of the form shares
 * them, and they keep their contents for the life of the process unless cleared. The request
 * handlers give each outgoing request a new cookie container filled from coll, and they set the
 * proxy to use the default network credentials. The static executing-request handlers add a
 * forms-auth header to each request.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Net;
using Microsoft.SharePoint.Client;
using System.Xml.Linq;
using System.Security.Principal;
using System.Data.OleDb;
using System.Data.SqlClient;
using Microsoft.Exchange.WebServices.Data;
using System.DirectoryServices;
using Microsoft.SharePoint.Client.Taxonomy;
using Microsoft.Win32;


namespace ExternalConnector
{
    public partial class TempTaskRunner : System.Windows.Forms.Form
    {
        /// <summary>
        /// Numeric field ranges keyed by internal name. Static, so entries added in one run stay
        /// here until the list is cleared.
        /// </summary>
        private static List<NumFld> numFldArr = new List<NumFld>();
        /// <summary>
        /// Same shape as numFldArr but a separate list, so site-level ranges and list-level ranges
        /// never mix.
        /// </summary>
        private static List<SiteNumFld> siteNumFldArr = new List<SiteNumFld>();
        /// <summary>
        /// Choice fields, each with its allowed values.
        /// </summary>
        private static List<Fld> fldArr = new List<Fld>();
        /// <summary>
        /// Lookup field descriptors: the internal name of the field plus the list and field it
        /// points at.
        /// </summary>
        private static List<Lookup_Info> lookUpInfo = new List<Lookup_Info>();
        /// <summary>
        /// Starts as null. Any code that enumerates it must check for null first.
        /// </summary>
        private static CookieCollection cookies = null;
        private static string strAccessPath = string.Empty;
        /// <summary>
        /// Shared flag. Any instance of the form can read it or set it.
        /// </summary>
        public static bool itemDeleted = false;
        /// <summary>
        /// Public static tallies. They are not reset in this file, so a second run in the same
        /// process starts from the previous totals unless they are zeroed first.
        /// </summary>
        public static int totalRecords = 0, RecordsTobeAdded = 0, AddedRecords = 0, SkippedRecords = 0;
        public static int RecordstobeModified = 0, ModifiedRecords = 0, RecordstobeDeleted = 0, DeletedRecords = 0;
        public static int RecordstobeOverwritten = 0, OverWrittenRecords = 0;
        public static int FoldersProcessed = 0;
        /// <summary>
        /// Internal name of a numeric field with its lower and upper bounds, stored as doubles so
        /// that integer and decimal fields fit the same type.
        /// </summary>
        class NumFld
        {
            private string fldInternalName;
            private double fldMinValue;
            private double fldMaxValue;
            public string FldInternalName
            {
                get { return fldInternalName; }
                set { fldInternalName = value; }
            }
            public double FldMinValue
            {
                get { return fldMinValue; }
                set { fldMinValue = value; }
            }
            public double FldMaxValue
            {
                get { return fldMaxValue; }
                set { fldMaxValue = value; }
            }
        }
        /// <summary>
        /// Same fields as NumFld. As a distinct type, it keeps site ranges out of numFldArr at
        /// compile time.
        /// </summary>
        class SiteNumFld
        {
            private string fldInternalName;
            private double fldMinValue;
            private double fldMaxValue;
            public string FldInternalName
            {
                get { return fldInternalName; }
                set { fldInternalName = value; }
            }
            public double FldMinValue
            {
                get { return fldMinValue; }
                set { fldMinValue = value; }
            }
            public double FldMaxValue
            {
                get { return fldMaxValue; }
                set { fldMaxValue = value; }
            }
        }
        /// <summary>
        /// Internal name of a choice field with its allowed values. The property keeps the spelling
        /// FldInternamName, so callers must use that name.
        /// </summary>
        class Fld
        {
            private string fldInternamName;
            private string[] fldchoices;
            public string FldInternamName
            {
                get { return fldInternamName; }
                set { fldInternamName = value; }
            }
            public string[] FldChoices
            {
                get { return fldchoices; }
                set { fldchoices = value; }
            }
        }

        #region Private Declarations
        /// <summary>
        /// Target of a lookup field: a client-object List and the Field in that list that the
        /// lookup reads.
        /// </summary>
        class Lookup_Info
        {
            private string fldInternalName;
            private List SourceList;
            private Field fld_SourceList;
            public string FldInternalName
            {
                get { return fldInternalName; }
                set { fldInternalName = value; }
            }
            public List LookUpList
            {
                get { return SourceList; }
                set { SourceList = value; }
            }
            public Field LookUpField
            {
                get { return fld_SourceList; }
                set { fld_SourceList = value; }
            }
        }
        private void WebForm_Load()
        {
            // Marquee animates continuously and ignores Value, so it suits steps whose length is
            // unknown.
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void progressBar1_Enter()
        {
            // MarqueeAnimationSpeed is the delay in milliseconds between animation updates, so 30
            // gives a fast sweep. It has a visible effect only while Style is Marquee.
            progressBar1.MarqueeAnimationSpeed = 30;

        }

        private void label1_Click()
        {
            label1.Text = "Synchronizing...";
        }

        private void webRequestExecutorHandler_WebRequest()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void progressBar1_Enter2()
        {
            progressBar1.MarqueeAnimationSpeed = 30;

        }

        private void label1_Click2()
        {
            label1.Text = "Publishing...";
        }

        private void webRequestExecutor_WebRequest()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void progressBar1_Enter3()
        {
            progressBar1.MarqueeAnimationSpeed = 30;

        }

        private void label1_Click3()
        {
            label1.Text = "Exporting...";
        }

        private void progressBar1_Enter4()
        {
            // Blocks draws the bar from Value, Minimum and Maximum. This switch is needed before
            // counted progress can be shown.
            progressBar1.Style = ProgressBarStyle.Blocks;
        }

        /// <summary>
        /// Handles the client context's request event. A new CookieContainer is made for each
        /// request, so no cookies carry over from an earlier request; only the cookies in coll are
        /// sent.
        /// </summary>
        private void webRequestExecutorHandler_WebRequest2(object senderWebRequest, WebRequestEventArgs eWebRequest)
        {
            eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
            // Lets the request pass an authenticating proxy as the signed-in Windows user, without
            // prompting.
            eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
            // Copies each cookie into the new container. An empty coll sends the request with no
            // cookies.
            foreach (Cookie cook in coll)
            {
                eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(cook);
            }
        }

        /// <summary>
        /// Static handler, so it can be attached to any client context without a form instance. It
        /// adds the header with the value "f" to every request the context executes.
        /// </summary>
        private static void myClientContext_ExecutingWebRequest(object objsender, WebRequestEventArgs obje)
        {
            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
        }

        private void WebForm_Load2()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }


        private void progressBar1_Enter5()
        {
            progressBar1.MarqueeAnimationSpeed = 30;

        }

        private void label1_Click4()
        {
            label1.Text = "Synchronizing...";
        }

        private void webRequestExecutorHandler_WebRequest3()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void progressBar1_Enter6()
        {
            progressBar1.MarqueeAnimationSpeed = 30;

        }

        private void label1_Click5()
        {
            label1.Text = "Publishing...";
        }

        private void webRequestExecutor_WebRequest2()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void progressBar1_Enter7()
        {
            progressBar1.MarqueeAnimationSpeed = 30;

        }

        private void label1_Click6()
        {
            label1.Text = "Exporting...";
        }

        private void progressBar1_Enter8()
        {
            progressBar1.Style = ProgressBarStyle.Blocks;
        }

        /// <summary>
        /// Does the same as webRequestExecutorHandler_WebRequest2: a new container, default proxy
        /// credentials, and a copy of each cookie from coll.
        /// </summary>
        private void webRequestExecutorHandler_WebRequest4(object senderWebRequest, WebRequestEventArgs eWebRequest)
        {
            eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
            eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
            foreach (Cookie cook in coll)
            {
                eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(cook);
            }
        }

        /// <summary>
        /// Does the same as myClientContext_ExecutingWebRequest: adds the "f" header to each
        /// executed request.
        /// </summary>
        private static void myClientContext_ExecutingWebRequest2(object objsender, WebRequestEventArgs obje)
        {
            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
        }

        private void webRequestExecutorHandler_WebRequest5(object senderWebRequest, WebRequestEventArgs eWebRequest)
        {
            eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
            eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
            foreach (Cookie cook in coll)
            {
                eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(cook);
            }
        }

        private static void myClientContext_ExecutingWebRequest3(object objsender, WebRequestEventArgs obje)
        {
            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
        }

        private void progressBar1_Enter9()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void progressBar1_Enter10()
        {
            progressBar1.MarqueeAnimationSpeed = 30;

        }

        private void label5_DataContextChanged()
        {
            // Writes to label1, not label5. All status text in this file goes through label1.
            label1.Text = "Fetching Folder and Item collection...";
        }

        private void label1_Click7()
        {
            // Overwrites any earlier status, so only the latest message is shown.
            label1.Text = "Connection terminated.";
        }

        private void button3_Enter()
        {
            label1.Text = "Error while performing background operation.";
        }

        private void label5_Enter()
        {
            label1.Text = "Copy Completed...";
        }

        private void WebForm_FormClosing()
        {
            // Closes the form that owns this handler.
            Close();

        }

        private void aBackGroundOperation_CheckedChanged()
        {
            // Sets the status text only. Ending the background work is left to the code that reads
            // the cancellation.
            label1.Text = "Connection terminated by user. Finishing Process.. Please Wait..";

        }

        private void button4_Enter()
        {
            Close();
        }

        private void progressBar1_Enter11()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void progressBar1_Enter12()
        {
            progressBar1.MarqueeAnimationSpeed = 30;

        }

        private void label3_Enter()
        {
            label1.Text = "Fetching records...";
        }

        /// <summary>
        /// Builds each request's cookies from coll in the same way as the other WebRequest
        /// handlers, here using the parameter names srcsender and eSrc.
        /// </summary>
        private void webRequestExecutorHandler_WebRequest6(object srcsender, WebRequestEventArgs eSrc)
        {
            eSrc.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
            eSrc.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
            foreach (Cookie cook in coll)
            {
                eSrc.WebRequestExecutor.WebRequest.CookieContainer.Add(cook);
            }
        }

        private static void myClientContext_ExecutingWebRequest4(object objsender, WebRequestEventArgs obje)
        {
            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
        }

        /// <summary>
        /// True only when refColumn equals "true" ignoring case. For example, "True" and "TRUE"
        /// give true, while "yes", "1" and "" give false.
        /// </summary>
        private static bool rowDataFiltered_func(ColumnMapping mappingColumn)
        {
            return mappingColumn.refColumn.ToLower() == "true";
        }

        private void progressBar1_Enter13()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void progressBar1_Enter14()
        {
            progressBar1.MarqueeAnimationSpeed = 30;

        }

        private void label4_Enter()
        {
            label1.Text = "Exporting records...";
        }

        private void progressBar1_Enter15()
        {
            progressBar1.Style = ProgressBarStyle.Blocks;
        }

        private void progressBar1_Enter16()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void progressBar1_Enter17()
        {
            progressBar1.MarqueeAnimationSpeed = 30;

        }

        private void label5_Enter2()
        {
            label1.Text = "Updating records...";
        }

        /// <summary>
        /// Same test as rowDataFiltered_func: the lowercased refColumn must equal "true".
        /// </summary>
        private static bool returnBoolValue_func(ColumnMapping mappingColumn)
        {
            return mappingColumn.refColumn.ToLower() == "true";
        }
        /// <summary>
        /// Maps a ColumnMapping to its dbfldtype string. The result can serve as a key selector for
        /// ordering or grouping mappings.
        /// </summary>
        private static string orderbydbcolassesc_func(ColumnMapping mapping)
        {
            return mapping.dbfldtype;
        }

        private void progressBar1_Enter18()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void progressBar1_Enter19()
        {
            progressBar1.MarqueeAnimationSpeed = 30;

        }

        private void progressBar1_Enter20()
        {
            // Only sets the status text. The progress bar itself is not changed.
            label1.Text = "Adding records...";
        }

        private void progressBar1_Enter21()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void progressBar1_Enter22()
        {
            progressBar1.MarqueeAnimationSpeed = 30;

        }

        private void label2_Enter()
        {
            label1.Text = "Deleting records...";
        }

        /// <summary>
        /// Same test as returnBoolValue_func. Because it is a separate method, it can be passed as
        /// a distinct predicate.
        /// </summary>
        private static bool returnBoolValue_func2(ColumnMapping mappingColumn)
        {
            return mappingColumn.refColumn.ToLower() == "true";
        }
        /// <summary>
        /// Same projection as orderbydbcolassesc_func: a mapping goes to its dbfldtype.
        /// </summary>
        private static string orderbydbcolassesc_func2(ColumnMapping mapping)
        {
            return mapping.dbfldtype;
        }

        private static void myClientContext_ExecutingWebRequest5(object objsender, WebRequestEventArgs obje)
        {
            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
        }

        /// <summary>
        /// Another copy of the cookie and proxy setup for requests. The cookies come from coll at
        /// the time each request fires, so changes to coll between requests take effect.
        /// </summary>
        private void webRequestExecutorHandler_WebRequest7(object senderWebRequest, WebRequestEventArgs eWebRequest)
        {
            eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
            eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
            foreach (Cookie cook in coll)
            {
                eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(cook);
            }
        }

        private void progressBar1_Enter23()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void progressBar1_Enter24()
        {
            progressBar1.MarqueeAnimationSpeed = 30;

        }

        private void label4_Enter2()
        {
            label1.Text = "Fetching Folder and Item collection...";
        }

        /// <summary>
        /// Shows the number of folders in label2.
        /// </summary>
        private void label2_Click()
        {
            label2.Text = folderList.Count.ToString();
        }

        /// <summary>
        /// Also writes to label2, so the item count replaces the folder count and whichever handler
        /// runs last is what shows.
        /// </summary>
        private void label4_Click()
        {
            label2.Text = itemList.Count.ToString();
        }

        private void webRequestExecutorHandler_WebRequest8(object senderWebRequest, WebRequestEventArgs eWebRequest)
        {
            eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
            eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
            foreach (Cookie cook in coll)
            {
                eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(cook);
            }
        }

        private static void myClientContext_ExecutingWebRequest6(object objsender, WebRequestEventArgs obje)
        {
            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
        }
        #endregion
        private void progressBar1_Enter25()
        {
            progressBar1.Style = ProgressBarStyle.Blocks;
        }

        private void progressBar1_Enter26()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        private void progressBar1_Enter27()
        {
            progressBar1.MarqueeAnimationSpeed = 30;

        }

        private void label7_Enter()
        {
            label1.Text = "Exporting...";
        }

        /// <summary>
        /// Same request setup as the earlier handlers: a new container per request, filled from
        /// coll.
        /// </summary>
        private void webRequestExecutorHandler_WebRequest9(object senderWebRequest, WebRequestEventArgs eWebRequest)
        {
            eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
            eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
            foreach (Cookie cook in coll)
            {
                eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(cook);
            }
        }

        /// <summary>
        /// Adds the header on each execution. Attaching the handler twice to one context would add
        /// it twice.
        /// </summary>
        private static void myClientContext_ExecutingWebRequest7(object objsender, WebRequestEventArgs obje)
        {
            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
        }

        /// <summary>
        /// Returns the bar to value-driven display after a marquee phase.
        /// </summary>
        private void progressBar1_Enter28()
        {
            progressBar1.Style = ProgressBarStyle.Blocks;
        }

        /// <summary>
        /// Returns the attribute named "a9" on the element, or null when the element has no such
        /// attribute, so callers must allow for null before using Value or calling Remove.
        /// </summary>
        private static XAttribute remove_id_col_func(XElement t)
        {
            return t.Attribute("a9");
        }
    }
}
