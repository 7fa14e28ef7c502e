/*
 * Combines an archiver plan's fields with the schedule fields that ArchiverSchedule also carries,
 * so one object describes both a plan and when its copies run.
 */
using System;

namespace WelleVex.ApiInternal.Archiver
{
    public class ArchiverPlanModel
    {
        public int Id { get; set; }
        public string Name { get; set; }
        public decimal Price { get; set; }
        /// <summary>
        /// A plain int here, so it defaults to 0 when no value is set, unlike the nullable field in
        /// ArchiverPlanInfo.
        /// </summary>
        public int PeriodOfValidityMonth { get; set; }
        public long SpaceSizeBytes { get; set; }
        public int SendingDatabaseFrequencyInSeconds { get; set; }
        public int DailyLimitSendingDatabase { get; set; }
        public int LimitQuantityFilesOnServer { get; set; }

        public String ScheduleType { get; set; }
        public TimeSpan ScheduleTime { get; set; }
        public int? DailyCount { get; set; }
        public int? WeeklyCount { get; set; }
        public string WeekDay { get; set; }
        public int? MonthlyDay { get; set; }
        public int? MonthlyMonthCount { get; set; }
    }
}
