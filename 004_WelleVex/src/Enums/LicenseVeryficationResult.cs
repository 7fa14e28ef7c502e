/*
 * Reports a license as valid or expired; Unknown is the default.
 */
namespace WelleVex.Enums
{
    public enum LicenseVeryficationResult
    {
        Unknown,

        Valid,

        Expired
    }
}
