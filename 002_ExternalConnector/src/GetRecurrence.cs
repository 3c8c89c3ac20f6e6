/*
 * Converts an Exchange Web Services Recurrence object into a compact XML string for the same
 * repeating schedule: a recurrence root holding a rule element, which holds a repeat element with
 * a pattern-specific child, a firstDayOfWeek element fixed to su, and an optional end-condition
 * element. GetRecurrenceValue is the single entry point. It tests the runtime pattern type in a
 * fixed order, and the first match wins. It then builds the matching element tree with LINQ to
 * XML, fills attributes from the pattern's properties and serializes the tree without indentation.
 * Null input, an unmatched pattern type or any exception yields an empty string, and exceptions
 * are logged rather than rethrown.
 */
using System;
using System.Linq;
using ExternalConnector.Tracer;
using Microsoft.Exchange.WebServices.Data;
using System.Xml.Linq;

namespace ExternalConnector
{
    /// <summary>
    /// Holds no state, so one instance can convert any number of recurrences, and each call builds
    /// its own element tree.
    /// </summary>
    public class GetRecurrence
    {
        /// <summary>
        /// Returns xml string of recurrence.
        /// </summary>
        /// <param name="recurrence">Provide details on Recurrence</param>
        /// <returns>xml string of recurrence</returns>
        public string GetRecurrenceValue(Recurrence recurrence)
        {
            // Stays empty unless a branch finishes, because every branch assigns the serialized
            // string as its last step; an exception thrown midway therefore returns an empty
            // string.
            string xmlResult = string.Empty;
            try
            {
                // A null recurrence skips all conversion and falls through to the empty result.
                if (recurrence != null)
                {
                    // Shared across the branches: xTypeContent is the pattern child placed inside
                    // repeat, and xChild is reused for whichever end-condition element gets
                    // appended.
                    XElement xRecurrence, xRule, xFirstDayOfWeek, xRepeat, xTypeContent, xChild;

                    // Daily output, traced for every second day with five occurrences: recurrence,
                    // then rule containing repeat (with daily dayFrequency="2"), then
                    // firstDayOfWeek su, then repeatInstances 5.
                    if (recurrence is Recurrence.DailyPattern)
                    {
                        xRecurrence = new XElement("recurrence");
                        xRule = new XElement("rule");
                        xFirstDayOfWeek = new XElement("firstDayOfWeek", "su");
                        xRepeat = new XElement("repeat");
                        // dayFrequency is created empty here and filled at the end;
                        // SetAttributeValue updates an existing attribute in place, so it keeps
                        // its position on the element.
                        xTypeContent = new XElement("daily", new XAttribute("dayFrequency", string.Empty));
                        xRepeat.Add(xTypeContent);
                        xRule.Add(xRepeat);
                        xRule.Add(xFirstDayOfWeek);
                        xRecurrence.Add(xRule);

                        Recurrence.DailyPattern dailyRecurrence;
                        // The two as-casts yield the same object as a direct cast to DailyPattern,
                        // and the is-check above guarantees the result is not null.
                        Recurrence.IntervalPattern dailyRecurrenceInterval = recurrence as Recurrence.IntervalPattern;
                        dailyRecurrence = dailyRecurrenceInterval as Recurrence.DailyPattern;

                        // End handling, repeated in every branch: a count takes precedence over an
                        // end date, so a pattern with both gets only repeatInstances; with HasEnd
                        // set but neither value present, no end element is written.
                        if (dailyRecurrence.HasEnd)
                        {

                            if (dailyRecurrence.NumberOfOccurrences != null)
                            {
                                xChild = new XElement("repeatInstances", dailyRecurrence.NumberOfOccurrences.Value);
                                xRule.Add(xChild);
                            }
                            else if (dailyRecurrence.EndDate != null)
                            {
                                // EndDate is converted with the default ToString, so the windowEnd
                                // text follows the current culture's date and time format.
                                xChild = new XElement("windowEnd", dailyRecurrence.EndDate.ToString());
                                xRule.Add(xChild);
                            }

                        }
                        else
                        {
                            // Without an end, a repeatForever element is appended in place of a
                            // count or end date.
                            xChild = new XElement("repeatForever", "false");
                            xRule.Add(xChild);
                        }

                        // Interval fills the placeholder created above, for example Interval 3
                        // gives dayFrequency="3".
                        xTypeContent.SetAttributeValue("dayFrequency", dailyRecurrence.Interval.ToString());
                        // DisableFormatting serializes the whole tree on one line, without
                        // indentation or line breaks.
                        xmlResult = xRecurrence.ToString(SaveOptions.DisableFormatting);
                    }
                    else if (recurrence is Recurrence.WeeklyPattern)
                    {
                        xRecurrence = new XElement("recurrence");
                        xRule = new XElement("rule");
                        xFirstDayOfWeek = new XElement("firstDayOfWeek", "su");
                        xRepeat = new XElement("repeat");
                        // This placeholder element is named daily; it reaches the output only in
                        // the fallback below, when no weekdays are listed.
                        xTypeContent = new XElement("daily", new XAttribute("weekday", string.Empty));

                        Recurrence.WeeklyPattern weeklyRecurrence;
                        Recurrence.IntervalPattern weeklyRecurrenceInterval = recurrence as Recurrence.IntervalPattern;
                        weeklyRecurrence = weeklyRecurrenceInterval as Recurrence.WeeklyPattern;

                        // The day collection is read once and then indexed from 0 to Count - 1 in
                        // the loop below.
                        DayOfTheWeekCollection weekdays = weeklyRecurrence.DaysOfTheWeek;

                        // Listed days are first collected as name="TRUE" fragments in one string,
                        // then parsed back into attributes on a separate weekly element.
                        if (weekdays != null && weekdays.Count() > 0)
                        {
                            DayOfTheWeek day = weekdays[0];
                            string weekDayAttribute = string.Empty;
                            for (int i = 0; i <= weekdays.Count - 1; i++)
                            {

                                // The enum name is lowercased to match the case labels; any value
                                // that is not a single named day, such as Weekday or WeekendDay,
                                // falls to the default and is written as Sunday.
                                switch (weekdays[i].ToString().ToLower())
                                {
                                    #region switch cases
                                    case "sunday":
                                        weekDayAttribute += " su=\"TRUE\" ";
                                        break;
                                    case "monday":
                                        weekDayAttribute += " mo=\"TRUE\" ";
                                        break;
                                    case "tuesday":
                                        weekDayAttribute += " tu=\"TRUE\" ";
                                        break;
                                    case "wednesday":
                                        weekDayAttribute += " we=\"TRUE\" ";
                                        break;
                                    case "thursday":
                                        weekDayAttribute += " th=\"TRUE\" ";
                                        break;
                                    case "friday":
                                        weekDayAttribute += " fr=\"TRUE\" ";
                                        break;
                                    case "saturday":
                                        weekDayAttribute += " sa=\"TRUE\" ";
                                        break;

                                    default:
                                        weekDayAttribute += " su=\"TRUE\" ";
                                        break;
                                        #endregion
                                }
                            }
                            XElement weekly = new XElement("weekly");
                            xRepeat.Add(weekly);
                            // Worked example: Monday and Wednesday build the string  mo="TRUE"
                            // we="TRUE" , which splits on spaces into mo="TRUE" and we="TRUE"; the
                            // part before '=' becomes the attribute name. A day listed twice sets
                            // the same attribute twice and still yields one attribute.
                            foreach (string dayAttribute in weekDayAttribute.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries))
                            {
                                weekly.SetAttributeValue(dayAttribute.Split('=')[0], "TRUE");
                            }
                            // weekFrequency is added after the day attributes, so for an interval
                            // of 2 the element reads weekly mo="TRUE" we="TRUE" weekFrequency="2".
                            weekly.SetAttributeValue("weekFrequency", weeklyRecurrence.Interval.ToString());
                        }
                        else
                        {
                            // With no days listed, the daily placeholder goes into repeat with
                            // weekday set to true, and the interval is not written anywhere.
                            xTypeContent.SetAttributeValue("weekday", "true");
                            xRepeat.Add(xTypeContent);
                        }

                        // repeat is attached to rule only now, after whichever pattern child was
                        // chosen above has been added to it.
                        xRule.Add(xRepeat);
                        xRule.Add(xFirstDayOfWeek);
                        xRecurrence.Add(xRule);

                        // End conditions follow the same count-before-date rule as the daily
                        // branch and are appended after firstDayOfWeek.
                        if (weeklyRecurrence.HasEnd)
                        {
                            if (weeklyRecurrence.NumberOfOccurrences != null)
                            {
                                xChild = new XElement("repeatInstances", weeklyRecurrence.NumberOfOccurrences.Value);
                                xRule.Add(xChild);
                            }
                            else if (weeklyRecurrence.EndDate != null)
                            {
                                xChild = new XElement("windowEnd", weeklyRecurrence.EndDate.ToString());
                                xRule.Add(xChild);
                            }
                        }
                        else
                        {
                            xChild = new XElement("repeatForever", "false");
                            xRule.Add(xChild);
                        }
                        xmlResult = xRecurrence.ToString(SaveOptions.DisableFormatting);
                    }
                    else if (recurrence is Recurrence.RelativeMonthlyPattern)
                    {
                        Recurrence.RelativeMonthlyPattern relativeMonthlyRecurrence;
                        Recurrence.IntervalPattern relativeMonthlyRecurrenceInterval = recurrence as Recurrence.IntervalPattern;
                        relativeMonthlyRecurrence = relativeMonthlyRecurrenceInterval as Recurrence.RelativeMonthlyPattern;
                        xRecurrence = new XElement("recurrence");
                        xRule = new XElement("rule");
                        xFirstDayOfWeek = new XElement("firstDayOfWeek", "su");
                        xRepeat = new XElement("repeat");
                        // Both attributes start empty so that weekdayOfMonth precedes
                        // monthFrequency; the day-code attribute set later is appended after them.
                        xTypeContent = new XElement("monthlyByDay", new XAttribute("weekdayOfMonth", string.Empty), new XAttribute("monthFrequency", string.Empty));

                        // Unlike the other branches, firstDayOfWeek is added to rule before
                        // repeat, so here it is the first child of rule.
                        xRule.Add(xFirstDayOfWeek);
                        xRepeat.Add(xTypeContent);
                        xRule.Add(xRepeat);
                        xRecurrence.Add(xRule);

                        if (relativeMonthlyRecurrence.HasEnd)
                        {
                            if (relativeMonthlyRecurrence.NumberOfOccurrences != null)
                            {
                                xChild = new XElement("repeatInstances", relativeMonthlyRecurrence.NumberOfOccurrences.Value);
                                xRule.Add(xChild);
                            }
                            else if (relativeMonthlyRecurrence.EndDate != null)
                            {
                                xChild = new XElement("windowEnd", relativeMonthlyRecurrence.EndDate.ToString());
                                xRule.Add(xChild);
                            }
                        }
                        else
                        {
                            xChild = new XElement("repeatForever", "false");
                            xRule.Add(xChild);
                        }

                        // These values are read after the end element is already attached; the
                        // attributes below still land in the same tree through xTypeContent.
                        DayOfTheWeekIndex weekNumber = relativeMonthlyRecurrence.DayOfTheWeekIndex;
                        DayOfTheWeek week = relativeMonthlyRecurrence.DayOfTheWeek;
                        string dayOfWeekValue = string.Empty;
                        string weekDayOfMonth = string.Empty;

                        // The index enum name is lowercased, for example First becomes first and
                        // Last becomes last.
                        weekDayOfMonth = weekNumber.ToString().ToLower();

                        // Single days become two-letter codes, while Weekday, WeekendDay and Day
                        // keep a word form; the resulting code is used as an attribute name set to
                        // TRUE.
                        switch (week)
                        {
                            case DayOfTheWeek.Weekday: dayOfWeekValue = "weekday"; break;
                            case DayOfTheWeek.WeekendDay: dayOfWeekValue = "weekend_day"; break;
                            case DayOfTheWeek.Day: dayOfWeekValue = "day"; break;
                            case DayOfTheWeek.Monday: dayOfWeekValue = "mo"; break;
                            case DayOfTheWeek.Sunday: dayOfWeekValue = "su"; break;
                            case DayOfTheWeek.Tuesday: dayOfWeekValue = "tu"; break;
                            case DayOfTheWeek.Wednesday: dayOfWeekValue = "we"; break;
                            case DayOfTheWeek.Thursday: dayOfWeekValue = "th"; break;
                            case DayOfTheWeek.Friday: dayOfWeekValue = "fr"; break;
                            case DayOfTheWeek.Saturday: dayOfWeekValue = "sa"; break;
                        }
                        // Worked example: the second Tuesday of every month yields monthlyByDay
                        // weekdayOfMonth="second" monthFrequency="1" tu="TRUE", because tu is a
                        // new attribute and the other two are updated in place.
                        xTypeContent.SetAttributeValue(dayOfWeekValue, "TRUE");
                        xTypeContent.SetAttributeValue("weekdayOfMonth", weekDayOfMonth);
                        xTypeContent.SetAttributeValue("monthFrequency", relativeMonthlyRecurrence.Interval.ToString());
                        xmlResult = xRecurrence.ToString(SaveOptions.DisableFormatting);
                    }
                    else if (recurrence is Recurrence.MonthlyPattern)
                    {
                        Recurrence.MonthlyPattern monthlyRecurrence;
                        Recurrence.IntervalPattern monthlyRecurrenceInterval = recurrence as Recurrence.IntervalPattern;
                        monthlyRecurrence = monthlyRecurrenceInterval as Recurrence.MonthlyPattern;
                        xRecurrence = new XElement("recurrence");
                        xRule = new XElement("rule");
                        xFirstDayOfWeek = new XElement("firstDayOfWeek", "su");
                        xRepeat = new XElement("repeat");
                        // monthFrequency and day are placeholders filled at the end from Interval
                        // and DayOfMonth.
                        xTypeContent = new XElement("monthly", new XAttribute("monthFrequency", string.Empty),
                                                     new XAttribute("day", string.Empty));
                        xRepeat.Add(xTypeContent);
                        xRule.Add(xRepeat);
                        xRule.Add(xFirstDayOfWeek);
                        xRecurrence.Add(xRule);

                        if (monthlyRecurrence.HasEnd)
                        {
                            if (monthlyRecurrence.NumberOfOccurrences != null)
                            {
                                xChild = new XElement("repeatInstances", monthlyRecurrence.NumberOfOccurrences.Value);
                                xRule.Add(xChild);
                            }

                            else if (monthlyRecurrence.EndDate != null)
                            {
                                xChild = new XElement("windowEnd", monthlyRecurrence.EndDate.ToString());
                                xRule.Add(xChild);
                            }
                        }
                        else
                        {
                            xChild = new XElement("repeatForever", "false");
                            xRule.Add(xChild);
                        }

                        // The integer values are passed directly and converted to text by
                        // SetAttributeValue; for example every 2 months on day 15 gives
                        // monthFrequency="2" day="15".
                        xTypeContent.SetAttributeValue("monthFrequency", monthlyRecurrence.Interval);
                        xTypeContent.SetAttributeValue("day", monthlyRecurrence.DayOfMonth);
                        xmlResult = xRecurrence.ToString(SaveOptions.DisableFormatting);

                    }
                    else if (recurrence is Recurrence.YearlyPattern)
                    {
                        // This pattern is cast directly from Recurrence without going through
                        // IntervalPattern.
                        Recurrence.YearlyPattern yearlyRecurrence = recurrence as Recurrence.YearlyPattern;
                        xRecurrence = new XElement("recurrence");
                        xRule = new XElement("rule");
                        xFirstDayOfWeek = new XElement("firstDayOfWeek", "su");
                        xRepeat = new XElement("repeat");
                        xTypeContent = new XElement("yearly", new XAttribute("yearFrequency", string.Empty),
                                                      new XAttribute("month", string.Empty),
                                                      new XAttribute("day", string.Empty));
                        xRepeat.Add(xTypeContent);
                        xRule.Add(xRepeat);
                        xRule.Add(xFirstDayOfWeek);
                        xRecurrence.Add(xRule);

                        if (yearlyRecurrence.HasEnd)
                        {
                            if (yearlyRecurrence.NumberOfOccurrences != null)
                            {
                                xChild = new XElement("repeatInstances", yearlyRecurrence.NumberOfOccurrences.Value);
                                xRule.Add(xChild);
                            }
                            else if (yearlyRecurrence.EndDate != null)
                            {
                                xChild = new XElement("windowEnd", yearlyRecurrence.EndDate.ToString());
                                xRule.Add(xChild);
                            }

                        }
                        else
                        {
                            xChild = new XElement("repeatForever", "false");
                            xRule.Add(xChild);
                        }

                        string strMonth = string.Empty;

                        #region Month Collection
                        // Month enum values map to their calendar numbers as text, January to 1
                        // through December to 12.
                        switch (yearlyRecurrence.Month)
                        {
                            case Month.January: strMonth = "1"; break;
                            case Month.February: strMonth = "2"; break;
                            case Month.March: strMonth = "3"; break;
                            case Month.April: strMonth = "4"; break;
                            case Month.May: strMonth = "5"; break;
                            case Month.June: strMonth = "6"; break;
                            case Month.July: strMonth = "7"; break;
                            case Month.August: strMonth = "8"; break;
                            case Month.September: strMonth = "9"; break;
                            case Month.October: strMonth = "10"; break;
                            case Month.November: strMonth = "11"; break;
                            case Month.December: strMonth = "12"; break;
                        }
                        #endregion

                        // yearFrequency is always written as 1. Example: every March 10 gives
                        // yearly yearFrequency="1" month="3" day="10", in the attribute order set
                        // at creation.
                        xTypeContent.SetAttributeValue("yearFrequency", "1");
                        // DayOfMonth is passed as an integer and written as its text form.
                        xTypeContent.SetAttributeValue("day", yearlyRecurrence.DayOfMonth);
                        xTypeContent.SetAttributeValue("month", strMonth);
                        xmlResult = xRecurrence.ToString(SaveOptions.DisableFormatting);
                    }
                    else if (recurrence is Recurrence.RelativeYearlyPattern)
                    {
                        Recurrence.RelativeYearlyPattern relativeYearlyRecurrence = recurrence as Recurrence.RelativeYearlyPattern;
                        xRecurrence = new XElement("recurrence");
                        xRule = new XElement("rule");
                        xFirstDayOfWeek = new XElement("firstDayOfWeek", "su");
                        xRepeat = new XElement("repeat");
                        // Only yearFrequency and month exist at creation; the day code and
                        // weekdayOfMonth are added later and so follow them.
                        xTypeContent = new XElement("yearlyByDay", new XAttribute("yearFrequency", string.Empty),
                                                 new XAttribute("month", string.Empty));
                        xRepeat.Add(xTypeContent);
                        xRule.Add(xRepeat);
                        xRule.Add(xFirstDayOfWeek);
                        xRecurrence.Add(xRule);

                        if (relativeYearlyRecurrence.HasEnd)
                        {
                            if (relativeYearlyRecurrence.NumberOfOccurrences != null)
                            {
                                xChild = new XElement("repeatInstances", relativeYearlyRecurrence.NumberOfOccurrences.Value);
                                xRule.Add(xChild);
                            }
                            else if (relativeYearlyRecurrence.EndDate != null)
                            {
                                xChild = new XElement("windowEnd", relativeYearlyRecurrence.EndDate.ToString());
                                xRule.Add(xChild);
                            }

                        }
                        else
                        {
                            xChild = new XElement("repeatForever", "false");
                            xRule.Add(xChild);
                        }

                        string dateOfWeek = string.Empty;
                        string strMonth = string.Empty;

                        #region DayOfWeek
                        // Same day-code mapping as the relative monthly branch.
                        switch (relativeYearlyRecurrence.DayOfTheWeek)
                        {
                            case DayOfTheWeek.Weekday: dateOfWeek = "weekday"; break;
                            case DayOfTheWeek.WeekendDay: dateOfWeek = "weekend_day"; break;
                            case DayOfTheWeek.Day: dateOfWeek = "day"; break;
                            case DayOfTheWeek.Monday: dateOfWeek = "mo"; break;
                            case DayOfTheWeek.Sunday: dateOfWeek = "su"; break;
                            case DayOfTheWeek.Tuesday: dateOfWeek = "tu"; break;
                            case DayOfTheWeek.Wednesday: dateOfWeek = "we"; break;
                            case DayOfTheWeek.Thursday: dateOfWeek = "th"; break;
                            case DayOfTheWeek.Friday: dateOfWeek = "fr"; break;
                            case DayOfTheWeek.Saturday: dateOfWeek = "sa"; break;
                        }
                        #endregion

                        #region Month Collection
                        switch (relativeYearlyRecurrence.Month)
                        {
                            case Month.January: strMonth = "1"; break;
                            case Month.February: strMonth = "2"; break;
                            case Month.March: strMonth = "3"; break;
                            case Month.April: strMonth = "4"; break;
                            case Month.May: strMonth = "5"; break;
                            case Month.June: strMonth = "6"; break;
                            case Month.July: strMonth = "7"; break;
                            case Month.August: strMonth = "8"; break;
                            case Month.September: strMonth = "9"; break;
                            case Month.October: strMonth = "10"; break;
                            case Month.November: strMonth = "11"; break;
                            case Month.December: strMonth = "12"; break;
                        }
                        #endregion

                        xTypeContent.SetAttributeValue("yearFrequency", "1");
                        // Example: the last Friday of November gives yearlyByDay yearFrequency="1"
                        // month="11" fr="TRUE" weekdayOfMonth="last"; fr and weekdayOfMonth are
                        // appended, while month is updated in place.
                        xTypeContent.SetAttributeValue(dateOfWeek, "TRUE");
                        xTypeContent.SetAttributeValue("weekdayOfMonth", relativeYearlyRecurrence.DayOfTheWeekIndex.ToString().ToLower());
                        xTypeContent.SetAttributeValue("month", strMonth);
                        xmlResult = xRecurrence.ToString(SaveOptions.DisableFormatting);
                    }
                }
                else
                    xmlResult = string.Empty;
            }
            catch (Exception ext)
            {
                // Only the exception message is logged, under the BusinessLogic.Mapping and
                // GetRecurrence labels; the caller cannot tell a failure from an unconverted
                // pattern, since both return an empty string.
                LogCreator.GetLogObject().WriteToLog("BusinessLogic.Mapping", "GetRecurrence", ext.Message);

            }

            // A pattern type not matched by any branch above also reaches this point with an empty
            // string.
            return xmlResult;
        }
    }
}
