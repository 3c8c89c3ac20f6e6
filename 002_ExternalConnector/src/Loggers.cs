/*
 * The names under which the files reach the one logger, Pelvera.Common.Logger.LogManager: each
 * returns that logger (the file type goes to LogManager.SetLogFileType).
 */
using Pelvera.Common.Logger;
using Pelvera.Windows.Application.Logging;

namespace ExternalConnector
{
    public static class DBLogger { public static LogManager GetLogger() { return LogManager.GetInstance(); } }

    public static class ConnectionParameters { public static LogManager GetLogmanagerInstance() { return LogManager.GetInstance(); } }

    public static class LogFile { public static LogManager Current() { return LogManager.GetInstance(); } }

    public static class ErrorLogger
    {
        public static LogManager GetInstance() { return LogManager.GetInstance(); }
        public static void Initialize(LogFileType fileType) { LogManager.SetLogFileType(fileType); }
    }

    public static class SPDataCopy
    {
        public static LogManager Logger { get { return LogManager.GetInstance(); } }
        public static LogFileType LogFileType { set { LogManager.SetLogFileType(value); } }
    }

    public static class ExceptionLogger { public static LogManager GetExceptionLogger() { return LogManager.GetInstance(); } }

    public static partial class Logger
    {
        public static class JalnovexLoggingFactory { public static LogManager getJalnovexLoggingInstance() { return LogManager.GetInstance(); } }
        public static LogManager GetLogger() { return LogManager.GetInstance(); }
        public static LogManager getInstance() { return LogManager.GetInstance(); }
        public static LogManager GetInstance() { return LogManager.GetInstance(); }
        public static void WriteToLog(string module, string method, string message) { LogManager.GetInstance().WriteToLog(module, method, message); }
    }
}
