/*
 * Has the same fields as ArchiverSchedule plus two nullable timestamps, LastChangeDate and
 * ScheduleLastRun, which stay null until a value is set.
 */
using System;

namespace WelleVex.ApiInternal.Archiver
{
    public class ScheduleWithLastCopyDate
    {
        public TimeSpan ScheduleTime { get; set; }
        public int? DailyCount { get; set; }
        public int? WeeklyCount { get; set; }
        public string DayInWeek { get; set; }
        public int? MonthlyDay { get; set; }
        public int? MonthlyMonthCount { get; set; }
        public string ScheduleType { get; set; }
        public bool IsActive { get; set; }
        public DateTime? LastChangeDate { get; set; }
        public DateTime? ScheduleLastRun { get; set; }
    }
}
