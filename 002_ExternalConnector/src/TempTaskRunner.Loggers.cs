/*
 * The names under which the pieces of TempTaskRunner reach the one logger,
 * Pelvera.Common.Logger.LogManager: factories return it; the static spellings, and the spellings
 * used as a type (LoggerAlias), forward ErrorLogPath and WriteToLog to it.
 */
using Pelvera.Common.Logger;
using Pelvera.Windows.Application.Logging;

namespace ExternalConnector
{
    public class LoggerAlias
    {
        public string ErrorLogPath { get { return LogManager.GetInstance().ErrorLogPath; } set { LogManager.GetInstance().ErrorLogPath = value; } }
        public void WriteToLog(string module, string method, string message) { LogManager.GetInstance().WriteToLog(module, method, message); }
    }

    public class ErrorLog : LoggerAlias { public static LogManager GetInstance() { return LogManager.GetInstance(); } }

    public class GenericLogger : LoggerAlias { public static readonly GenericLogger Instance = new GenericLogger(); }

    public static class ErrorHandlerLib
    {
        public static string ErrorLogPath { get { return LogManager.GetInstance().ErrorLogPath; } set { LogManager.GetInstance().ErrorLogPath = value; } }
        public static void WriteToLog(string module, string method, string message) { LogManager.GetInstance().WriteToLog(module, method, message); }
    }

    public static class ScribeMessage
    {
        public static string ErrorLogPath { get { return LogManager.GetInstance().ErrorLogPath; } set { LogManager.GetInstance().ErrorLogPath = value; } }
        public static void WriteToLog(string module, string method, string message) { LogManager.GetInstance().WriteToLog(module, method, message); }
    }

    public static class ErrHandler
    {
        public static string ErrorLogPath { get { return LogManager.GetInstance().ErrorLogPath; } set { LogManager.GetInstance().ErrorLogPath = value; } }
        public static void WriteToLog(string module, string method, string message) { LogManager.GetInstance().WriteToLog(module, method, message); }
    }

    public static class ErrorLogClass
    {
        public static string ErrorLogPath { get { return LogManager.GetInstance().ErrorLogPath; } set { LogManager.GetInstance().ErrorLogPath = value; } }
        public static void WriteToLog(string module, string method, string message) { LogManager.GetInstance().WriteToLog(module, method, message); }
    }
}

namespace ErrorLogging
{
    public static class ErrorLogger
    {
        public static LogManager Instance() { return LogManager.GetInstance(); }
        public static void Initialize(LogFileType fileType) { LogManager.SetLogFileType(fileType); }
    }
}

namespace FennodexLoggerLib
{
    public class Logger : ExternalConnector.LoggerAlias { public static Logger GetLogger() { return instance; } static readonly Logger instance = new Logger(); }
}

namespace Pelvera.Common.Logger
{
    public static class Log
    {
        public static string ErrorLogPath { get { return LogManager.GetInstance().ErrorLogPath; } set { LogManager.GetInstance().ErrorLogPath = value; } }
        public static void WriteToLog(string module, string method, string message) { LogManager.GetInstance().WriteToLog(module, method, message); }
    }
}
