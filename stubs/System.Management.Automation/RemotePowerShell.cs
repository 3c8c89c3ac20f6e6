// Stand-in for Exchange Online remote PowerShell (System.Management.Automation): a runspace that
// signs in against the mailbox store of the EWS stand-in (EXCHANGE_STUB_ROOT, see
// stubs/Microsoft.Exchange.WebServices/MailStore.cs) and answers Get-Mailbox from it.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Management.Automation.Remoting;
using System.Management.Automation.Runspaces;
using System.Net;
using System.Security;
using System.Xml.Linq;
using Microsoft.Exchange.WebServices.Data;

namespace System.Management.Automation
{
    public sealed class PSCredential
    {
        internal string user;
        internal SecureString password;

        public PSCredential(string userName, SecureString password)
        {
            user = userName;
            this.password = password;
        }
    }

    public class PSPropertyInfo
    {
        internal PSPropertyInfo(object value) { Value = value; }

        public object Value { get; private set; }
    }

    public class PSMemberInfoCollection<T>
    {
        internal Dictionary<string, T> members = new Dictionary<string, T>(StringComparer.OrdinalIgnoreCase);

        public T this[string name] { get { T m; return members.TryGetValue(name, out m) ? m : default(T); } }
    }

    public class PSObject
    {
        public PSMemberInfoCollection<PSPropertyInfo> Properties { get; private set; }

        internal PSObject(IDictionary<string, object> values)
        {
            Properties = new PSMemberInfoCollection<PSPropertyInfo>();
            foreach (KeyValuePair<string, object> v in values)
                Properties.members[v.Key] = new PSPropertyInfo(v.Value);
        }
    }

    public sealed class PowerShell : IDisposable
    {
        string command;

        PowerShell() { }

        public static PowerShell Create() { return new PowerShell(); }

        public Runspace Runspace { get; set; }

        public PowerShell AddCommand(string cmdlet)
        {
            command = cmdlet;
            return this;
        }

        // Get-Mailbox here returns every mailbox, so its ResultSize has nothing to widen.
        public PowerShell AddParameter(string parameterName, object value) { return this; }

        public Collection<PSObject> Invoke()
        {
            if (Runspace == null || !Runspace.opened)
                throw new InvalidOperationException("The runspace is not open.");
            if (!string.Equals(command, "Get-Mailbox", StringComparison.OrdinalIgnoreCase))
                throw new InvalidOperationException("The term '" + command + "' is not recognized as the name of a cmdlet.");
            Collection<PSObject> output = new Collection<PSObject>();
            foreach (XElement mb in MailStore.Mailboxes())
                output.Add(new PSObject(new Dictionary<string, object>
                {
                    { "DisplayName", (string)mb.Attribute("DisplayName") ?? (string)mb.Attribute("SmtpAddress") },
                    { "PrimarySmtpAddress", (string)mb.Attribute("SmtpAddress") },
                }));
            return output;
        }

        public void Dispose() { }
    }
}

namespace System.Management.Automation.Remoting
{
    public enum ProxyAccessType { None, IEConfig }
}

namespace System.Management.Automation.Runspaces
{
    public enum AuthenticationMechanism { Default, Basic }

    public sealed class WSManConnectionInfo
    {
        internal PSCredential credential;

        public WSManConnectionInfo(Uri uri, string shellUri, PSCredential credential) { this.credential = credential; }

        public ProxyAccessType ProxyAccessType { get; set; }
        public AuthenticationMechanism AuthenticationMechanism { get; set; }
        public bool SkipRevocationCheck { get; set; }
        public int MaximumConnectionRedirectionCount { get; set; }
    }

    public static class RunspaceFactory
    {
        public static Runspace CreateRunspace(WSManConnectionInfo connectionInfo) { return new Runspace(connectionInfo); }
    }

    public sealed class Runspace : IDisposable
    {
        WSManConnectionInfo info;
        internal bool opened;

        internal Runspace(WSManConnectionInfo info) { this.info = info; }

        /// <summary>Signs in as the mailbox store's EWS sign-in does (wrong password: refused).</summary>
        public void Open()
        {
            MailStore.SignIn(info.credential.user, new NetworkCredential(string.Empty, info.credential.password).Password, null);
            opened = true;
        }

        public void Close() { opened = false; }

        public void Dispose() { opened = false; }
    }
}
