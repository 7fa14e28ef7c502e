/*
 * Holds one archive schedule: a ScheduleTime, a ScheduleType string, optional daily, weekly and
 * monthly counts, and an active flag.
 */
using System;

namespace WelleVex.ApiInternal.Archiver
{
    public class ArchiverSchedule
    {
        public TimeSpan ScheduleTime { get; set; }
        public int? DailyCount { get; set; }
        public int? WeeklyCount { get; set; }
        /// <summary>
        /// Named WeekDay in ArchiverPlanModel, so code that maps by name must pair these two by
        /// hand.
        /// </summary>
        public string DayInWeek { get; set; }
        public int? MonthlyDay { get; set; }
        public int? MonthlyMonthCount { get; set; }
        public string ScheduleType { get; set; }
        public bool IsActive { get; set; }
    }
}
