/*
 * The product's name, version and copyright, and the licence state the licence check found at
 * start-up. EvalTypeEnum carries the numbers of the licence engine (003 LicenseUtilities.LicenseType),
 * whose result the callers cast to it: 0 means no valid licence, which is also what the engine
 * returns for an expired trial.
 */
namespace ExternalConnector
{
    public static class Product
    {
        public enum EvalTypeEnum
        {
            Unlicensed = 0,
            Expired = Unlicensed,
            None = Unlicensed,
            Eval = 1,
            Std = 2,
            NFR = 3,
            Multi = 4,
            Consulting = 5,
            Free = 6
        }

        public const string ProductName = "ExternalDataConnector";
        public const string FullName = "External Data Connector for SharePoint";
        public const string Version = "2.0";
        public const string ShortVersion = "2x";
        public const string CopyRight = "Copyright © Pelvera";

        public static EvalTypeEnum EvalType;
        public static bool isEvalPeriodExpired;
        public static bool isEvalPeriodStarted;
    }
}
