/*
 * Stands in for the maker's wrapper of the Windows Task Scheduler
 * (Pelvera.Windows.Application.Schedule). Registering a task writes its command line (the runner
 * set by SetScheduleTaskSettings, given the task name) and its schedule as "name=value" lines to
 * <task name>.task in the folder of registrations; DeleteScheduleTask removes that file. The
 * folder is $SCHEDULER_STUB_ROOT, else <ApplicationData>/Pelvera/ScheduledTasks. Nothing runs the
 * tasks: a registration records what the scheduler would start and when.
 */
using System;
using System.IO;
using System.Text;

namespace Pelvera.Windows.Application.Schedule
{
    public enum ScheduleTaskRunType
    {
        Daily,
        Weekly,
        Monthly,
        MonthlyDayOfWeek,
        Once,
        AtSystemStartup,
        AtLogon,
        WhenIdle
    }

    public enum ScheduleTaskWeekPart
    {
        First,
        Second,
        Third,
        Fourth,
        Last
    }

    public enum ScheduleTaskWeekDays
    {
        Sunday,
        Monday,
        Tuesday,
        Wednesday,
        Thursday,
        Friday,
        Saturday
    }

    public enum ScheduleTaskType
    {
        Application
    }

    public class ScheduleTaskSettings
    {
        private static string taskExecutable;
        private static string schedulerName;

        static ScheduleTaskSettings()
        {
            EnableDefaultScheduleParameter = true;
        }

        /// <summary>The program every registered task starts (the task runner).</summary>
        public static void SetScheduleTaskSettings(string taskExecutablePath)
        {
            taskExecutable = taskExecutablePath;
        }

        /// <summary>The scheduling component and its key; the key is not kept.</summary>
        public static void SetScheduleTaskSettings(string scheduler, string schedulerKey)
        {
            schedulerName = scheduler;
        }

        public static bool EnableDefaultScheduleParameter { get; set; }

        public static void DeleteScheduleTask(string taskName)
        {
            string file = RegistrationFile(taskName);
            if (File.Exists(file))
            {
                File.Delete(file);
            }
        }

        /// <summary>Text settings read back before they are set are empty, never null: the callers save every one of them.</summary>
        public ScheduleTaskSettings()
        {
            ScheduleTaskName = ScheduleTaskDescription = UserName = Password = string.Empty;
            StartDate = StartTime = SelectedWeekDays = SelectedMonths = string.Empty;
        }

        public string ScheduleTaskName { get; set; }
        public string ScheduleTaskDescription { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
        public bool EnableSchedule { get; set; }
        public ScheduleTaskType ScheduleTaskType { get; set; }
        public ScheduleTaskRunType ScheduleRunType { get; set; }
        public string StartDate { get; set; }
        public string StartTime { get; set; }
        public int DaysInterval { get; set; }
        public int WeeksInterval { get; set; }
        public string SelectedWeekDays { get; set; }
        public int DayOfMonth { get; set; }
        public ScheduleTaskWeekPart WeekPart { get; set; }
        public ScheduleTaskWeekDays WeekDays { get; set; }
        public string SelectedMonths { get; set; }
        public int IdleInterval { get; set; }
        public bool StopTaskIfStillRunning { get; set; }
        public bool IsRepeated { get; set; }
        public int RepeatedDuration { get; set; }
        public int RepeatedCount { get; set; }
        public bool HasEndDate { get; set; }

        /// <summary>The argument the runner is started with: the task name.</summary>
        public string ScheduleParameter
        {
            get { return ScheduleTaskName; }
        }

        public void SaveScheduleSettings()
        {
            StringBuilder text = new StringBuilder();
            text.AppendLine("TaskName=" + ScheduleTaskName);
            text.AppendLine("CommandLine=\"" + taskExecutable + "\" \"" + ScheduleParameter + "\"");
            text.AppendLine("Scheduler=" + schedulerName);
            text.AppendLine("EnableDefaultScheduleParameter=" + EnableDefaultScheduleParameter);
            text.AppendLine("Description=" + ScheduleTaskDescription);
            text.AppendLine("UserName=" + UserName);
            text.AppendLine("EnableSchedule=" + EnableSchedule);
            text.AppendLine("ScheduleRunType=" + ScheduleRunType);
            text.AppendLine("StartDate=" + StartDate);
            text.AppendLine("StartTime=" + StartTime);
            switch (ScheduleRunType)
            {
                case ScheduleTaskRunType.Daily:
                    text.AppendLine("DaysInterval=" + DaysInterval);
                    break;
                case ScheduleTaskRunType.Weekly:
                    text.AppendLine("WeeksInterval=" + WeeksInterval);
                    text.AppendLine("SelectedWeekDays=" + SelectedWeekDays);
                    break;
                case ScheduleTaskRunType.Monthly:
                    text.AppendLine("DayOfMonth=" + DayOfMonth);
                    text.AppendLine("SelectedMonths=" + SelectedMonths);
                    break;
                case ScheduleTaskRunType.MonthlyDayOfWeek:
                    text.AppendLine("WeekPart=" + WeekPart);
                    text.AppendLine("WeekDays=" + WeekDays);
                    text.AppendLine("SelectedMonths=" + SelectedMonths);
                    break;
                case ScheduleTaskRunType.WhenIdle:
                    text.AppendLine("IdleInterval=" + IdleInterval);
                    break;
            }
            Directory.CreateDirectory(RegistrationFolder());
            File.WriteAllText(RegistrationFile(ScheduleTaskName), text.ToString());
        }

        private static string RegistrationFolder()
        {
            string root = Environment.GetEnvironmentVariable("SCHEDULER_STUB_ROOT");
            if (string.IsNullOrEmpty(root))
            {
                root = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Pelvera", "ScheduledTasks");
            }
            return root;
        }

        private static string RegistrationFile(string taskName)
        {
            return Path.Combine(RegistrationFolder(), taskName + ".task");
        }
    }
}
