/*
 * Activation request that inherits every CompanyModel field, including NIP and password, and adds
 * the license, hardware, application version and trial flag.
 */
using WelleVex.ApiInternal.Company;

namespace WelleVex.ApiInternal.Activation
{
    public class ActivationRequestModel : CompanyModel
    {
        public string LicenseNumber { get; set; }
        public string HardwareIdentifier { get; set; }
        public string ApplicationName { get; set; }
        public string VersionNumber { get; set; }
        public int ApplicationVersionId { get; set; }
        public string ComputerName { get; set; }
        public bool IsTrialMode { get; set; }
    }
}
