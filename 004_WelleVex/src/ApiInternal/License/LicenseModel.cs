/*
 * Describes a license: quantities, trial and blocked flags, validity period in months, and owner
 * identifiers. This type carries Name and PeriodOfValidityMonth but no LicenseNumber, and its
 * EmployeeQuantity is nullable.
 */
using System;

namespace WelleVex.ApiInternal.License
{
    public class LicenseModel
    {
        public int Id { get; set; }
        public string Name { get; set; }
        public int StandQuantity { get; set; }
        public int DatabaseQuantity { get; set; }
        public int? EmployeeQuantity { get; set; }
        public int AllowedReactivationQuantity { get; set; }
        public bool IsTrial { get; set; }
        public int PeriodOfValidityMonth { get; set; }
        public int EmployeeId { get; set; }
        public int? ArchiverPlanId { get; set; }
        public bool IsBlocked { get; set; }
        public DateTime? LockDate { get; set; }
        public int? CompanyId { get; set; }
        public string VersionNumber { get; set; }
        public long UserId { get; set; }
        public int ApplicationId { get; set; }
    }
}
