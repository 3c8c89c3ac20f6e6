/*
 * The names under which the DBtoSPLibrary files reach the one logger,
 * Pelvera.Common.Logger.LogManager (the file type goes to LogManager.SetLogFileType).
 */
using Pelvera.Common.Logger;
using Pelvera.Windows.Application.Logging;

namespace ExternalConnector
{
    public static class Gateway
    {
        public static LogManager Instance { get { return LogManager.GetInstance(); } }
        public static void prepareDayWiseLogFile(LogFileType fileType) { LogManager.SetLogFileType(fileType); }
    }

    public static class ErrMsg { public static LogManager CreateErrorLog() { return LogManager.GetInstance(); } }

    public static class PassportHelper { public static LogManager GetInstance() { return LogManager.GetInstance(); } }

    public static class LogHelper { public static LogManager log { get { return LogManager.GetInstance(); } } }

    public class LogWriter
    {
        public void WriteToLog(string module, string method, string message) { LogManager.GetInstance().WriteToLog(module, method, message); }
    }
}
