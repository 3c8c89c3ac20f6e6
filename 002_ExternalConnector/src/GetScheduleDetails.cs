/*
 * Holds one schedule's settings as a plain set of string properties, each reading and writing its
 * own private field with no parsing, checking or conversion. Dates, times, counts, intervals and
 * on/off flags are all kept as raw strings, so any format rule belongs to whoever fills or reads
 * the object. No property reads or changes another, so setting them in any order gives the same
 * state. A new instance starts with every field null, and a property that was never set reads back
 * as null.
 */
namespace ExternalConnector
{
    /// <summary>
    /// The class has an implicit parameterless constructor and settable properties, so callers can
    /// fill it with an object initializer. It does not override equality, so two instances holding
    /// the same values still compare as different objects.
    /// </summary>
    public class GetScheduleDetails
    { 
        public string TaskName
        {
            get
            {
                return this.taskName;
            }
            set
            {
                this.taskName = value;
            }
        }

        /// <summary>
        /// Stored apart from ScheduleParameter, and setting one never changes the other, so code
        /// that needs the two to agree must set both.
        /// </summary>
        public string EnableDefaultScheduleParameter
        {
            get
            {
                return this.enableDefaultScheduleParameter;
            }
            set
            {
                this.enableDefaultScheduleParameter = value;
            }
        }

        public string StopTaskIfStillRunning
        {
            get
            {
                return this.stopTaskIfStillRunning;
            }
            set
            {
                this.stopTaskIfStillRunning = value;
            }
        }

        /// <summary>
        /// RepeatedDuration and RepeatedCount sit alongside IsRepeated, but nothing here links
        /// them, so a count or duration stays stored whatever IsRepeated holds.
        /// </summary>
        public string RepeatedDuration
        {
            get
            {
                return this.repeatedDuration;
            }
            set
            {
                this.repeatedDuration = value;
            }
        }

        public string RepeatedCount
        {
            get
            {
                return this.repeatedCount;
            }
            set
            {
                this.repeatedCount = value;
            }
        }

        public string IsRepeated
        {
            get
            {
                return this.isRepeated;
            }
            set
            {
                this.isRepeated = value;
            }
        }

        /// <summary>
        /// This is only a stored string, and the class has no end-date value of its own.
        /// </summary>
        public string HasEndDate
        {
            get
            {
                return this.hasEndDate;
            }
            set
            {
                this.hasEndDate = value;
            }
        }

        public string StartDate
        {
            get
            {
                return this.startDate;
            }
            set
            {
                this.startDate = value;
            }
        }

        /// <summary>
        /// Backed by the field idleinterval, whose case differs from the property name, so a rename
        /// must keep the getter and setter on the same field.
        /// </summary>
        public string IdleInterval
        {
            get
            {
                return this.idleinterval;
            }
            set
            {
                this.idleinterval = value;
            }
        }

        /// <summary>
        /// A plural property name over the singular field weekInterval.
        /// </summary>
        public string WeeksInterval
        {
            get
            {
                return this.weekInterval;
            }
            set
            {
                this.weekInterval = value;
            }
        }

        public string StartTime
        {
            get
            {
                return this.startTime;
            }
            set
            {
                this.startTime = value;
            }
        }

        public string DaysInterval
        {
            get
            {
                return this.daysinterval;
            }
            set
            {
                this.daysinterval = value;
            }
        }

        public string DayOfMonth
        {
            get
            {
                return this.dayofMonth;
            }
            set
            {
                this.dayofMonth = value;
            }
        }

        public string UserName
        {
            get
            {
                return this.userName;
            }
            set
            {
                this.userName = value;
            }
        }

        public string EnableSchedule
        {
            get
            {
                return this.enableSchedule;
            }
            set
            {
                this.enableSchedule = value;
            }
        }

        /// <summary>
        /// ScheduleTaskType, ScheduleRunType and ScheduleType are three independent fields, and
        /// none is derived from the others.
        /// </summary>
        public string ScheduleTaskType
        {
            get
            {
                return this.scheduleTaskType;
            }
            set
            {
                this.scheduleTaskType = value;
            }
        }

        public string ScheduleParameter
        {
            get
            {
                return this.scheduleParameter;
            }
            set
            {
                this.scheduleParameter = value;
            }
        }

        public string ScheduleRunType
        {
            get
            {
                return this.scheduleRunType;
            }
            set
            {
                this.scheduleRunType = value;
            }
        }

        /// <summary>
        /// SelectedWeekDays and WeekDays hold separate strings, and writing one leaves the other
        /// unchanged.
        /// </summary>
        public string SelectedWeekDays
        {
            get
            {
                return this.selectedWeekDays;
            }
            set
            {
                this.selectedWeekDays = value;
            }
        }

        public string WeekDays
        {
            get
            {
                return this.weekDays;
            }
            set
            {
                this.weekDays = value;
            }
        }

        public string WeekPart
        {
            get
            {
                return this.weekPart;
            }
            set
            {
                this.weekPart = value;
            }
        }

        /// <summary>
        /// Backed by the field selecthedMonths, spelled as it stands, and both accessors use that
        /// same field.
        /// </summary>
        public string SelectedMonths
        {
            get
            {
                return this.selecthedMonths;
            }
            set
            {
                this.selecthedMonths = value;
            }
        }

        /// <summary>
        /// Reads and writes optionsDayChecked, a field whose name does not match the property.
        /// </summary>
        public string OptDayChecked
        {
            get
            {
                return this.optionsDayChecked;
            }
            set
            {
                this.optionsDayChecked = value;
            }
        }

        public string ScheduleType
        {
            get
            {
                return this.schedule_Type;
            }
            set
            {
                this.schedule_Type = value;
            }
        }


        /// <summary>
        /// None of these fields has an initializer, so each stays null until its property's setter
        /// runs. Their order here has no effect on behavior.
        /// </summary>
        private string taskName;
        private string enableDefaultScheduleParameter;
        private string stopTaskIfStillRunning;
        private string repeatedDuration;
        private string repeatedCount;
        private string isRepeated;
        private string hasEndDate;
        private string startDate;
        private string idleinterval;
        private string weekInterval;
        private string startTime;
        private string daysinterval;
        private string dayofMonth;
        private string userName;
        private string enableSchedule;
        private string scheduleTaskType;
        private string scheduleParameter;
        private string scheduleRunType;
        private string selectedWeekDays;
        private string weekDays;
        private string weekPart;
        private string selecthedMonths;
        private string optionsDayChecked;
        private string schedule_Type;
    }
}
