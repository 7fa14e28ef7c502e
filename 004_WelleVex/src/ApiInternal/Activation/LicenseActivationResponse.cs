/*
 * Bundles a license type value with two result objects into one response; the code that fills it
 * decides which results are set.
 */
using WelleVex.ApiInternal.Archiver;
using WelleVex.Enums;

namespace WelleVex.ApiInternal.Activation
{
    public class LicenseActivationResponse
    {
        public LicenseType LicenseType { get; set; }
        public ActivationResultModel ActivationResultModel { get; set; }
        public ArchiverLicenseActivationResult ArchiverLicenseActivationResult { get; set; }
    }
}
