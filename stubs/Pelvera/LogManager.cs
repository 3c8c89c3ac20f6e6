/*
 * Stands in for the maker's logging library (Pelvera.Common.Logger), the one logger of the suite.
 * WriteToLog appends one line per call (time, module, method, message[, extra]) to
 * <ProductName>ErrorLog.txt in the folder the caller sets as ErrorLogPath (the data folder's
 * ErrorLog). Like any logger it never throws: a line it cannot write, or written before a folder
 * is set, is dropped.
 */
using System;
using System.IO;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.Common.Logger
{
    public class LogManager
    {
        private static readonly LogManager instance = new LogManager();
        private static readonly object sync = new object();
        private static LogFileType fileType;

        public static LogManager GetInstance()
        {
            return instance;
        }

        public static void SetLogFileType(LogFileType type)
        {
            fileType = type;
        }

        public string ErrorLogPath { get; set; }
        public string ProductName { get; set; }
        public string ProductLongName { get; set; }
        public string GatewaySignalName { get; set; }
        public string ProductVersion { get; set; }

        public void WriteToLog(string module, string method, string message)
        {
            WriteToLog(module, method, message, null);
        }

        public void WriteToLog(string module, string method, string message, string extra)
        {
            try
            {
                if (string.IsNullOrEmpty(ErrorLogPath))
                {
                    return;
                }
                Directory.CreateDirectory(ErrorLogPath);
                string fileName = ProductName + "ErrorLog" + (fileType == LogFileType.DAILY ? DateTime.Now.ToString("_yyyyMMdd") : "") + ".txt";
                string line = string.Format("{0:yyyy-MM-dd HH:mm:ss}\t{1}\t{2}\t{3}", DateTime.Now, module, method, message) + (extra == null ? "" : "\t" + extra);
                lock (sync)
                {
                    File.AppendAllText(Path.Combine(ErrorLogPath, fileName), line + Environment.NewLine);
                }
            }
            catch (Exception)
            {
            }
        }
    }
}
