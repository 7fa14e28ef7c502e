/*
 * Lists archive creation outcomes: success, space, frequency and quantity limits, missing plan or
 * license, verification failures, media type and server errors.
 */
namespace WelleVex.Enums
{
    public enum CreateArchiveResult
    {
        /// <summary>
        /// Unknown has value 0, so an unassigned result never reads as Success.
        /// </summary>
        Unknown,

        Success,

        SpaceLimitReached,

        TooSmallSpaceLimit,

        FrequencyLimitReached,

        DailyQuantityLimitReached,

        QuantityFilesLimitReached,

        FoundNoPlanArchiver,

        NotVerifiedLicense,

        NotVerifiedActivation,

        UnsupportedMediaType,

        InternalServerError,

        NoArchiverLicenseFound,

        ArchiverLicenseExpired,

        DatabaseLimitForLicenseReached
    }
}
