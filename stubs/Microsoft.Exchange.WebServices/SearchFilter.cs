// Stand-in for the EWS Managed API (Microsoft.Exchange.WebServices.Data): property definitions,
// search filters (evaluated here against the items of the mailbox store) and recurrence patterns
// (read from the <Recurrence> element of an item's .eml.xml, see Item.cs).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.Exchange.WebServices.Data
{
    public abstract class PropertyDefinitionBase
    {
        internal abstract object ValueOf(Item item);
    }

    public class PropertyDefinition : PropertyDefinitionBase
    {
        Func<Item, object> read;

        internal PropertyDefinition(Func<Item, object> read) { this.read = read; }

        internal override object ValueOf(Item item) { return read(item); }
    }

    public enum MapiPropertyType { String }

    public class ExtendedPropertyDefinition : PropertyDefinitionBase
    {
        public ExtendedPropertyDefinition(int tag, MapiPropertyType mapiType)
        {
            Tag = tag;
            MapiType = mapiType;
        }

        internal int Tag { get; private set; }
        internal MapiPropertyType MapiType { get; private set; }

        /// <summary>PR_SENDER_NAME (0x0C1A) and PR_BODY (0x1000) are answered.</summary>
        internal override object ValueOf(Item item)
        {
            if (Tag == 0x0C1A)
                return item.S("SenderName") ?? new EmailAddressCollection(item.entity.Header("Sender") ?? item.entity.Header("From")).Select(a => a.Name ?? a.Address).FirstOrDefault();
            if (Tag == 0x1000)
                return item.Body.Text;
            return null;
        }
    }

    public static class ItemSchema
    {
        public static readonly PropertyDefinition MimeContent = new PropertyDefinition(i => i.MimeContent);
        public static readonly PropertyDefinition Subject = new PropertyDefinition(i => i.Subject);
        public static readonly PropertyDefinition DisplayTo = new PropertyDefinition(i => i.DisplayTo);
        public static readonly PropertyDefinition Size = new PropertyDefinition(i => i.Size);
        public static readonly PropertyDefinition HasAttachments = new PropertyDefinition(i => i.HasAttachments);
        public static readonly PropertyDefinition DateTimeSent = new PropertyDefinition(i => i.DateTimeSent);
        public static readonly PropertyDefinition DateTimeReceived = new PropertyDefinition(i => i.DateTimeReceived);
    }

    public enum LogicalOperator { And, Or }

    public abstract class SearchFilter
    {
        internal abstract bool Matches(Item item);

        /// <summary>No property definition of the stand-in reads a folder: only conditions on items are known.</summary>
        internal virtual bool Matches(Folder folder)
        {
            throw new Exception("The property used in the search filter is not valid for a folder search.");
        }

        /// <summary>Compares an item's value with the filter's, in the value's own type.</summary>
        static int Compare(object actual, object value)
        {
            if (actual is DateTime) return ((DateTime)actual).CompareTo(Convert.ToDateTime(value, CultureInfo.InvariantCulture));
            if (actual is int) return ((int)actual).CompareTo(Convert.ToInt32(value, CultureInfo.InvariantCulture));
            if (actual is bool) return ((bool)actual).CompareTo(Convert.ToBoolean(value, CultureInfo.InvariantCulture));
            return string.Compare(Convert.ToString(actual, CultureInfo.InvariantCulture), Convert.ToString(value, CultureInfo.InvariantCulture), StringComparison.OrdinalIgnoreCase);
        }

        public abstract class RelationalFilter : SearchFilter
        {
            PropertyDefinitionBase property;
            object value;
            Func<int, bool> test;

            internal RelationalFilter(PropertyDefinitionBase property, object value, Func<int, bool> test)
            {
                this.property = property;
                this.value = value;
                this.test = test;
            }

            internal override bool Matches(Item item)
            {
                object actual = property.ValueOf(item);
                return actual != null && test(Compare(actual, value));
            }
        }

        public class IsEqualTo : RelationalFilter
        {
            public IsEqualTo(PropertyDefinitionBase propertyDefinition, object value) : base(propertyDefinition, value, c => c == 0) { }
        }

        public class IsNotEqualTo : RelationalFilter
        {
            public IsNotEqualTo(PropertyDefinitionBase propertyDefinition, object value) : base(propertyDefinition, value, c => c != 0) { }
        }

        public class IsGreaterThan : RelationalFilter
        {
            public IsGreaterThan(PropertyDefinitionBase propertyDefinition, object value) : base(propertyDefinition, value, c => c > 0) { }
        }

        public class IsGreaterThanOrEqualTo : RelationalFilter
        {
            public IsGreaterThanOrEqualTo(PropertyDefinitionBase propertyDefinition, object value) : base(propertyDefinition, value, c => c >= 0) { }
        }

        public class IsLessThan : RelationalFilter
        {
            public IsLessThan(PropertyDefinitionBase propertyDefinition, object value) : base(propertyDefinition, value, c => c < 0) { }
        }

        public class IsLessThanOrEqualTo : RelationalFilter
        {
            public IsLessThanOrEqualTo(PropertyDefinitionBase propertyDefinition, object value) : base(propertyDefinition, value, c => c <= 0) { }
        }

        /// <summary>Substring match, ignoring case (the EWS defaults).</summary>
        public class ContainsSubstring : SearchFilter
        {
            PropertyDefinitionBase property;
            string value;

            public ContainsSubstring(PropertyDefinitionBase propertyDefinition, string value)
            {
                property = propertyDefinition;
                this.value = value;
            }

            internal override bool Matches(Item item)
            {
                string actual = property.ValueOf(item) as string;
                return actual != null && value != null && actual.IndexOf(value, StringComparison.OrdinalIgnoreCase) >= 0;
            }
        }

        public class SearchFilterCollection : SearchFilter
        {
            LogicalOperator logicalOperator;
            List<SearchFilter> filters = new List<SearchFilter>();

            public SearchFilterCollection(LogicalOperator logicalOperator, params SearchFilter[] searchFilters)
            {
                this.logicalOperator = logicalOperator;
                filters.AddRange(searchFilters);
            }

            internal override bool Matches(Item item)
            {
                return logicalOperator == LogicalOperator.And ? filters.All(f => f.Matches(item)) : filters.Count == 0 || filters.Any(f => f.Matches(item));
            }

            internal override bool Matches(Folder folder)
            {
                return logicalOperator == LogicalOperator.And ? filters.All(f => f.Matches(folder)) : filters.Count == 0 || filters.Any(f => f.Matches(folder));
            }

            public void Add(SearchFilter searchFilter) { filters.Add(searchFilter); }
        }

        /// <summary>Matches what the inner filter does not.</summary>
        public class Not : SearchFilter
        {
            SearchFilter searchFilter;

            public Not(SearchFilter searchFilter) { this.searchFilter = searchFilter; }

            internal override bool Matches(Item item) { return !searchFilter.Matches(item); }

            internal override bool Matches(Folder folder) { return !searchFilter.Matches(folder); }
        }
    }

    public enum DayOfTheWeek { Sunday, Monday, Tuesday, Wednesday, Thursday, Friday, Saturday, Day, Weekday, WeekendDay }

    public enum DayOfTheWeekIndex { First, Second, Third, Fourth, Last }

    public enum Month { January = 1, February, March, April, May, June, July, August, September, October, November, December }

    public class DayOfTheWeekCollection : IEnumerable<DayOfTheWeek>
    {
        List<DayOfTheWeek> days = new List<DayOfTheWeek>();

        internal DayOfTheWeekCollection(IEnumerable<DayOfTheWeek> days) { this.days.AddRange(days); }

        public int Count { get { return days.Count; } }
        public DayOfTheWeek this[int index] { get { return days[index]; } }
        public IEnumerator<DayOfTheWeek> GetEnumerator() { return days.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public abstract class Recurrence
    {
        internal XElement x;

        internal static Recurrence From(XElement x)
        {
            if (x == null) return null;
            Recurrence r;
            switch (((string)x.Attribute("Pattern") ?? string.Empty).ToLowerInvariant())
            {
                case "daily": r = new DailyPattern(); break;
                case "weekly": r = new WeeklyPattern(); break;
                case "monthly": r = new MonthlyPattern(); break;
                case "relativemonthly": r = new RelativeMonthlyPattern(); break;
                case "yearly": r = new YearlyPattern(); break;
                case "relativeyearly": r = new RelativeYearlyPattern(); break;
                default: throw new FormatException("Unknown recurrence pattern: " + (string)x.Attribute("Pattern"));
            }
            r.x = x;
            return r;
        }

        internal T E<T>(string name) where T : struct { return (T)Enum.Parse(typeof(T), (string)x.Attribute(name), true); }

        public bool HasEnd { get { return NumberOfOccurrences != null || EndDate != null; } }
        public int? NumberOfOccurrences { get { return (int?)x.Attribute("NumberOfOccurrences"); } }
        public DateTime? EndDate { get { return x.Attribute("EndDate") == null ? (DateTime?)null : MailStore.ParseDate((string)x.Attribute("EndDate")); } }

        public abstract class IntervalPattern : Recurrence
        {
            public int Interval { get { return (int?)x.Attribute("Interval") ?? 1; } }
        }

        public sealed class DailyPattern : IntervalPattern
        {
        }

        public sealed class WeeklyPattern : IntervalPattern
        {
            public DayOfTheWeekCollection DaysOfTheWeek
            {
                get
                {
                    string days = (string)x.Attribute("DaysOfTheWeek") ?? string.Empty;
                    return new DayOfTheWeekCollection(days.Split(new[] { ' ', ',' }, StringSplitOptions.RemoveEmptyEntries).Select(d => (DayOfTheWeek)Enum.Parse(typeof(DayOfTheWeek), d, true)));
                }
            }
        }

        public sealed class MonthlyPattern : IntervalPattern
        {
            public int DayOfMonth { get { return (int)x.Attribute("DayOfMonth"); } }
        }

        public sealed class RelativeMonthlyPattern : IntervalPattern
        {
            public DayOfTheWeek DayOfTheWeek { get { return E<DayOfTheWeek>("DayOfTheWeek"); } }
            public DayOfTheWeekIndex DayOfTheWeekIndex { get { return E<DayOfTheWeekIndex>("DayOfTheWeekIndex"); } }
        }

        public sealed class YearlyPattern : Recurrence
        {
            public Month Month { get { return E<Month>("Month"); } }
            public int DayOfMonth { get { return (int)x.Attribute("DayOfMonth"); } }
        }

        public sealed class RelativeYearlyPattern : Recurrence
        {
            public Month Month { get { return E<Month>("Month"); } }
            public DayOfTheWeek DayOfTheWeek { get { return E<DayOfTheWeek>("DayOfTheWeek"); } }
            public DayOfTheWeekIndex DayOfTheWeekIndex { get { return E<DayOfTheWeekIndex>("DayOfTheWeekIndex"); } }
        }
    }
}
