/*
 * Nested data holders pairing a SharePoint column's internal name with its settings: numeric
 * bounds, choice values, or lookup target.
 */
using Microsoft.SharePoint.Client;

namespace TaskRunner
{
    /// <summary>
    /// Represents Main Form Task Runner.
    /// </summary>
    public partial class frmTaskRunner : System.Windows.Forms.Form
    {
        #region Private Class Member

        /// <summary>
        /// Bounds are held as double, and nothing here requires the minimum to stay at or below the
        /// maximum.
        /// </summary>
        class NumberField
        {
            public string FldInternalName { get; set; }
            public double FldMinValue { get; set; }
            public double FldMaxValue { get; set; }
        }

        class CurrencyField
        {
            public string FldInternalName { get; set; }
            public double FldMinValue { get; set; }
            public double FldMaxValue { get; set; }
        }

        class ChoiceField
        {
            /// <summary>
            /// Kept under this name; choice settings are reached through FldInternamName.
            /// </summary>
            public string FldInternamName { get; set; }
            public string[] FldChoices { get; set; }
        }

        class LookUpFieldInfo
        {
            public string FldInternalName { get; set; }
            /// <summary>
            /// List and Field are SharePoint client types giving the lookup's target list and a
            /// field from it.
            /// </summary>
            public List LookUpList { get; set; }
            public Field LookUpField { get; set; }
        }

        #endregion Private Class Member
    }
}
