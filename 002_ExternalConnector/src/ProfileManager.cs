/*
 * Keeps named profiles as generic entries in the credential manager through StoredCredential,
 * tagged with a fixed description so that only entries carrying that tag count as profiles when
 * listing or checking. Passwords pass through CryptoHelper.Encrypt with the fields and constants
 * declared here before being saved, and back through CryptoHelper.Decrypt when read, so the store
 * holds only the transformed text. A read splits the stored user name into domain and user and
 * hands back a NetworkCredential. Failures are logged through DBLogger and surface as false, an
 * empty list or the process default credentials instead of exceptions.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Runtime.InteropServices;
using System.Security;

using Pelvera.Windows.Management;


namespace ExternalConnector
{    
    public class ProfileManager
    {
        /// <summary>
        /// This field, the salt and the constants below form the argument set passed to every
        /// Encrypt and Decrypt call; they must stay unchanged for Decrypt to receive the same
        /// values Encrypt used when a password was saved.
        /// </summary>
        string mProfilesecure = "profilesecure";
        string msalt = "storedcredential";
        
        private const int Iterations = 1000;
        private const string PassPhrase = "<passphrase>";
        private const int KeySize = 256;
        /// <summary>
        /// Tag written on every saved profile; IsProfileExists and GetProfiles compare against it
        /// case-insensitively.
        /// </summary>
        private const string mDescription = "Pelvera Stored Profile";

        /// <summary>
        /// Loads the profile, turns its stored password back into plain text and builds a
        /// NetworkCredential from it.
        /// </summary>
        public ICredentials GetNetworkCredential(string profileName)
        {
            StoredCredential storedCredential = null;
            // Returned unchanged when the profile does not pass IsProfileExists or when any step
            // below throws.
            ICredentials networkCredential = CredentialCache.DefaultCredentials;

            string userName = null;
            string password = null;
            string domainName = string.Empty;
            if (IsProfileExists(profileName))
            {
                try
                {
                    storedCredential = new StoredCredential(profileName, StoredCredentialType.Generic);
                    storedCredential.Load();
                    // The SecureString is copied into an unmanaged BSTR to read it as a string;
                    // the finally block zeroes and frees that copy even if Decrypt throws.
                    IntPtr bstr = Marshal.SecureStringToBSTR(storedCredential.Password);
                    try
                    {
                        password = Marshal.PtrToStringBSTR(bstr);
                        password = CryptoHelper.Decrypt(password, mProfilesecure, msalt, Iterations, PassPhrase, KeySize);
                    }
                    finally
                    {
                        Marshal.ZeroFreeBSTR(bstr);
                    }
                    string domainandUserName = storedCredential.UserName;
                    if (domainandUserName.Contains(@"\"))
                    {
                        domainName = domainandUserName.Substring(0, domainandUserName.IndexOf(@"\"));
                        userName = domainandUserName.Substring(domainandUserName.IndexOf(@"\") + 1);
                    }
                    else
                    {
                        userName = domainandUserName;
                    }
                    networkCredential = new NetworkCredential(userName, password, domainName);
                }
                catch (Exception ex)
                {
                    DBLogger.GetLogger().WriteToLog("ProfileManagerBase", "GetNetworkCredential", profileName, ex.Message);
                }
                finally
                {
                    if (storedCredential != null)
                    {
                        storedCredential.Dispose();
                        storedCredential = null;
                    }
                }
            }
            return networkCredential;
        }

        /// <summary>
        /// True only when a generic credential with this name exists and its description equals the
        /// profile tag; a load failure is logged and yields false.
        /// </summary>
        public bool IsProfileExists(string profileName)
        {
            bool blnExist = false;
            
            if (StoredCredential.Exists(profileName, StoredCredentialType.Generic))
            {
                StoredCredential storedCredential = null;
                try
                {
                    storedCredential = new StoredCredential(profileName, StoredCredentialType.Generic);
                    storedCredential.Load();
                    blnExist = string.Equals(storedCredential.Description, mDescription, StringComparison.InvariantCultureIgnoreCase);
                }
                catch (Exception ex)
                {
                    DBLogger.GetLogger().WriteToLog("ProfileManagerBase", "IsProfileExists", profileName, ex.Message);
                }
                finally
                {
                    if (storedCredential != null)
                    {
                        storedCredential.Dispose();
                        storedCredential = null;
                    }
                }
            }

            return blnExist;
        }

        /// <summary>
        /// Enumerates every cached credential, keeps generic ones carrying the profile tag, and
        /// returns their target names; never returns null.
        /// </summary>
        public string[] GetProfiles()
        {
            List<string> lstProfiles = new List<string>();

            try
            {
                using (StoredCredentialCache storedCredentialCache = new StoredCredentialCache("*"))
                {
                    foreach (StoredCredential storedCredential in storedCredentialCache)
                    {
                        if (storedCredential.Type == StoredCredentialType.Generic && string.Equals(storedCredential.Description, mDescription, StringComparison.InvariantCultureIgnoreCase))
                        {
                            lstProfiles.Add(storedCredential.TargetName);
                        }
                    }
                }
            
            }
            catch (Exception ex)
            {
                DBLogger.GetLogger().WriteToLog("ProfileManagerBase", "GetProfiles", ex.Message);
            }

            // If enumeration throws partway, the names collected before the failure are still
            // returned.
            lstProfiles.TrimExcess();
            return lstProfiles.ToArray();
        }

        /// <summary>
        /// The existence test uses StoredCredential.Exists rather than IsProfileExists, so any
        /// generic credential with this target, tagged or not, blocks the add and returns false
        /// without logging. The name is saved as both target and user name with Enterprise
        /// persistence and the profile tag.
        /// </summary>
        public bool AddProfile(string userName, string password)
        {
            SecureString securePassword =null ;
            StoredCredential storedCredential = null;
            bool blnResult = false;
            try
            {
                if (!StoredCredential.Exists(userName, StoredCredentialType.Generic))
                {
                    securePassword= new SecureString();
                    // The encrypted text, not the typed password, is what gets copied char by char
                    // into the SecureString and saved.
                    password = CryptoHelper.Encrypt(password, mProfilesecure, msalt, Iterations, PassPhrase, KeySize);
                    foreach (char item in password)
                    {
                        securePassword.AppendChar(item);
                    }
                    storedCredential = new StoredCredential(userName, StoredCredentialType.Generic, userName, securePassword, StoredCredentialPersistence.Enterprise, mDescription);            
                    storedCredential.Save();
                    blnResult = true;
                }
            }
            catch (Exception ex)
            {
                blnResult = false;
                DBLogger.GetLogger().WriteToLog("ProfileManager", "AddProfile()", ex.Message);
            }
            finally
            {
                if (storedCredential != null)
                {
                    storedCredential.Dispose();
                    storedCredential = null;
                }
                if (securePassword != null )
                {
                    securePassword.Dispose();
                    securePassword = null;
                }
            }
            return blnResult;
        }

        /// <summary>
        /// Works only on entries passing IsProfileExists; the existing entry is loaded so its user
        /// name and description are kept and only the password is replaced. Returns false for a
        /// missing profile or any failure.
        /// </summary>
        public bool UpdateProfile(string userName, string password)
        {
            SecureString securePassword = null;
            StoredCredential storedCredential = null;
            bool blnResult = false;
            if (IsProfileExists(userName))
            {
                try
                {
                    storedCredential = new StoredCredential(userName, StoredCredentialType.Generic);
                    storedCredential.Load();
                    
                    securePassword = new SecureString();
                    password = CryptoHelper.Encrypt(password, mProfilesecure, msalt, Iterations, PassPhrase, KeySize);
                    foreach (char item in password)
                    {
                        securePassword.AppendChar(item);
                    }
                    storedCredential.Password = securePassword;
                    storedCredential.Save();
                    blnResult = true;
                }
                catch (Exception ex)
                {                    
                    DBLogger.GetLogger().WriteToLog("ProfileManager", "UpdateProfile()", ex.Message);
                }
                finally
                {
                    if (storedCredential != null)
                    {
                        storedCredential.Dispose();
                        storedCredential = null;
                    }
                    if (securePassword != null)
                    {
                        securePassword.Dispose();
                        securePassword = null;
                    }
                }
            }
            return blnResult;
        }

        /// <summary>
        /// Deletes by name and generic type without the description check IsProfileExists applies;
        /// returns true unless Delete throws.
        /// </summary>
        public bool Remove(string profileName)
        {
            bool blnResult = true;            
            try
            {
                StoredCredential.Delete(profileName, StoredCredentialType.Generic);
            }
            catch (Exception ex)
            {
                DBLogger.GetLogger().WriteToLog("ProfileManagerDialog", "Remove", ex.Message);
                blnResult = false;
            }
            return blnResult;
        }                     
    }
}
