/*
 * The count query of the wizard's source query: the query builder (MainForm) writes it, the
 * wizard's query check reads it.
 */
namespace ExternalConnector
{
    public partial class frmSPDetails : System.Windows.Forms.Form
    {
        public static string countQuery = string.Empty;
    }
}
