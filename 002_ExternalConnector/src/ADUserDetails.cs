/*
 * Holds the name, mail address, department, description and home server string of one mailbox
 * user, and can list mailboxes from a remote PowerShell session. An instance is filled in one of
 * two ways. Either the constructor copies matching attributes from a directory SearchResult, or
 * EnumerateOnlineRecipients opens a WSMan runspace, runs Get-Mailbox, and builds one instance per
 * returned object. Failures are shown in a message box or written through FileLogger rather than
 * thrown. Callers therefore get empty strings or a partial or empty list instead of an exception.
 */
using System;
using System.Collections.Generic;
using System.DirectoryServices;


using System.Management.Automation; //PSCredential
using System.Collections.ObjectModel;// Collection
using System.Management.Automation.Runspaces;
using Pelvera.Common.Logger;
using System.Net;
using System.Windows;
using System.Security;
using System.Management;

namespace ExternalConnector
{
    /// <summary>
    /// Stores the AD user details for the mail user.
    /// </summary>
    public class ADUserDetails
    {
        /// <summary>
        /// Result kept from construction and read only by LoadProperties; it is null for instances
        /// made with the parameterless constructor.
        /// </summary>
        private SearchResult sresult;

        /// <summary>
        /// Each backing field starts as string.Empty, so an attribute missing from the result reads
        /// as empty rather than null.
        /// </summary>
        private string username = string.Empty;
        public string Name
        {
            get { return username; }
        }

        private string mailaddress = string.Empty;
        public string Email
        {
            get { return mailaddress; }
        }

        private string userdepartment = string.Empty;
        public string Department
        {
            get { return userdepartment; }
        }

        private string userdescription = string.Empty;
        public string Description
        {
            get { return userdescription; }
        }

        private string homeServer = string.Empty;
        public string HomeServer
        {
            get { return homeServer; }
        }

        /// <summary>
        /// The result must be stored before LoadProperties runs, because that method reads it from
        /// the field.
        /// </summary>
        public ADUserDetails(SearchResult sresult)
        {
            this.sresult = sresult;
            LoadProperties();
        }

        /// <summary>
        /// Leaves every field empty; EnumerateOnlineRecipients uses it and then sets username and
        /// mailaddress directly.
        /// </summary>
        public ADUserDetails()
        {
            
        }

