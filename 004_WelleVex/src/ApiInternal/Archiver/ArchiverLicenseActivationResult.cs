/*
 * Lists the results an archiver license activation can report: success, rejection reasons for the
 * license, archiver number, NIP or password, and Unknown.
 */
namespace WelleVex.ApiInternal.Archiver
{
    public enum ArchiverLicenseActivationResult
    {
        /// <summary>
        /// Success has value 0, so an unassigned field of this type reads as Success, unlike
        /// ActivationResult.
        /// </summary>
        Success,

        ArchiverLicenseAlreadyUsed,

        InvalidLicenseNumber,

        InvalidArchiverNumber,

        LicenseIsBlocked,

        LicenseTypeIsOneLicense,

        LicenseTypeIsCompanyLicense,

        ArchiverLicenseIdBlocked,

        LicenseIsExpired,

        InvalidNIPOrPassword,

        Unknown
    }
}
