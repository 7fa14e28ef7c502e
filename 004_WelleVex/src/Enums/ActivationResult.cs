/*
 * Lists activation outcomes, covering login, license state and version, workstation and
 * reactivation limits, trial rules, and company or email conflicts.
 */
namespace WelleVex.Enums
{
    public enum ActivationResult
    {
        /// <summary>
        /// Unknown has value 0, so an unassigned result reads as Unknown rather than Success.
        /// </summary>
        Unknown,

        Success,

        CompanyAlreadExists,

        LoginFailed,

        LicenseExpired,

        LicenseIsBlocked,

        ApplicationAndLicenseVersionDoesNotMatch,

        AllWorkstationUsed,

        AllReactivationUsed,

        InvalidApplicationId,

        InvalidLicenseNumber,

        CompanyDoesNotExist,

        NoActivationForHardwareIdentifier,

        InvalidPasswordOrNIP,

        TrialLicensesAreNotAllowed,

        TrialLicenseAlreadyUsed,

        LicenseInUseByAnotherCompany,

        EmailInUse
    }
}
