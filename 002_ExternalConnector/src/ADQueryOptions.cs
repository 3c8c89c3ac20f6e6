/*
 * Numbered options naming which set of user accounts a query covers.
 */
namespace ExternalConnector
{
    public enum ADQueryOptions
    {
        DisableUser = 0,
        DeletedUser = 1,
        LastLogOnUser = 2,
        AccountExpireUser = 3,
        AllUsers = 4,
    }
}
