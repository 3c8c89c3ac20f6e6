/*
 * Stands in for the maker's log file kinds (Pelvera.Windows.Application.Logging). The callers name
 * the one plain text log under several spellings; DAILY starts a new file each day.
 */
namespace Pelvera.Windows.Application.Logging
{
    public enum LogFileType
    {
        TextFile = 0,
        Text = TextFile,
        log = TextFile,
        ErrorLog = TextFile,
        ERROR = TextFile,
        Server = TextFile,
        DAILY = 1
    }
}
