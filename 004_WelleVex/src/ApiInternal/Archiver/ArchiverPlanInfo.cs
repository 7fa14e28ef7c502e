/*
 * Holds the stored fields of one archiver plan: price, space in bytes, sending frequency, daily
 * and file-count limits, and a deletion flag.
 */
using System;

namespace WelleVex.ApiInternal.Archiver
{
    public class ArchiverPlanInfo
    {
        public int Id { get; set; }
        public string Name { get; set; }
        public decimal Price { get; set; }
        public long SpaceSizeBytes { get; set; }
        public int SendingDatabaseFrequencyInSeconds { get; set; }
        public int DailyLimitSendingDatabase { get; set; }
        public int LimitQuantityFilesOnServer { get; set; }
        /// <summary>
        /// Nullable here, while ArchiverPlanModel uses a plain int for the same value.
        /// </summary>
        public int? PeriodOfValidityMonth { get; set; }
        public Boolean IsDeleted { get; set; }
    }
}
