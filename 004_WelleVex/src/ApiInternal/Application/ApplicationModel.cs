/*
 * Application settings: message text and size, a sending flag, old and current version numbers,
 * restriction flags, and trial license values.
 */
namespace WelleVex.ApiInternal.Application
{
    public class ApplicationModel
    {
        public int Id { get; set; }
        public string Name { get; set; }
        public string Message { get; set; }
        
        public int MessageWidth { get; set; }
        public int MessageHeight { get; set; }
        public bool IsMessageSending { get; set; }
        public string OldVersionNumber { get; set; }
        public string VersionNumber { get; set; }
        public bool IsEmployeeQuantityRestricted { get; set; }
        public bool IsTrialLicenseAllowed { get; set; }
        public string TrialLicenseVersionNumber { get; set; }
        /// <summary>
        /// Unlike the nullable trial values that follow, this count is a plain int and reads 0 when
        /// never set, so a missing value cannot be told apart from zero.
        /// </summary>
        public int TrialLicenseDatabaseQuantity { get; set; }
        public int? TrialLicenseStandQuantity { get; set; }
        public int? TrialLicenseEmployeeQuantity { get; set; }
        public int? TrialLicenseAllowedReactivationQuantity { get; set; }
        public int? TrialLicensePeriodOfValidityMonth { get; set; }
        public int? TrialLicenseArchiverPlanId { get; set; }
    }
}
