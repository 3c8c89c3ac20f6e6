/*
 * How the program was started: CommandLineOption.Value is its first command-line argument ("" when
 * it has none). A start by the scheduling component passes "EDCSCHEDULEMGR.JobScheduler".
 */
using System;

namespace ExternalConnector
{
    public static class StartupSettings
    {
        public static class CommandLineOption
        {
            public static string Value
            {
                get
                {
                    string[] args = Environment.GetCommandLineArgs();
                    return args.Length > 1 ? args[1] : string.Empty;
                }
            }
        }
    }
}