        /// <summary>
        /// To load the properties from the search object.
        /// </summary>
        private void LoadProperties()
        {
            try
            {
                if (this.sresult != null)
                {
                    ResultPropertyCollection rpc = this.sresult.Properties;
                    // When an attribute holds several values, each value is visited in turn, so
                    // the last one wins; a two-valued description keeps only its second value.
                    foreach (string pname in rpc.PropertyNames)
                    {
                        foreach (object value in this.sresult.Properties[pname])
                        {
                            // Matching ignores case, so "Name" or "NAME" also match; other
                            // requested attributes such as displayName and objectsid fall through
                            // every test and are dropped.
                            if (string.Equals("name", pname, StringComparison.InvariantCultureIgnoreCase))
                                this.username = value.ToString();
                            if (string.Equals("mail", pname, StringComparison.InvariantCultureIgnoreCase))
                                this.mailaddress = value.ToString();
                            if (string.Equals("department", pname, StringComparison.InvariantCultureIgnoreCase))
                                this.userdepartment = value.ToString();
                            if (string.Equals("description", pname, StringComparison.InvariantCultureIgnoreCase))
                                this.userdescription = value.ToString();
                            if (string.Equals("msExchHomeServerName", pname, StringComparison.InvariantCultureIgnoreCase))
                                this.homeServer = value.ToString();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Loading stops at the failing value, and fields already set keep what they were
                // given.
                System.Windows.Forms.MessageBox.Show(ex.Message, "Load Properties", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }
        
        /// <summary>
        /// Enumerate the recipients for the O365.
        /// </summary>
        /// <param name="securePassword"></param>
        /// <param name="UserName"></param>
        /// <returns></returns>
        public List<ADUserDetails> EnumerateOnlineRecipients(SecureString securePassword, string UserName)
        {
            // Returned on every path, so a failure yields an empty list or the recipients gathered
            // before the error.
            List<ADUserDetails> recipients = new List<ADUserDetails>();

            try
            {
                PSCredential psCredential = new PSCredential(UserName, (SecureString)securePassword);
                
                WSManConnectionInfo connectionInfo = new WSManConnectionInfo((new System.Uri("https://outlook.office365.com/powershell-liveid/")),
                    "http://schemas.microsoft.com/powershell/Microsoft.Exchange", psCredential);

                // The proxy is taken from the Internet Explorer settings only when
                // IsProxyConfigured finds a default proxy address.
                if (IsProxyConfigured())
                {
                    //
                    // Assuming that there will be a proxy server on the environment. 
                    // Actually, there may not be any proxy in-place.
                    //
                    connectionInfo.ProxyAccessType = System.Management.Automation.Remoting.ProxyAccessType.IEConfig;

                }
                // Without the Authentication mechanism, we secure connection will be failed with below exception.
                // [outlook.office365.com] Connecting to remote server failed with the following
                // error message : Connecting to remote server failed with the following error
                // message : The SSL connection could not be established, see inner exception.
                // For more information, see the about_Remote_Troubleshooting Help topic.

                connectionInfo.AuthenticationMechanism = System.Management.Automation.Runspaces.AuthenticationMechanism.Basic;
                connectionInfo.SkipRevocationCheck = false;  // check the server certificate against its revocation list
                // Allows the connection to follow up to four redirections while it is being set
                // up.
                connectionInfo.MaximumConnectionRedirectionCount = 4;

                // Created before the inner try so that the finally block can close and dispose it
                // whatever happens.
                Runspace runspace = RunspaceFactory.CreateRunspace(connectionInfo);
                PowerShell powerShell = null;

                try
                {
                    runspace.Open();
                    // ResultSize Unlimited asks Get-Mailbox for every mailbox instead of stopping
                    // at the cmdlet's default cap.
                    powerShell = PowerShell.Create().AddCommand("Get-Mailbox").AddParameter("ResultSize", "Unlimited");
                    powerShell.Runspace = runspace;

                    // Invoke blocks until the remote command has finished and all of its output
                    // has been collected.
                    Collection<PSObject> PSOutput = powerShell.Invoke();
                    foreach (PSObject output in PSOutput)
                    {
                        
                        ADUserDetails recipientDetails = new ADUserDetails();
                        // Only the display name and primary SMTP address are copied, so
                        // department, description and home server stay empty for these recipients;
                        // if either property is missing, the exception ends the loop and earlier
                        // entries remain in the list.
                        recipientDetails.username = output.Properties["DisplayName"].Value.ToString();
                        recipientDetails.mailaddress = output.Properties["PrimarySmtpAddress"].Value.ToString();
                        recipients.Add(recipientDetails);

                    }
                }
                catch (Exception ex)
                {
                    // Logged and not rethrown, so the caller sees only the list, with no sign of
                    // the error.
                    FileLogger logger = FileLogger.GetSingletonInstance();
                    logger.WriteToLog("ActiveDirectoryDetail", "EnumerateRecipients", ex.Message);
                }
                finally
                {
                    // Cleanup has its own try so that an error while closing is logged instead of
                    // escaping the method.
                    try
                    {
                        runspace.Close();
                        runspace.Dispose();
                        runspace = null;

                        powerShell.Dispose();
                        powerShell = null;
                        psCredential = null;
                    }
                    catch (Exception ex)
                    {
                        FileLogger logger = FileLogger.GetSingletonInstance();
                        logger.WriteToLog("ActiveDirectoryDetail", "EnumerateRecipients", ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                // Catches failures from building the credential or connection settings, before any
                // runspace exists.
                FileLogger logger = FileLogger.GetSingletonInstance();
                logger.WriteToLog("ActiveDirectoryDetail", "EnumerateRecipients", ex.Message);
            }

            return recipients;
        }

        /// <summary>
        /// Returns true when the system default proxy has a non-empty absolute URI. If reading that
        /// address throws, for example because it is null, the exception is caught and false is
        /// returned.
        /// </summary>
        private static bool IsProxyConfigured()
        {
            bool blnIsProxy = false;

            try
            {
                //
                // It will return absolute URI that is same as requested URI if there is no proxy on the environment.
                //

                WebProxy proxy = (WebProxy)WebProxy.GetDefaultProxy();

                if (proxy.Address.AbsoluteUri != string.Empty)
                {
                    blnIsProxy = true;
                }
            }
            catch (Exception )
            {
                blnIsProxy = false;
            }
            return blnIsProxy;
        }
    }

}
