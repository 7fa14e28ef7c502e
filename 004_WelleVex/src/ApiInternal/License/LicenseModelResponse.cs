/*
 * License record that adds LicenseNumber and drops Name and PeriodOfValidityMonth compared with
 * LicenseModel. EmployeeQuantity is a plain int here, so it cannot hold null and reads 0 when left
 * unset.
 */
using System;

namespace WelleVex.ApiInternal.License
{
    public class LicenseModelResponse
    {
        public int Id { get; set; }
        public string LicenseNumber { get; set; } 
        public string VersionNumber { get; set; } 
        public int DatabaseQuantity { get; set; }
        public int StandQuantity { get; set; }
        public int EmployeeQuantity { get; set; }
        public int EmployeeId { get; set; }
        public int? ArchiverPlanId { get; set; }
        public int AllowedReactivationQuantity { get; set; }
        public bool IsBlocked { get; set; }
        public bool IsTrial { get; set; }
        public DateTime? LockDate { get; set; }
        public int? CompanyId { get; set; }
        public long UserId { get; set; }
        public int ApplicationId { get; set; }
    }
}
