/*
 * The names under which the Exchange wizard, ADUserDetails, ActiveDirectoryDetail and GetRecurrence
 * reach the one logger, Pelvera.Common.Logger.LogManager: each returns that logger.
 */
using Pelvera.Common.Logger;

namespace Pelvera.Windows.Application.Logging
{
    public static class Log
    {
        public static LogManager GetInstance() { return LogManager.GetInstance(); }
        public static void ChangeFileType(LogFileType fileType) { LogManager.SetLogFileType(fileType); }
    }
}

namespace Pelvera.Windows.Application.Log
{
    public static class Log
    {
        public static LogManager GetInstance() { return LogManager.GetInstance(); }
    }
}

namespace ExternalConnector.Tracer
{
    public static class LogCreator
    {
        public static LogManager GetLogObject() { return LogManager.GetInstance(); }
    }
}

namespace ExternalConnector
{
    public sealed class FileLogger
    {
        private static readonly FileLogger instance = new FileLogger();
        public static FileLogger GetSingletonInstance() { return instance; }
        public void WriteToLog(string module, string method, string message) { LogManager.GetInstance().WriteToLog(module, method, message); }
    }

    public partial class ExchangeConnector
    {
        private const string exchg = "ExchangeConnector";
        private const string classNameExchConnector = "ExchangeConnector";

        private static LogManager _Log { get { return Pelvera.Common.Logger.LogManager.GetInstance(); } }

        private static LogManager LogManager() { return Pelvera.Common.Logger.LogManager.GetInstance(); }

        private static class Logger
        {
            public static LogManager GetInstance() { return Pelvera.Common.Logger.LogManager.GetInstance(); }
            public static LogManager getInstance() { return Pelvera.Common.Logger.LogManager.GetInstance(); }
            public static LogManager ConnectorEngine { get { return Pelvera.Common.Logger.LogManager.GetInstance(); } }

            public static class ExternalConnnectorLogWriter
            {
                public static LogManager GetInstance() { return Pelvera.Common.Logger.LogManager.GetInstance(); }
            }
        }

        private static class LogMessage
        {
            public static LogManager GetInstance() { return Pelvera.Common.Logger.LogManager.GetInstance(); }
        }

        private static class CommonLogger
        {
            public static LogManager Instance() { return Pelvera.Common.Logger.LogManager.GetInstance(); }
        }

        private static class Logging
        {
            public static LogManager GetLogger() { return Pelvera.Common.Logger.LogManager.GetInstance(); }
        }

        private static class DataConnectorLogger
        {
            public static LogManager Instance { get { return Pelvera.Common.Logger.LogManager.GetInstance(); } }
        }

        private class DefaultSettings
        {
            public void WriteToLog(string module, string method, string message) { Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog(module, method, message); }
        }

        private class BCS
        {
            public void WriteToLog(string module, string method, string message) { Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog(module, method, message); }
        }
    }
}
