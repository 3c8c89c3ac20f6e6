using AdvancedDataGridView;
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.Net;
using System.Windows.Forms;
namespace ExternalConnector
{
    public partial class ExchangeConnector : System.Windows.Forms.Form
    {
        private ClientContext GetContext()
        {
            ClientContext _ctx = new ClientContext(txtSharePointSiteUrl.Text);
            Microsoft.SharePoint.Client.Web _web = null;
            if (cmbAuthenticationType.SelectedIndex == 0)
            {
                try
                {
                    if (txtSharePointPassword.Text == "StoredCredentials")
                    {
                        _ctx.Credentials = CredentialCache.DefaultCredentials;
                    }
                    else
                    {
                        if (cmbSharePointUserName.Text.Trim().Contains("\\"))
                        {
                            string[] arrValues = cmbSharePointUserName.Text.Trim().Split('\\');
                            _ctx.Credentials = new NetworkCredential(arrValues[1], txtSharePointPassword.Text, arrValues[0]);
                        }
                        else
                        {
                            _ctx.Credentials = new NetworkCredential(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                        }
                        ServicePointManager.ServerCertificateValidationCallback = MyRemoteCertificateValidationCallback;
                        try
                        {
                            _ctx.ExecutingWebRequest += (object objsender, WebRequestEventArgs obje) => { obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f"); };
                        }
                        catch (Exception Ex)
                        {
                            CommonLogger.Instance().WriteToLog("ExchangeConnector", "fldsValidation()", Ex.Message);
                        }
                    }
                    _web = _ctx?.Web;
                    _ctx.Load(_web);
                    _ctx.ExecuteQuery();
                }
                catch (System.NullReferenceException Ex)
                {
                    CommonLogger.Instance().WriteToLog("ExchangeconnectorfldValidation_EntCred", "TabIndex5", Ex.Message);
                }
                catch (Exception Ex)
                {
                    CommonLogger.Instance().WriteToLog("Exchangeconnector_fldValidation_EntCred", "TabIndex5", Ex.Message);
                    _ctx.Dispose();
                    return null;
                }
            }
            else if (cmbAuthenticationType.SelectedIndex == 1)
            {
                try
                {
                    if (txtSharePointPassword.Text == "StoredCredentials")
                    {
                        _ctx.Credentials = CredentialCache.DefaultCredentials;
                    }
                    else
                    {
                        _ctx.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                        _ctx.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                    }

                    _web = _ctx?.Web;
                    _ctx.Load(_web);
                    _ctx.ExecuteQuery();
                }
                catch (System.NullReferenceException Ex)
                {
                    CommonLogger.Instance().WriteToLog("fldValidation_EntCred", "TabIndex0", Ex.Message);
                }
                catch (Exception Ex)
                {
                    CommonLogger.Instance().WriteToLog("fldValidation_EntCred", "TabIndex0", Ex.Message);
                    _ctx.Dispose();
                    return null;
                }
            }
            else if (cmbAuthenticationType.SelectedIndex == 2)
            {
                try
                {
                    if (txtSharePointPassword.Text == "StoredCredentials")
                    {
                        _ctx.Credentials = CredentialCache.DefaultCredentials;
                    }
                    else
                    {
                        var password = new System.Security.SecureString();
                        foreach (char c in txtSharePointPassword.Text.Trim()) password.AppendChar(c);
                        _ctx.Credentials = new SharePointOnlineCredentials(cmbSharePointUserName.Text.Trim(), password);
                    }
                    _web = _ctx?.Web;
                    _ctx.Load(_web);
                    _ctx.ExecuteQuery();
                }
                catch (System.NullReferenceException Ex)
                {
                    CommonLogger.Instance().WriteToLog("fldValidation_EntCred", "TabIndex0", Ex.Message);
                }
                catch (Exception Ex)
                {
                    CommonLogger.Instance().WriteToLog("fldValidation_EntCred", "TabIndex0", Ex.Message);
                    _ctx.Dispose();
                    return null;
                }
            }
            else if (cmbAuthenticationType.SelectedIndex == 3)
            {
                try
                {
                    string samlEndPoint = txtSharePointSiteUrl.Text.Trim();
                    coll = GetAuthenticatedCookies(samlEndPoint);
                    if (coll == null)
                    {
                        coll = GetAuthenticatedCookies(samlEndPoint, samlEndPoint, this, false);
                    }

                    _ctx.ExecutingWebRequest += (sender, e) =>
                    {
                        e.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                        e.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                        foreach (Cookie c in coll)
                        {
                            e.WebRequestExecutor.WebRequest.CookieContainer.Add(c);
                        }
                    };
                    _web = _ctx?.Web;
                    _ctx.Load(_web);
                    _ctx.ExecuteQuery();
                }
                catch (System.NullReferenceException Ex)
                {
                    CommonLogger.Instance().WriteToLog("fldValidation_FedAuth", "TabIndex0", Ex.Message);
                }
                catch (Exception Ex)
                {
                    CommonLogger.Instance().WriteToLog("fldValidation_FedAuth", "TabIndex0", Ex.Message);
                    _ctx.Dispose();
                    return null;
                }
            }
            return _ctx;
        }

        private void btnRemoveMultiMapping_Click(object sender, EventArgs e)
        {
            try
            {
                foreach (DataGridViewRow dgv in tgvMultiListMapping.SelectedRows)
                {
                    try
                    {
                        var nde = (TreeGridNode)dgv;
                        if (nde.Level == 1 && nde.HasChildren)
                        {
                            List<TreeGridNode> updatedNodes = new List<TreeGridNode>();
                            foreach (TreeGridNode childNode in nde.Nodes)
                            {
                                updatedNodes.Add(childNode);
                            }
                            foreach (TreeGridNode childNo in updatedNodes)
                            {
                                try
                                {
                                    nde.Nodes.Remove(childNo);
                                }
                                catch (Exception Ex)
                                {
                                    CommonLogger.Instance().WriteToLog("exchangeconnector", "btnRemoveMultiMapping_Click_foreach", Ex.Message);
                                }
                            }
                            tgvMultiListMapping.Nodes.Remove(nde);
                            tgvMultiListMapping.Update();
                            tgvMultiListMapping.Refresh();
                        }
                        else
                        {
                            if (nde.Parent != null) { nde.Parent.Nodes.Remove(nde); }
                        }
                    }
                    catch (Exception Ex)
                    {
                        CommonLogger.Instance().WriteToLog("exchangeconnector", "btnRemoveMultiMapping_Click", Ex.Message);
                    }
                }
            }
            catch (Exception Ex)
            {
                CommonLogger.Instance().WriteToLog("exchangeconnector", "btnRemoveMultiMapping_Click", Ex.Message);
            }
        }
    }
}
