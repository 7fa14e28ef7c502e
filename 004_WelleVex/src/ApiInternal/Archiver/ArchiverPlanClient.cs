/*
 * Archiver plan state: id, name, optional expiry, and byte counts for space.
 */
using System;

namespace WelleVex.ApiInternal.Archiver
{
    public class ArchiverPlanClient
    {
        public int ArchiverPlanId { get; set; }
        public DateTime? ExpirationDate { get; set; }
        public string Name { get; set; }

        public long SpaceSizeBytesByActivation { get; set; }

        /// <summary>
        /// These are plain stored values; nothing here derives FreeSpace from the others or keeps
        /// them consistent.
        /// </summary>
        public long AllSpaceSizeBytes { get; set; }
        public long UsedSpace { get; set; }
        public long FreeSpace { get; set; }
        
        public bool IsDeleted { get; set; }
    }
}
