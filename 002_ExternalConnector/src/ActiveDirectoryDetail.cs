using System;
using System.Collections.Generic;
using System.DirectoryServices;
using System.Xml.Serialization;
using System.Windows;

using Pelvera.Common.Logger;


namespace ExternalConnector
{
    [Serializable]
    public class ActiveDirectoryDetail
    {
        private const string activeDirectoryQuery = "(&(objectCategory=person)(objectClass=user)(|(homeMDB=*)(msExchHomeServerName=*)))";
        private const string formatOfAdsPath = "LDAP://{0}/{1}";
        private const string defaultNamingContextName = "defaultNamingContext";

        // Properties
        // To fetch the users.
        private ADQueryOptions actOptions;

        private string userName = string.Empty;
        [XmlAttribute]
        public string Username
        {
            get { return userName; }
            set { userName = value; }
        }

        private string password = string.Empty;
        [XmlAttribute]
        public string Password
        {
            get { return password; }
            set { password = value; }
        }

        private string domainControllerName = string.Empty;

        [XmlAttribute]
        public string DomainControllerName
        {
            get { return domainControllerName; }
            set { domainControllerName = value; }
        }

        // This is for the query path.
        public string AdsPath
        {
            get { return string.Format(formatOfAdsPath, domainControllerName, GetDefaultNamingContext()); }
        }

        // This is for the configuration path.
        public string AdsPath1
        {
            get { return string.Format(formatOfAdsPath, domainControllerName, "CN=Configuration," + GetDefaultNamingContext()); }
        }
        private string exchangePath = string.Empty;

        /// <summary>
        /// Get the exchange path.
        /// </summary>
        /// <param name="exchServerName">Exchange server name.</param>
        /// <returns>Legacy exchange dn.</returns>
        private string GetExchangePath(string exchServerName)
        {
            string exchangeLegacyDN = string.Empty;
            try
            {
                DirectoryEntry entry = GetDirectoryObject(AdsPath1);
                string filter = "(objectCategory=msExchExchangeServer)";

                using (entry)
                if (entry != null)
                {
                    using (DirectorySearcher userSearcher = new DirectorySearcher(entry, filter, new string[] { "Name", "legacyexchangedn"}))
                    {
                        using (SearchResultCollection resultCol = userSearcher.FindAll())
                        if (resultCol.Count > 0)
                        {
                            foreach (SearchResult result in resultCol)
                            {
                                if (exchServerName == result.Properties["Name"][0].ToString())
                                {
                                    exchangeLegacyDN = result.Properties["legacyexchangedn"][0].ToString();
                                }
                            }
                        }
                    }
                }
            }
            catch (System.Runtime.InteropServices.COMException cex)
            {
                System.Windows.Forms.MessageBox.Show(cex.Message, "Get ExchangePath", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message, "Get ExchangePath", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }

            return exchangeLegacyDN;
        }

        /// <summary>
        /// To retrive the value for the Default naming context from the active 
        /// directory.
        /// </summary>
        /// <remarks>
        /// It will gets the fully qualified domain name for the user. 
        /// </remarks>
        /// <returns>Domain name of the target user</returns>
        private string GetDefaultNamingContext()
        {
            // To query the current directory
            // This is a standard active directory path.
            string defaultNamingPath = string.Format("LDAP://{0}/RootDse", domainControllerName);
            // To store the value of the default naming context.
            string domainQualifiedName = string.Empty;

            try
            {
                using (DirectoryEntry entry = GetDirectoryObject(defaultNamingPath))
                if (entry != null)
                {
                    domainQualifiedName = entry.Properties[defaultNamingContextName].Value.ToString();
                }              
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message, "Domain Name", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
            return domainQualifiedName;
        }

        /// <summary>
        /// To return the Directory Entry object
        /// </summary>
        /// <param name="adsPath"></param>
        /// <returns></returns>
        private DirectoryEntry GetDirectoryObject(string adsPath)
        {
            // To instantiate the Directory Entry object
            DirectoryEntry entry = null;

            try
            {
                //
                // If the ADS path is null or empty, return null.Otherwise the exception will be throws.
                //
                if (string.IsNullOrEmpty(adsPath))
                    return entry;
                
                if (string.IsNullOrEmpty(password))
                    entry = new DirectoryEntry(adsPath);
                else
                    entry = new DirectoryEntry(adsPath, userName, password);                
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message, "Directory Entry", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }

            return entry;
        }        

        /// <summary>
        /// To retrieve the users details.Default value of the search result will be 50.
        /// </summary>
        /// <returns>List of ADUserDetails</returns>
        /// <exception cref="System.Runtime.InteropServices.COMException">If there is a problem in connecting NT authentication.
        /// </exception>
        public List<ADUserDetails> GetUsers()
        {
            List<ADUserDetails> userDetails = new List<ADUserDetails>();                  
            try
            {
                DirectoryEntry entry = GetDirectoryObject(AdsPath);                                         
                using (entry)
                if (entry != null)
                {
                    using (DirectorySearcher userSearcher = new DirectorySearcher(entry, Query, new string[] {"name", "displayName","objectsid", "mail", "department", "description" ,"msExchHomeServerName" }))
                    {
                        //
                        // To return the complete search results, the page size should be set to maximum value.
                        // Otherwise, it will return only 50 users.
                        //
                        userSearcher.PageSize = 1000;
                        using (SearchResultCollection searchResult = userSearcher.FindAll())
                        if (searchResult.Count > 0)
                        {
                            foreach (SearchResult sresult in searchResult)
                            {
                                userDetails.Add(new ADUserDetails(sresult));
                            }                            
                        }
                    }               
                }
            }
            catch (System.Runtime.InteropServices.COMException cex)
            {
                FileLogger logger = FileLogger.GetSingletonInstance();
                logger.WriteToLog(this.GetType().Name, "getusers()", cex.Message);
                throw;
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message, "Get Users", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
            return userDetails;
        }

        /// <summary>
        /// Default Query to be used to look the Organization unit.
        /// </summary>
        public string Query
        {
            get { return activeDirectoryQuery; }
            
        }

        /// <summary>
        /// To set the option for the query.
        /// </summary>
        public ADQueryOptions Option
        {
            get { return actOptions; }
            set { actOptions = value; }
        }

        public ActiveDirectoryDetail()
        {
            actOptions = ADQueryOptions.AllUsers;
        }

        public ActiveDirectoryDetail(ADQueryOptions option)
        {
            actOptions = option;
        }
    }

}
