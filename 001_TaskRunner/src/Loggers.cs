/*
 * The names under which the pieces of the runner reach the one logger,
 * Pelvera.Common.Logger.LogManager: the static spellings forward ErrorLogPath and WriteToLog to it,
 * the factories return it (the file type goes to LogManager.SetLogFileType). ErrorLogger is the
 * runner's own (ListToDatabase and OutlookMetadata call it statically, DatabaseWrite through GetInstance()); it is declared in
 * TaskRunner so it is found before ExternalConnector.ErrorLogger.
 */
using Pelvera.Common.Logger;
using Pelvera.Windows.Application.Logging;

namespace TaskRunner
{
    public static class EDCLogger
    {
        public static LogManager GetInstance { get { return LogManager.GetInstance(); } }
        public static void SetLogFileType(LogFileType fileType) { LogManager.SetLogFileType(fileType); }
    }

    public static class ErrorLogger
    {
        public static LogManager GetInstance() { return LogManager.GetInstance(); }
        public static string ErrorLogPath { get { return LogManager.GetInstance().ErrorLogPath; } set { LogManager.GetInstance().ErrorLogPath = value; } }
        public static void WriteToLog(string module, string method, string message) { LogManager.GetInstance().WriteToLog(module, method, message); }
    }

    public static class ErrorHandler
    {
        public static string ErrorLogPath { get { return LogManager.GetInstance().ErrorLogPath; } set { LogManager.GetInstance().ErrorLogPath = value; } }
        public static void WriteToLog(string module, string method, string message) { LogManager.GetInstance().WriteToLog(module, method, message); }
    }

    public static class LogCreator
    {
        public static string ErrorLogPath { get { return LogManager.GetInstance().ErrorLogPath; } set { LogManager.GetInstance().ErrorLogPath = value; } }
        public static void WriteToLog(string module, string method, string message) { LogManager.GetInstance().WriteToLog(module, method, message); }
    }

    public static class AlertHandler { public static LogManager GetInstance() { return LogManager.GetInstance(); } }

    public static class ExportService { public static LogManager GetClientSilverlightService() { return LogManager.GetInstance(); } }

    public static class Data_Arrangement { public static LogManager DataArrangement { get { return LogManager.GetInstance(); } } }

    /// <summary>The logger of one run: GetInstance points the log at the run folder's ErrorLog.</summary>
    public sealed class EDCHandler
    {
        static readonly EDCHandler instance = new EDCHandler();

        public static EDCHandler GetInstance(string logFolder)
        {
            LogManager.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
            return instance;
        }
    }
}
