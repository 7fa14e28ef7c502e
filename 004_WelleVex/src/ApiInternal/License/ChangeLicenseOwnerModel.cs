/*
 * Carries a license owner change: license and company ids, a user id, a new license number and a
 * creation date.
 */
using System;

namespace WelleVex.ApiInternal.License
{
    public class ChangeLicenseOwnerModel
    {
        public string NewLicenseNumber { get; set; }
        public long UserId { get; set; }
        public DateTime CreationDate { get; set; }
        public int LicenseId { get; set; }
        public int CompanyId { get; set; }
    }
}
