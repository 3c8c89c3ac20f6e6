/*
 * How a task signs in to the SharePoint site it publishes its export to: AuthType is the index of
 * the authentication chosen (0 Windows, 1 Forms, 2 Office 365, 3 Federated), PublishWndCredType
 * the Windows credential kind, and the user name and password (or "StoredCredentials" for a
 * stored profile).
 */
namespace ExternalConnector
{
    public class PublishAuthTypes
    {
        public int AuthType;
        public string UserName;
        public string PassWord;
        public string PublishWndCredType;
    }
}
