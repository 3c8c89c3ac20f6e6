using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using ErrorLog = Pelvera.Common.Logger.LogManager;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Odbc;
using System.Data.OracleClient;
using System.Data.SqlClient;
using System.Linq;
using System.Windows.Forms;

namespace ExternalConnector
{
    public partial class frmSPDetails
    {
        #region SharePoint List Item Creation
        public void ListItemCreation()
        {
            try
            {
                /// Connection string
                string sConnection = string.Empty;
                /// Query details
                string sQuery = string.Empty;

                /// Database table
                DataTable dtSource = new DataTable();

                /// Source client context
                ClientContext srcContext = null;

                /// Source list name
                Microsoft.SharePoint.Client.List sourceList = null;

                #region SQL Server
                if (cbDataBase.SelectedIndex <= 1)
                {
                    try
                    {
                        //// Integrated - sql
                        if (rbIntegrated.Checked)
                        {
                            sConnection = string.Format("Data Source={0}; Initial Catalog={1}; Integrated Security=True;", txtDataSource.Text, txtDatabase.Text.Trim());
                            if (cbDataBase.SelectedIndex == 1)
                            {
                                sConnection = string.Format("Data Source={0}; Integrated Security=yes;", txtDataSource.Text);
                            }
                        }
                        //// Credentials - sql
                        else if (rbCredentials.Checked)
                        {
                            sConnection = string.Format("Data Source={0}; Initial Catalog={1}; User ID={2}; Password={3};", txtDataSource.Text.Trim(), txtDatabase.Text.Trim(), txtDbUserName.Text, txtPassword.Text);
                            if (cbDataBase.SelectedIndex == 1)
                            {
                                sConnection = string.Format("Data Source={0}; User ID={1}; Password={2};", txtDataSource.Text.Trim(), txtDbUserName.Text, txtPassword.Text);
                            }
                            ProfileManager prof = new ProfileManager();
                            string[] profs = prof.GetProfiles();
                            if (!prof.IsProfileExists(txtDbUserName.Text.Trim()))
                            {
                                prof.AddProfile(txtDbUserName.Text.Trim(), txtPassword.Text.Trim());
                            }
                        }

                        //// Query/table selection - sql
                        if (rbQuery.Checked)
                        {
                            sQuery = txtQuery.Text.Trim();
                        }
                        else
                        {
                            sQuery = txtSource.Text.Trim();
                        }
                        //// SQL database
                        if (cbDataBase.SelectedIndex == 0)
                        {
                            sqlConnection = new SqlConnection(sConnection);
                            SqlCommand sqlCmd = new SqlCommand(sQuery, sqlConnection);
                            sqlConnection.Open();
                            sqlCmd.CommandTimeout = 0;
                            sqlDataExtractor = sqlCmd.ExecuteReader();
                            dtSource.Load(sqlDataExtractor);
                        }

                        //// Oracle database
                        if (cbDataBase.SelectedIndex == 1)
                        {
                            oracleConnection = new OracleConnection(sConnection);
                            OracleCommand oracleCmd = new OracleCommand(sQuery, oracleConnection);
                            oracleConnection.Open();
                            oracleCmd.CommandTimeout = 0;
                            oracleDataExtractor = oracleCmd.ExecuteReader();
                            dtSource.Load(oracleDataExtractor);
                        }
                    }
                    //// Error
                    catch (Exception ex)
                    {
                        new ErrorLog().WriteToLog("frmSPDetails", "ListItemCreation()", ex.Message);
                    }
                }
                #endregion SQL Server

                #region ODBC
                else if (cbDataBase.SelectedIndex == 5)
                {
                    try
                    {
                        sConnection = txtODBC_DSNName(txtODBCdsnname.Text);
                        
                        //// Query/table selection - sql
                        if (rbQuery.Checked)
                        {
                            sQuery = txtQuery.Text.Trim();
                        }
                        else
                        {
                            sQuery = txtSource.Text.Trim();
                        }

                        //// Generate String connection from DSN ODBC.
                        sConnection = txtODBC_DSNName(txtODBCdsnname.Text.Trim());

                        ODBCConnection = new OdbcConnection(sConnection);
                        OdbcCommand oracleCmd = new OdbcCommand(sQuery, ODBCConnection);
                        ODBCConnection.Open();
                        oracleCmd.CommandTimeout = 0;
                        odbcDataExtractor = oracleCmd.ExecuteReader();
                        dtSource.Load(odbcDataExtractor);
                    }
                    //// Error
                    catch (Exception ex)
                    {
                        new ErrorLog().WriteToLog("frmSPDetails", "ListItemCreation()", ex.Message);
                    }
                }
                #endregion ODBC

                #region Source Client Context
                else
                {
                    try
                    {
                        #region New Client Context
                        srcContext = new ClientContext(txtSiteUrlSource.Text);
                        #region Tokenauthentication
                        if (cbAuth.SelectedIndex == 3)
                        {
                            srcContext.ExecutingWebRequest += delegate(object senderWebRequest, WebRequestEventArgs eWebRequest)
                            {
                                eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new System.Net.CookieContainer();
                                eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
                                foreach (System.Net.Cookie csrfCookie in srcCollection)
                                {
                                    eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(csrfCookie);
                                }
                            };
                        }
                        #endregion Tokenauthentication

                        #region Online
                        else if (cbAuth.SelectedIndex == 2)
                        {
                            System.Security.SecureString securestring = new System.Security.SecureString();
                            string pwd = txtPasswordSrc.Text.Trim();
                            foreach (char sschar in pwd)
                            {
                                securestring.AppendChar(sschar);
                            }
                            srcContext.Credentials = new SharePointOnlineCredentials(txtUserNameSrc.Text.Trim(), securestring);
                        }
                        #endregion Online

                        #region WindowsAuth
                        else if (cbAuth.SelectedIndex == 0)
                        {
                            if (cbCredentials.Text == "StoredCredentials")
                            {
                                srcContext.Credentials = System.Net.CredentialCache.DefaultCredentials;
                            }
                            else
                            {
                                if (txtUserNameSrc.Text.Trim().Contains("\\"))
                                {
                                    string[] str = txtUserNameSrc.Text.Trim().Split('\\');
                                    srcContext.Credentials = new System.Net.NetworkCredential(str[1], txtPasswordSrc.Text, str[0]);
                                }
                                else
                                {
                                    srcContext.Credentials = new System.Net.NetworkCredential(txtUserNameSrc.Text.Trim(), txtPasswordSrc.Text.Trim());
                                }

                                System.Net.ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(ValidateServerCertificate);

                                #region Forms Auth Header Source
                                try
                                {
                                    srcContext.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>(delegate(object objsender, WebRequestEventArgs obje)
                                    {
                                        obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                                    });
                                }
                                catch (Exception ex)
                                {
                                    new ErrorLog().WriteToLog("frmSpDetails", "ListItemCreation()", ex.Message);
                                }                                    
                                #endregion Forms Auth Header Source
                                
                                ProfileManager prof = new ProfileManager();
                                string[] profs = prof.GetProfiles();
                                if (!prof.IsProfileExists(txtUserNameSrc.Text.Trim()))
                                {
                                    prof.AddProfile(txtUserNameSrc.Text, txtPasswordSrc.Text);
                                }
                            }
                        }
                        #endregion WindowsAuth

                        #region Claims
                        else if (cbAuth.SelectedIndex == 1)
                        {
                            srcContext.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                            srcContext.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(txtUserNameSrc.Text, txtPasswordSrc.Text);
                        }
                        #endregion Claims
                        #endregion New Client Context

                        //// SourceList Name
                        Microsoft.SharePoint.Client.ListCollection SourceListColl = srcContext.Web.Lists;
                        srcContext.Load(SourceListColl);
                        srcContext.ExecuteQuery();
                        sourceList = SourceListColl.GetByTitle(cbSource.SelectedItem.ToString());
                    }
                    catch (Exception ex)
                    {
                        new ErrorLog().WriteToLog("ListItemCreation", "ListItemCreation()_SrcList", ex.Message);
                    }
                }
                #endregion Source Client Context

                /// New Client Context
                ClientContext context = new ClientContext(txtSiteUrl.Text);

                #region Permission Denied For Tokenauthentication
                if (cmbSharePointAuthentication.SelectedIndex == 3)
                {
                    try
                    {
                        context.ExecutingWebRequest += delegate(object senderWebRequest, WebRequestEventArgs eWebRequest)
                        {
                            eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new System.Net.CookieContainer();
                            eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
                            foreach (System.Net.Cookie csrfCookie in coll)
                            {
                                eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(csrfCookie);
                            }
                        };
                    }
                    catch (Exception ex)
                    {
                        new ErrorLog().WriteToLog("ListItemCreation", "ListItemCreation()_CookieColl", ex.Message);
                    }
                }
                #endregion Permission Denied For Tokenauthentication

                #region Online-msoid
                if (cmbSharePointAuthentication.SelectedIndex == 2)
                {
                    try
                    {
                        System.Security.SecureString securestring = new System.Security.SecureString();
                        string pwd = cbCredentials.Text.Trim();
                        foreach (char sschar in pwd)
                        {
                            securestring.AppendChar(sschar);
                        }
                        context.Credentials = new SharePointOnlineCredentials(txtUserName.Text.Trim(), securestring);

                    }
                    catch (Exception ex)
                    {
                        new ErrorLog().WriteToLog("ListItemCreation", "ListItemCreation()_CookieColl", ex.Message);
                    }
                }
                #endregion Online-msoid

                #region WindowsAuth
                else if (cmbSharePointAuthentication.SelectedIndex == 0)
                {
                    try
                    {
                        if (cbCredentials.Text == "StoredCredentials")
                        {
                            context.Credentials = System.Net.CredentialCache.DefaultCredentials;
                        }
                        else
                        {
                            if (txtUserName.Text.Trim().Contains("\\"))
                            {
                                string[] str = txtUserName.Text.Trim().Split('\\');
                                context.Credentials = new System.Net.NetworkCredential(str[1], cbCredentials.Text, str[0]);
                            }
                            else
                            {
                                context.Credentials = new System.Net.NetworkCredential(txtUserName.Text.Trim(), cbCredentials.Text.Trim());
                            }

                            System.Net.ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(ValidateServerCertificate);
                            try
                            {
                                context.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>(delegate(object objsender, WebRequestEventArgs obje)
                                {
                                    obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                                });
                            }
                            catch (Exception ex)
                            {
                                new ErrorLog().WriteToLog("frmspdetails", "listitemcreation()", ex.Message);
                            }

                             ProfileManager prof = new ProfileManager();
                             string[] profs = prof.GetProfiles();
                             if (!prof.IsProfileExists(txtUserName.Text.Trim()))
                             {
                                 prof.AddProfile(txtUserName.Text.Trim(), cbCredentials.Text.Trim());
                             }

                        }
                    }
                    catch (Exception e)
                    {
                        new ErrorLog().WriteToLog("ListItemCreation", "ListItemCreation()_WindowsAuth", e.Message);
                    }
                }
                #endregion WindowsAuth

                #region Claims-msoid
                else if (cmbSharePointAuthentication.SelectedIndex == 1)
                {
                    context.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                    context.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(txtUserName.Text, cbCredentials.Text);
                }
                #endregion Claims-msoid

                /// List Collection
                ListCollection ListColl = context.Web.Lists;
                context.Load(ListColl);
                context.ExecuteQuery();

                Microsoft.SharePoint.Client.List oList = null;
                //// list for column validation
                List<ColumnMapping> columnMapping = new List<ColumnMapping>();

                #region Existing List
                if (rbExisting.Checked)
                {
                    oList = ListColl.GetByTitle(cbDes.Text.Trim());
                }
                #endregion Existing List

                #region New List
                else
                {
                    oList = ListColl.GetByTitle(txtListName.Text.Trim());
                    CreateColumns(context, txtListName.Text.Trim());
                }
                #endregion New List

                context.Load(oList);
                context.ExecuteQuery();

                #region Mapping
                Microsoft.SharePoint.Client.Field fld = null;
                Microsoft.SharePoint.Client.Field batchfld = null;

                // Check Related Column
                for (int gvMap = 0; gvMap <= grdViewMappings.Rows.Count - 1; gvMap++)
                {
                    try
                    {
                        ColumnMapping objColumnMapping = new ColumnMapping();

                        string listCol = string.Empty;
                        string reference = string.Empty;
                        string refVal = string.Empty;

                        #region Rego
                        if (cbRego.Checked)
                        {
                            DataGridViewTextBoxCell textboxValues = grdViewMappings.Rows[gvMap].Cells[0] as DataGridViewTextBoxCell;
                            DataGridViewComboBoxCell comboboxValues = grdViewMappings.Rows[gvMap].Cells[2] as DataGridViewComboBoxCell;
                            DataGridViewCheckBoxCell checkboxValues = grdViewMappings.Rows[gvMap].Cells[3] as DataGridViewCheckBoxCell;
                            if (textboxValues.Value != null && comboboxValues.Value != null)
                            {
                                listCol = textboxValues.Value.ToString();
                                //// Column dataValue
                                reference = comboboxValues.Value.ToString();
                                //// Column reference
                                object valueRefer = checkboxValues.Value;
                                if (valueRefer != null)
                                {
                                    refVal = valueRefer.ToString();
                                }
                                else
                                {
                                    refVal = "false";
                                }
                            }
                            else
                            {
                                listCol = null;
                                reference = null;
                                refVal = null;
                            }
                        }
                        #endregion Rego
                        else
                        {
                            DataGridViewComboBoxCell listValues = grdViewMappings.Rows[gvMap].Cells[0] as DataGridViewComboBoxCell;
                            DataGridViewComboBoxCell dbValues = grdViewMappings.Rows[gvMap].Cells[1] as DataGridViewComboBoxCell;
                            DataGridViewCheckBoxCell checkboxValue = grdViewMappings.Rows[gvMap].Cells[2] as DataGridViewCheckBoxCell;
                            if (listValues.Value != null && dbValues.Value != null)
                            {
                                listCol = listValues.Value.ToString();
                                //// Column Name
                                reference = dbValues.Value.ToString();
                                //// Additional Data
                                object valueUn = checkboxValue.Value;
                                if (valueUn != null)
                                {
                                    refVal = valueUn.ToString();
                                }
                                else
                                {
                                    refVal = "false";
                                }
                            }
                            else
                            {
                                listCol = null;
                                reference = null;
                                refVal = null;
                            }
                        }

                        if (listCol != null && reference != null)
                        {
                            //// Column Name
                            string[] split = listCol.Split('(');
                            string data = split[0].Trim();
                            //// List column
                            fld = oList.Fields.GetByTitle(data);
                            context.Load(fld, fldTitle => fldTitle.Title,
                            fldTitle => fldTitle.InternalName,
                            fldTitle => fldTitle.TypeAsString,
                            fldTitle => fldTitle.SchemaXml);
                            context.ExecuteQuery();

                            //// Mapping stroed column
                            if (fld.TypeAsString == "BusinessData")
                            {
                                #region Mapping Checkbox
                                System.Xml.Linq.XDocument xDoc = System.Xml.Linq.XDocument.Parse(fld.SchemaXml);
                                System.Xml.Linq.XElement xElement = xDoc.Root;
                                System.Xml.Linq.XAttribute relatedFiled = xElement.Attribute("RelatedField");
                                string getrelatedField = relatedFiled.Value.ToString();
                                batchfld = oList.Fields.GetByInternalNameOrTitle(getrelatedField);
                                context.Load(batchfld, related => related.InternalName);
                                context.ExecuteQuery();
                                #endregion Mapping Checkbox
                            }

                            objColumnMapping.listColumn = fld.InternalName;
                            objColumnMapping.fldType = fld.TypeAsString;
                            objColumnMapping.dbColumn = reference.Split('(')[0].Trim();
                            objColumnMapping.refColumn = refVal;
                            columnMapping.Add(objColumnMapping);
                        }
                    }
                    catch (Exception ex)
                    {
                        new ErrorLog().WriteToLog("ListItemCreation", "ListItemCreation()_grdViewMappings", ex.Message);
                    }

                }
                #endregion Mapping

                context.Load(oList.Fields);
                context.ExecuteQuery();



                //// Site url
                context.Load(context.Site, siteUrl => siteUrl.Url);
                context.ExecuteQuery();

                #region Source for Each
                if (cbDataBase.SelectedIndex != 4)
                {
                    for (int rows = 0; rows <= dtSource.Rows.Count - 1; rows++)
                    {
                        try
                        {
                            CamlQuery camlRef = new CamlQuery();
                            bool createNew = true;

                            #region Query Generator
                            CamlQueryGenerator query = new CamlQueryGenerator();
                            List<CamlQueryElements> qry = new List<CamlQueryElements>();

                            foreach (ColumnMapping obj in columnMapping)
                            {
                                ColumnMapping obj1 = (ColumnMapping)obj;
                                try
                                {
                                    if (obj1.refColumn.ToLower() == "true")
                                    {
                                        string refval = dtSource.Rows[rows][obj1.dbColumn].ToString();
                                        camlRef = new CamlQuery();
                                        CamlQueryElements camlQuery = query.GetDynamicQuery(obj1, refval);
                                        qry.Add(camlQuery);
                                        string camlQueryText = query.GenerateQuery(qry);
                                        camlRef.ViewXml = camlQueryText;
                                    }
                                }
                                catch (Exception ex)
                                {
                                    new ErrorLog().WriteToLog("ListItemCreation", "ListItemCreation()_mapping", ex.Message);
                                }
                            }
                            #endregion Query Generator

                            ListItemCollection refItemColl = oList.GetItems(camlRef);
                            context.Load(refItemColl);
                            context.ExecuteQuery();

                            #region Overwrite on each item
                            if (qry.Count != 0 && refItemColl.ToList().Count != 0 && cbOverwrite.SelectedIndex == 0)
                            {
                                //// Do not update
                                createNew = false;
                            }

                            //// Overwrite & Recycle the existing Item
                            else if (qry.Count != 0 && refItemColl.ToList().Count != 0 && cbOverwrite.SelectedIndex == 1)
                            {
                                foreach (ListItem existingItem in refItemColl.ToList())
                                {
                                    existingItem.DeleteObject();
                                    context.ExecuteQuery();
                                }
                                createNew = true;
                            }
                            //// Update the existing Item
                            else if (qry.Count != 0 && refItemColl.ToList().Count != 0 && cbOverwrite.SelectedIndex == 2)
                            {
                                createNew = false;

                                #region Update - Existing Item
                                foreach (ListItem existingItem in refItemColl)
                                {
                                    try
                                    {
                                        #region Update Column
                                        foreach (ColumnMapping obj in columnMapping)
                                        {
                                            ColumnMapping obj1 = (ColumnMapping)obj;

                                            try
                                            {
                                                string sourceValue = dtSource.Rows[rows][obj1.dbColumn].ToString();

                                                #region Taxonomy Column
                                                if (obj1.fldType == "TaxonomyFieldType")
                                                {
                                                    try
                                                    {
                                                        //// SharePoint 2010
                                                        if (context.ServerVersion.ToString().StartsWith("14.0"))
                                                        {
                                                            try
                                                            {
                                                                ExternalConnector.TaxonomyWebClient.Taxonomywebservice taxClient = new ExternalConnector.TaxonomyWebClient.Taxonomywebservice();
                                                                taxClient.Url = context.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                                ProfileManager prof = new ProfileManager();
                                                                System.Net.NetworkCredential cred = (System.Net.NetworkCredential)prof.GetNetworkCredential(txtUserName.Text);
                                                                if (cred.UserName.Contains("\\"))
                                                                {
                                                                    string[] str = cred.UserName.Split('\\');
                                                                    taxClient.Credentials = new System.Net.NetworkCredential(str[1], cbCredentials.Text, str[0]);
                                                                }
                                                                else
                                                                {
                                                                    taxClient.Credentials = new System.Net.NetworkCredential(cred.UserName, cbCredentials.Text.Trim());
                                                                }

                                                                string getVal = taxClient.GetTermsByLabel(sourceValue, 1033, ExternalConnector.TaxonomyWebClient.StringMatchOption.ExactMatch, 100, "", false);

                                                                //// Xml transformation
                                                                System.Xml.Linq.XDocument xDoc = System.Xml.Linq.XDocument.Parse(getVal);
                                                                System.Xml.Linq.XElement xElement = xDoc.Root;
                                                                if (!xElement.IsEmpty)
                                                                {
                                                                    System.Xml.Linq.XElement termValue = xElement.Descendants("T").FirstOrDefault();
                                                                    string getValue = termValue.Attribute("a9").Value;

                                                                    existingItem[obj1.listColumn] = sourceValue + "|" + getValue;
                                                                }
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                new ErrorLog().WriteToLog("ListItemCreation", "TaxUpdate_V14()", ex.Message);
                                                            }
                                                        }

                                                            //// SharePoint 2013
                                                        else
                                                        {
                                                            TaxonomyFieldValue taxonomy = GetTaxonomyFieldValueSingle(oList.Id, obj1.listColumn, sourceValue);
                                                            TaxonomyField taxfield = context.CastTo<TaxonomyField>(oList.Fields.GetByInternalNameOrTitle(obj1.listColumn));
                                                            taxfield.SetFieldValueByValue(existingItem, taxonomy);
                                                        }
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        new ErrorLog().WriteToLog("ListItemCreation", "ListItemCreation()", ex.Message);
                                                    }
                                                }
                                                #endregion Taxonomy Column

                                                #region Taxonomy MultiValue
                                                else if (obj1.fldType == "TaxonomyFieldTypeMulti")
                                                {
                                                    //// SharePoint 2010
                                                    if (context.ServerVersion.ToString().StartsWith("14.0"))
                                                    {
                                                        try
                                                        {
                                                            ExternalConnector.TaxonomyWebClient.Taxonomywebservice taxClient = new ExternalConnector.TaxonomyWebClient.Taxonomywebservice();
                                                            taxClient.Url = context.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                            ProfileManager prof = new ProfileManager();
                                                            System.Net.NetworkCredential cred = (System.Net.NetworkCredential)prof.GetNetworkCredential(txtUserName.Text);
                                                            if (cred.UserName.Contains("\\"))
                                                            {
                                                                string[] str = cred.UserName.Split('\\');
                                                                taxClient.Credentials = new System.Net.NetworkCredential(str[1], cbCredentials.Text, str[0]);
                                                            }
                                                            else
                                                            {
                                                                taxClient.Credentials = new System.Net.NetworkCredential(cred.UserName, cbCredentials.Text.Trim());
                                                            }

                                                            string[] vals = sourceValue.Split(';');
                                                            string getArr = string.Empty;
                                                            List<string> newArr = new List<string>();


                                                            foreach (string val in vals)
                                                            {
                                                                string getVal = taxClient.GetTermsByLabel(val, 1033, ExternalConnector.TaxonomyWebClient.StringMatchOption.ExactMatch, 100, "", false);

                                                                //// Xml transformation
                                                                System.Xml.Linq.XDocument xDoc = System.Xml.Linq.XDocument.Parse(getVal);
                                                                System.Xml.Linq.XElement xElement = xDoc.Root;
                                                                if (!xElement.IsEmpty)
                                                                {
                                                                    System.Xml.Linq.XElement termValue = xElement.Descendants("T").FirstOrDefault();
                                                                    string getValue = termValue.Attribute("a9").Value;
                                                                    newArr.Add(val + "|" + getValue + ";");
                                                                }
                                                            }
                                                            if (newArr.Count != 0)
                                                            {
                                                                foreach (string arr in newArr)
                                                                {
                                                                    string getValues = arr;
                                                                    getArr = getValues + getArr;
                                                                }
                                                                existingItem[obj1.listColumn] = getArr.Substring(0, getArr.Length - 1);
                                                            }
                                                        }
                                                        catch (Exception ex)
                                                        {
                                                            new ErrorLog().WriteToLog("ListItemCreation", "TaxMultiUpdate_V14()", ex.Message);
                                                        }
                                                    }
                                                    //// SharePoint 2013
                                                    else
                                                    {
                                                        try
                                                        {
                                                            System.Collections.ObjectModel.Collection<Term> taxonomyColl = GetTaxonomyFieldValueMulti(oList.Id, obj1.listColumn, sourceValue);
                                                            TaxonomyField taxfield = context.CastTo<TaxonomyField>(oList.Fields.GetByInternalNameOrTitle(obj1.listColumn));
                                                            context.Load(taxfield, sspId => sspId.SspId, sspId => sspId.TermSetId);
                                                            context.ExecuteQuery();
                                                            TaxonomySession session = TaxonomySession.GetTaxonomySession(context);
                                                            TermStore store = session.TermStores.GetById(taxfield.SspId);
                                                            context.Load(store, lcid => lcid.DefaultLanguage);
                                                            context.ExecuteQuery();
                                                            taxfield.SetFieldValueByCollection(existingItem, taxonomyColl, store.DefaultLanguage);
                                                        }
                                                        catch (Exception ex)
                                                        {
                                                            new ErrorLog().WriteToLog("ListItemCreation", "TaxMultiupdate_V15()", ex.Message);
                                                        }
                                                    }
                                                }

                                                #endregion Taxonomy MultiValue

                                                #region Not Taxonomy MultiValue
                                                else
                                                {
                                                    try
                                                    {
                                                        existingItem[obj1.listColumn] = ConvertValueToFieldType(oList.Title, obj1.listColumn, sourceValue, existingItem);
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        new ErrorLog().WriteToLog("ListItemCreation", "ItemUpdateLast()", ex.Message);
                                                    }
                                                }
                                                #endregion Not Taxonomy MultiValue
                                            }
                                            catch (Exception ex)
                                            {
                                                new ErrorLog().WriteToLog("ListItemCreation", "ListItemCreation()", ex.Message);
                                            }
                                        }
                                        #endregion Update Column

                                        existingItem.Update();
                                        context.ExecuteQuery();
                                    }
                                    catch (Exception ex)
                                    {
                                        new ErrorLog().WriteToLog("ListItemCreation", "ListItemCreation()", ex.Message);
                                    }
                                }
                                #endregion Update - Existing Item
                            }
                            #endregion Overwrite on each item

                            #region Create new item
                            if (createNew)
                            {
                                ListItemCreationInformation itemCreateInfo = new ListItemCreationInformation();
                                ListItem oListItemNew = oList.AddItem(itemCreateInfo);

                                #region Update columns
                                foreach (ColumnMapping obj in columnMapping)
                                {
                                    ColumnMapping obj1 = (ColumnMapping)obj;

                                    try
                                    {
                                        string sourceValue = dtSource.Rows[rows][obj1.dbColumn].ToString();

                                        #region Taxonomy type
                                        if (obj1.fldType == "TaxonomyFieldType")
                                        {
                                            try
                                            {
                                                //// SharePoint 2010
                                                if (context.ServerVersion.ToString().StartsWith("14.0"))
                                                {
                                                    try
                                                    {
                                                        ExternalConnector.TaxonomyWebClient.Taxonomywebservice taxClient = new ExternalConnector.TaxonomyWebClient.Taxonomywebservice();
                                                        taxClient.Url = context.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                        ProfileManager prof = new ProfileManager();
                                                        System.Net.NetworkCredential cred = (System.Net.NetworkCredential)prof.GetNetworkCredential(txtUserName.Text);
                                                        if (cred.UserName.Contains("\\"))
                                                        {
                                                            string[] str = cred.UserName.Split('\\');
                                                            taxClient.Credentials = new System.Net.NetworkCredential(str[1], cbCredentials.Text, str[0]);
                                                        }
                                                        else
                                                        {
                                                            taxClient.Credentials = new System.Net.NetworkCredential(cred.UserName, cbCredentials.Text.Trim());
                                                        }
                                                        string getVal = taxClient.GetTermsByLabel(sourceValue, 1033, ExternalConnector.TaxonomyWebClient.StringMatchOption.ExactMatch, 100, "", false);

                                                        //// Xml transformation
                                                        System.Xml.Linq.XDocument xDoc = System.Xml.Linq.XDocument.Parse(getVal);
                                                        System.Xml.Linq.XElement xElement = xDoc.Root;
                                                        if (!xElement.IsEmpty)
                                                        {
                                                            System.Xml.Linq.XElement termValue = xElement.Descendants("T").FirstOrDefault();
                                                            string getValue = termValue.Attribute("a9").Value;
                                                            oListItemNew[obj1.listColumn] = sourceValue + "|" + getValue;
                                                        }
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        new ErrorLog().WriteToLog("ListItemCreation_TaxUpdateV14", "ItemCreate=True()", ex.Message);
                                                    }
                                                }
                                                //// SharePoint 2013
                                                else
                                                {
                                                    TaxonomyFieldValue taxonomy = GetTaxonomyFieldValueSingle(oList.Id, obj1.listColumn, sourceValue);
                                                    TaxonomyField taxfield = context.CastTo<TaxonomyField>(oList.Fields.GetByInternalNameOrTitle(obj1.listColumn));
                                                    taxfield.SetFieldValueByValue(oListItemNew, taxonomy);
                                                }
                                            }
                                            catch (Exception ex)
                                            {
                                                new ErrorLog().WriteToLog("ListItemCreation_TaxUpdate", "ItemCreate=True()", ex.Message);
                                            }
                                        }
                                        #endregion Taxonomy type

                                        #region Taxonomy type multivalue
                                        else if (obj1.fldType == "TaxonomyFieldTypeMulti")
                                        {
                                            try
                                            {
                                                //// SharePoint 2010
                                                if (context.ServerVersion.ToString().StartsWith("14.0"))
                                                {
                                                    ExternalConnector.TaxonomyWebClient.Taxonomywebservice taxClient = new ExternalConnector.TaxonomyWebClient.Taxonomywebservice();
                                                    taxClient.Url = context.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                    ProfileManager prof = new ProfileManager();
                                                    System.Net.NetworkCredential cred = (System.Net.NetworkCredential)prof.GetNetworkCredential(txtUserName.Text);
                                                    if (cred.UserName.Contains("\\"))
                                                    {
                                                        string[] str = cred.UserName.Split('\\');
                                                        taxClient.Credentials = new System.Net.NetworkCredential(str[1], cbCredentials.Text, str[0]);
                                                    }
                                                    else
                                                    {
                                                        taxClient.Credentials = new System.Net.NetworkCredential(cred.UserName, cbCredentials.Text.Trim());
                                                    }

                                                    string[] vals = sourceValue.Split(';');
                                                    string getArr = string.Empty;
                                                    List<string> newArr = new List<string>();


                                                    foreach (string val in vals)
                                                    {
                                                        string getVal = taxClient.GetTermsByLabel(val, 1033, ExternalConnector.TaxonomyWebClient.StringMatchOption.ExactMatch, 100, "", false);

                                                        //// Xml transformation
                                                        System.Xml.Linq.XDocument xDoc = System.Xml.Linq.XDocument.Parse(getVal);
                                                        System.Xml.Linq.XElement xElement = xDoc.Root;
                                                        if (!xElement.IsEmpty)
                                                        {
                                                            System.Xml.Linq.XElement termValue = xElement.Descendants("T").FirstOrDefault();
                                                            string getValue = termValue.Attribute("a9").Value;
                                                            newArr.Add(val + "|" + getValue + ";");
                                                        }
                                                    }
                                                    if (newArr.Count != 0)
                                                    {
                                                        foreach (string arr in newArr)
                                                        {
                                                            string getValues = arr;
                                                            getArr = getValues + getArr;
                                                        }
                                                        oListItemNew[obj1.listColumn] = getArr.Substring(0, getArr.Length - 1);
                                                    }
                                                }
                                                //// SharePoint 2013
                                                else
                                                {
                                                    System.Collections.ObjectModel.Collection<Term> taxonomyColl = GetTaxonomyFieldValueMulti(oList.Id, obj1.listColumn, sourceValue);
                                                    TaxonomyField taxfield = context.CastTo<TaxonomyField>(oList.Fields.GetByInternalNameOrTitle(obj1.listColumn));
                                                    context.Load(taxfield, sspId => sspId.SspId, sspId => sspId.TermSetId);
                                                    context.ExecuteQuery();
                                                    TaxonomySession session = TaxonomySession.GetTaxonomySession(context);
                                                    TermStore store = session.TermStores.GetById(taxfield.SspId);
                                                    context.Load(store, lcid => lcid.DefaultLanguage);
                                                    context.ExecuteQuery();
                                                    taxfield.SetFieldValueByCollection(oListItemNew, taxonomyColl, store.DefaultLanguage);
                                                }
                                            }
                                            catch (Exception ex)
                                            {
                                                new ErrorLog().WriteToLog("ListItemCreation_TaxMultiUpdate", "ItemCreate=True()", ex.Message);
                                            }
                                        }
                                        #endregion Taxonomy type multivalue

                                        #region Not Taxonomy type
                                        else
                                        {
                                            oListItemNew[obj1.listColumn] = ConvertValueToFieldType(oList.Title, obj1.listColumn, sourceValue, oListItemNew);
                                        }
                                        #endregion Not Taxonomy type
                                    }
                                    catch (Exception ex)
                                    {
                                        new ErrorLog().WriteToLog("ListItemCreation_Last", "ItemCreate=True()", ex.Message);
                                    }

                                    oListItemNew.Update();
                                    context.ExecuteQuery();

                                }
                                #endregion Update columns
                            }
                            #endregion Create new item
                        }
                        catch (Exception ex)
                        {
                            System.Windows.Forms.MessageBox.Show(ex.Message, "ListItemCreation", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                        }
                    }

                }
                #endregion Source for Each

                #region Source List for Each
                else
                {
                    Microsoft.SharePoint.Client.ListCollection srcList = srcContext.Web.Lists;
                    srcContext.Load(srcList);
                    srcContext.ExecuteQuery();
                    Microsoft.SharePoint.Client.List srcSP2010list = srcList.GetByTitle(cbSource.SelectedItem.ToString());
                    srcContext.Load(srcSP2010list);
                    srcContext.ExecuteQuery();


                    CamlQuery camlQuery = new CamlQuery();
                    camlQuery.ViewXml = @"<View><RowLimit>1000</RowLimit></View>";
                    do
                    {
                        ListItemCollection items = srcSP2010list.GetItems(camlQuery);
                        //Need context load for list items collection
                        srcContext.Load(items);
                        //Execute context (list items)
                        srcContext.ExecuteQuery();

                        //For Each List Items
                        foreach (ListItem item in items)
                        {
                            try
                            {
                                CamlQuery camlRef = new CamlQuery();
                                bool createNew = true;

                                #region Query Generator
                                CamlQueryGenerator query = new CamlQueryGenerator();
                                List<CamlQueryElements> qry = new List<CamlQueryElements>();

                                //// Source item
                                srcContext.Load(item, fldValueasText => fldValueasText.FieldValuesAsText);
                                srcContext.ExecuteQuery();

                                //// Source List field
                                srcContext.Load(srcSP2010list.Fields);
                                srcContext.ExecuteQuery();

                                foreach (ColumnMapping obj in columnMapping)
                                {
                                    ColumnMapping obj1 = (ColumnMapping)obj;
                                    try
                                    {
                                        if (obj1.refColumn.ToLower() == "true")
                                        {
                                            //// Refer column name
                                            Microsoft.SharePoint.Client.Field field = srcSP2010list.Fields.GetByTitle(obj1.dbColumn);
                                            srcContext.Load(field);
                                            srcContext.ExecuteQuery();

                                            srcContext.Load(field, fldIntName => fldIntName.InternalName);
                                            srcContext.ExecuteQuery();

                                            //// Referal Column Data
                                            string refval = item.FieldValuesAsText[field.InternalName];
                                            camlRef = new CamlQuery();
                                            CamlQueryElements camlQx = query.GetDynamicQuery(obj1, refval);
                                            qry.Add(camlQx);
                                            string camlQueryText = query.GenerateQuery(qry);
                                            camlRef.ViewXml = camlQueryText;
                                        }
                                    }
                                    catch (Exception ef)
                                    {
                                        new ErrorLog().WriteToLog("ListItemCreation_SrcList", "ItemCreate=True()", ef.Message + "Mapping: " + obj1.dbColumn);
                                    }
                                }
                                #endregion Query Generator

                                ListItemCollection refItemColl = oList.GetItems(camlRef);
                                context.Load(refItemColl);
                                context.ExecuteQuery();

                                #region Overwrite on each item
                                if (qry.Count != 0 && refItemColl.ToList().Count != 0 && cbOverwrite.SelectedIndex == 0)
                                {
                                    //// Do not update
                                    createNew = false;
                                }

                                //// Overwrite & Recycle the existing Item
                                else if (qry.Count != 0 && refItemColl.ToList().Count != 0 && cbOverwrite.SelectedIndex == 1)
                                {
                                    foreach (ListItem existingItem in refItemColl.ToList())
                                    {
                                        try
                                        {
                                            existingItem.DeleteObject();
                                            context.ExecuteQuery();
                                        }
                                        catch (Exception exs)
                                        {
                                            new ErrorLog().WriteToLog("ListItemCreation_Recycle", "ItemCreate=True()", exs.Message);
                                        }
                                    }
                                    createNew = true;
                                }

                                //// Update the existing Item
                                else if (qry.Count != 0 && refItemColl.ToList().Count != 0 && cbOverwrite.SelectedIndex == 2)
                                {
                                    createNew = false;

                                    //// Source item
                                    srcContext.Load(item, fldValueasText => fldValueasText.FieldValuesAsText);
                                    srcContext.ExecuteQuery();

                                    //// Source List field
                                    srcContext.Load(srcSP2010list.Fields);
                                    srcContext.ExecuteQuery();

                                    //// Source List field
                                    srcContext.Load(srcSP2010list.Fields);
                                    srcContext.ExecuteQuery();

                                    #region Update - Existing Item
                                    foreach (ListItem existingItem in refItemColl)
                                    {
                                        try
                                        {
                                            #region Update Column
                                            foreach (ColumnMapping obj in columnMapping)
                                            {
                                                ColumnMapping obj1 = (ColumnMapping)obj;

                                                //// Source column name
                                                Microsoft.SharePoint.Client.Field field = srcSP2010list.Fields.GetByTitle(obj1.dbColumn);
                                                srcContext.Load(field);
                                                srcContext.ExecuteQuery();

                                                srcContext.Load(field, fldIntName => fldIntName.InternalName);
                                                srcContext.ExecuteQuery();

                                                string sourceValue = item.FieldValuesAsText[field.InternalName];

                                                #region Taxonomy type
                                                if (obj1.fldType == "TaxonomyFieldType")
                                                {
                                                    try
                                                    {
                                                        //// SharePoint 2010
                                                        if (context.ServerVersion.ToString().StartsWith("14.0"))
                                                        {
                                                            ExternalConnector.TaxonomyWebClient.Taxonomywebservice taxClient = new ExternalConnector.TaxonomyWebClient.Taxonomywebservice();
                                                            taxClient.Url = context.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                            ProfileManager prof = new ProfileManager();
                                                            System.Net.NetworkCredential cred = (System.Net.NetworkCredential)prof.GetNetworkCredential(txtUserName.Text);
                                                            if (cred.UserName.Contains("\\"))
                                                            {
                                                                string[] str = cred.UserName.Split('\\');
                                                                taxClient.Credentials = new System.Net.NetworkCredential(str[1], cred.Password, str[0]);
                                                            }
                                                            else
                                                            {
                                                                taxClient.Credentials = new System.Net.NetworkCredential(cred.UserName, cred.Password);
                                                            }
                                                            string getVal = taxClient.GetTermsByLabel(sourceValue, 1033, ExternalConnector.TaxonomyWebClient.StringMatchOption.ExactMatch, 100, "", false);

                                                            //// Xml transformation
                                                            System.Xml.Linq.XDocument xDoc = System.Xml.Linq.XDocument.Parse(getVal);
                                                            System.Xml.Linq.XElement xElement = xDoc.Root;
                                                            if (!xElement.IsEmpty)
                                                            {
                                                                System.Xml.Linq.XElement termValue = xElement.Descendants("T").FirstOrDefault();
                                                                string getValue = termValue.Attribute("a9").Value;

                                                                existingItem[obj1.listColumn] = sourceValue + "|" + getValue;
                                                            }
                                                        }
                                                        //// SharePoint 2013
                                                        else
                                                        {
                                                            TaxonomyFieldValue taxonomy = GetTaxonomyFieldValueSingle(oList.Id, obj1.listColumn, sourceValue);
                                                            TaxonomyField taxfield = context.CastTo<TaxonomyField>(oList.Fields.GetByInternalNameOrTitle(obj1.listColumn));
                                                            taxfield.SetFieldValueByValue(existingItem, taxonomy);
                                                        }
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        new ErrorLog().WriteToLog("ListItemCreation_SrcList", "TaxonomyFIeldType", ex.Message);
                                                    }
                                                }
                                                #endregion Taxonomy type

                                                #region Taxonomy type multivalue
                                                else if (obj1.fldType == "TaxonomyFieldTypeMulti")
                                                {
                                                    try
                                                    {
                                                        //// SharePoint 2010
                                                        if (context.ServerVersion.ToString().StartsWith("14.0"))
                                                        {
                                                            ExternalConnector.TaxonomyWebClient.Taxonomywebservice taxClient = new ExternalConnector.TaxonomyWebClient.Taxonomywebservice();
                                                            taxClient.Url = context.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                            ProfileManager prof = new ProfileManager();
                                                            System.Net.NetworkCredential cred = (System.Net.NetworkCredential)prof.GetNetworkCredential(txtUserName.Text);
                                                            if (cred.UserName.Contains("\\"))
                                                            {
                                                                string[] str = cred.UserName.Split('\\');
                                                                taxClient.Credentials = new System.Net.NetworkCredential(str[1], cred.Password, str[0]);
                                                            }
                                                            else
                                                            {
                                                                taxClient.Credentials = new System.Net.NetworkCredential(cred.UserName, cred.Password);
                                                            }

                                                            string[] vals = sourceValue.Split(';');
                                                            string getArr = string.Empty;
                                                            List<string> newArr = new List<string>();


                                                            foreach (string val in vals)
                                                            {
                                                                string getVal = taxClient.GetTermsByLabel(val, 1033, ExternalConnector.TaxonomyWebClient.StringMatchOption.ExactMatch, 100, "", false);

                                                                //// Xml transformation
                                                                System.Xml.Linq.XDocument xDoc = System.Xml.Linq.XDocument.Parse(getVal);
                                                                System.Xml.Linq.XElement xElement = xDoc.Root;
                                                                if (!xElement.IsEmpty)
                                                                {
                                                                    System.Xml.Linq.XElement termValue = xElement.Descendants("T").FirstOrDefault();
                                                                    string getValue = termValue.Attribute("a9").Value;
                                                                    newArr.Add(val + "|" + getValue + ";");
                                                                }
                                                            }
                                                            if (newArr.Count != 0)
                                                            {
                                                                foreach (string arr in newArr)
                                                                {
                                                                    string getValues = arr;
                                                                    getArr = getValues + getArr;
                                                                }
                                                                existingItem[obj1.listColumn] = getArr.Substring(0, getArr.Length - 1);
                                                            }
                                                        }
                                                        //// SharePoint 2013
                                                        else
                                                        {

                                                            System.Collections.ObjectModel.Collection<Term> taxonomyColl = GetTaxonomyFieldValueMulti(oList.Id, obj1.listColumn, sourceValue);
                                                            TaxonomyField taxfield = context.CastTo<TaxonomyField>(oList.Fields.GetByInternalNameOrTitle(obj1.listColumn));
                                                            context.Load(taxfield, sspId => sspId.SspId, sspId => sspId.TermSetId);
                                                            context.ExecuteQuery();
                                                            TaxonomySession session = TaxonomySession.GetTaxonomySession(context);
                                                            TermStore store = session.TermStores.GetById(taxfield.SspId);
                                                            context.Load(store, lcid => lcid.DefaultLanguage);
                                                            context.ExecuteQuery();
                                                            taxfield.SetFieldValueByCollection(existingItem, taxonomyColl, store.DefaultLanguage);
                                                        }
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        new ErrorLog().WriteToLog("ListItemCreation_SrcList", "TaxonomyFIeldType", ex.Message);
                                                    }
                                                }
                                                #endregion Taxonomy type multivalue

                                                #region Not Taxonomy type
                                                else
                                                {
                                                    existingItem[obj1.listColumn] = ConvertValueToFieldType(oList.Title, obj1.listColumn, sourceValue, existingItem);
                                                }
                                                #endregion Not Taxonomy type
                                            }

                                            existingItem.Update();
                                            context.ExecuteQuery();
                                            #endregion Update Column
                                        }
                                        catch (Exception ex)
                                        {
                                            new ErrorLog().WriteToLog("ListItemCreation_SrcList", "existingItem", ex.Message);
                                        }
                                    }
                                    #endregion Update - Existing Item
                                }
                                #endregion Overwrite on each item

                                #region Create new item
                                if (createNew)
                                {
                                    ListItemCreationInformation itemCreateInfo = new ListItemCreationInformation();
                                    ListItem oListItemNew = oList.AddItem(itemCreateInfo);

                                    //// Source item
                                    srcContext.Load(item, fldValueasText => fldValueasText.FieldValuesAsText);
                                    srcContext.ExecuteQuery();

                                    //// Source List field
                                    srcContext.Load(srcSP2010list.Fields);
                                    srcContext.ExecuteQuery();

                                    #region Update Column
                                    foreach (ColumnMapping obj in columnMapping)
                                    {
                                        ColumnMapping obj1 = (ColumnMapping)obj;

                                        try
                                        {
                                            //// Source column name
                                            Microsoft.SharePoint.Client.Field field = srcSP2010list.Fields.GetByTitle(obj1.dbColumn);
                                            srcContext.Load(field);
                                            srcContext.ExecuteQuery();

                                            srcContext.Load(field, fldIntName => fldIntName.InternalName);
                                            srcContext.ExecuteQuery();

                                            string sourceValue = item.FieldValuesAsText[field.InternalName];

                                            #region Taxonomy type
                                            if (obj1.fldType == "TaxonomyFieldType")
                                            {
                                                try
                                                {
                                                    //// SharePoint 2010
                                                    if (context.ServerVersion.ToString().StartsWith("14.0"))
                                                    {
                                                        ExternalConnector.TaxonomyWebClient.Taxonomywebservice taxClient = new ExternalConnector.TaxonomyWebClient.Taxonomywebservice();
                                                        taxClient.Url = context.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                        ProfileManager prof = new ProfileManager();
                                                        System.Net.NetworkCredential cred = (System.Net.NetworkCredential)prof.GetNetworkCredential(txtUserName.Text);
                                                        if (cred.UserName.Contains("\\"))
                                                        {
                                                            string[] str = cred.UserName.Split('\\');
                                                            taxClient.Credentials = new System.Net.NetworkCredential(str[1], cred.Password, str[0]);
                                                        }
                                                        else
                                                        {
                                                            taxClient.Credentials = new System.Net.NetworkCredential(cred.UserName, cred.Password);
                                                        }
                                                        string getVal = taxClient.GetTermsByLabel(sourceValue, 1033, ExternalConnector.TaxonomyWebClient.StringMatchOption.ExactMatch, 100, "", false);

                                                        //// Xml transformation
                                                        System.Xml.Linq.XDocument xDoc = System.Xml.Linq.XDocument.Parse(getVal);
                                                        System.Xml.Linq.XElement xElement = xDoc.Root;
                                                        if (!xElement.IsEmpty)
                                                        {
                                                            System.Xml.Linq.XElement termValue = xElement.Descendants("T").FirstOrDefault();
                                                            string getValue = termValue.Attribute("a9").Value;
                                                            oListItemNew[obj1.listColumn] = sourceValue + "|" + getValue;
                                                        }
                                                    }
                                                    //// SharePoint 2013
                                                    else
                                                    {
                                                        TaxonomyFieldValue taxonomy = GetTaxonomyFieldValueSingle(oList.Id, obj1.listColumn, sourceValue);
                                                        TaxonomyField taxfield = context.CastTo<TaxonomyField>(oList.Fields.GetByInternalNameOrTitle(obj1.listColumn));
                                                        taxfield.SetFieldValueByValue(oListItemNew, taxonomy);
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    new ErrorLog().WriteToLog("ListItemCreation", "ItemCreate=true", ex.Message);
                                                }
                                            }
                                            #endregion Taxonomy type

                                            #region Taxonomy type multi value
                                            else if (obj1.fldType == "TaxonomyFieldTypeMulti")
                                            {
                                                try
                                                {
                                                    //// SharePoint 2010
                                                    if (context.ServerVersion.ToString().StartsWith("14.0"))
                                                    {
                                                        ExternalConnector.TaxonomyWebClient.Taxonomywebservice taxClient = new ExternalConnector.TaxonomyWebClient.Taxonomywebservice();
                                                        taxClient.Url = context.Site.Url + "/_vti_bin/taxonomyclientservice.asmx";
                                                        ProfileManager prof = new ProfileManager();
                                                        System.Net.NetworkCredential cred = (System.Net.NetworkCredential)prof.GetNetworkCredential(txtUserName.Text);
                                                        if (cred.UserName.Contains("\\"))
                                                        {
                                                            string[] str = cred.UserName.Split('\\');
                                                            taxClient.Credentials = new System.Net.NetworkCredential(str[1], cred.Password, str[0]);
                                                        }
                                                        else
                                                        {
                                                            taxClient.Credentials = new System.Net.NetworkCredential(txtUserName.Text.Trim(), cred.Password);
                                                        }

                                                        string[] vals = sourceValue.Split(';');
                                                        string getArr = string.Empty;
                                                        List<string> newArr = new List<string>();


                                                        foreach (string val in vals)
                                                        {
                                                            string getVal = taxClient.GetTermsByLabel(val, 1033, ExternalConnector.TaxonomyWebClient.StringMatchOption.ExactMatch, 100, "", false);

                                                            //// Xml transformation
                                                            System.Xml.Linq.XDocument xDoc = System.Xml.Linq.XDocument.Parse(getVal);
                                                            System.Xml.Linq.XElement xElement = xDoc.Root;
                                                            if (!xElement.IsEmpty)
                                                            {
                                                                System.Xml.Linq.XElement termValue = xElement.Descendants("T").FirstOrDefault();
                                                                string getValue = termValue.Attribute("a9").Value;
                                                                newArr.Add(val + "|" + getValue + ";");
                                                            }
                                                        }
                                                        if (newArr.Count != 0)
                                                        {
                                                            foreach (string arr in newArr)
                                                            {
                                                                string getValues = arr;
                                                                getArr = getValues + getArr;
                                                            }
                                                            oListItemNew[obj1.listColumn] = getArr.Substring(0, getArr.Length - 1);
                                                        }
                                                    }
                                                    //// SharePoint 2013
                                                    else
                                                    {
                                                        System.Collections.ObjectModel.Collection<Term> taxonomyColl = GetTaxonomyFieldValueMulti(oList.Id, obj1.listColumn, sourceValue);
                                                        TaxonomyField taxfield = context.CastTo<TaxonomyField>(oList.Fields.GetByInternalNameOrTitle(obj1.listColumn));
                                                        context.Load(taxfield, sspId => sspId.SspId, sspId => sspId.TermSetId);
                                                        context.ExecuteQuery();
                                                        TaxonomySession session = TaxonomySession.GetTaxonomySession(context);
                                                        TermStore store = session.TermStores.GetById(taxfield.SspId);
                                                        context.Load(store, lcid => lcid.DefaultLanguage);
                                                        context.ExecuteQuery();
                                                        taxfield.SetFieldValueByCollection(oListItemNew, taxonomyColl, store.DefaultLanguage);
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    new ErrorLog().WriteToLog("ListItemCreation_SrcList", "TaxonomyFieldTypeMulti", ex.Message);


                                                }
                                            }
                                            #endregion Taxonomy type multi value

                                            #region Not Taxonomy type
                                            else
                                            {
                                                oListItemNew[obj1.listColumn] = ConvertValueToFieldType(oList.Title, obj1.listColumn, sourceValue, oListItemNew);
                                            }
                                            #endregion Not Taxonomy type
                                        }
                                        catch (Exception ex)
                                        {
                                            new ErrorLog().WriteToLog("ListItemCreation_SrcList", "TaxonomyFieldTypeMulti", ex.Message);
                                        }

                                        oListItemNew.Update();
                                        context.ExecuteQuery();
                                    }
                                    #endregion Update Column
                                }
                                #endregion Create new item
                            }
                            catch (Exception ex)
                            {
                                new ErrorLog().WriteToLog("frmSPDetails", "ItemCreate()", ex.Message);
                            }
                        }

                        //// Pagination
                        camlQuery.ListItemCollectionPosition = items.ListItemCollectionPosition;

                    }
                    while (camlQuery.ListItemCollectionPosition != null);
                }
                #endregion Source List for Each

                new ErrorLog().WriteToLog("ListItemCreation", "ItemCreation()", "List items created / modified");
            }
            //// Error
            catch (Exception ex)
            {
                new ErrorLog().WriteToLog("ListItemCreation", "ItemCreation()", ex.Message);
            }
        }
        #endregion SharePoint List Item Creation
    }
}
