/*
 * An empty class holding only a parameterless constructor, with no behavior.
 */
namespace ExternalConnector
{
    public class CsvExport
    {
        public CsvExport()
        {

        }
    }
}
