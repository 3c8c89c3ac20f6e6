/*
 * The names under which the pieces of frmSPDetails reach the one logger,
 * Pelvera.Common.Logger.LogManager (the file type goes to LogManager.SetLogFileType); nested in the
 * form, so the other wizards' classes of the same names stay theirs.
 */
using System;
using Pelvera.Common.Logger;
using Pelvera.Windows.Application.Logging;

namespace ExternalConnector
{
    public partial class frmSPDetails
    {
        private static class mFunctionLibrary
        {
            public static LogManager mLog { get { return LogManager.GetInstance(); } }
            public static void SetLogFileSize(LogFileType fileType) { LogManager.SetLogFileType(fileType); }
        }

        private static class Traces { public static class Log { public static LogManager GetInstance() { return LogManager.GetInstance(); } } }

        private class clsExceptionHandler { public void WriteToLog(string module, string method, string message) { LogManager.GetInstance().WriteToLog(module, method, message); } }

        private static class clsExceptionLog { public static LogManager GetInstance() { return LogManager.GetInstance(); } }

        private static class ConnectorException { public static LogManager Logger() { return LogManager.GetInstance(); } }

        private static class LogHandler { public static LogManager GetLogger(string name) { return LogManager.GetInstance(); } }

        private static class LogHelper { public static LogManager Instance { get { return LogManager.GetInstance(); } } }

        private static class ExceptionViewer
        {
            /// <summary>Writes the whole exception (type, message, stack) to the log.</summary>
            public static void WriteErrorLog(Exception ex) { LogManager.GetInstance().WriteToLog("ExceptionViewer", "WriteErrorLog", ex.ToString()); }
        }
    }
}
