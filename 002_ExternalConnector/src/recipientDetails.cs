/*
 * Holds a recipient's SMTP address and display name, and a list of such recipients.
 */
namespace ExternalConnector
{
    using System.Collections.Generic;

    public class RecipientDetails
    {
        public string smtpAddress { get; set; }
        public string displayName { get; set; }
    }

    public class RecipientListDetails
    {
        public List<RecipientDetails> recipientDetails { get; set; }
    }
}
