/*
 * Lists license kinds; ProgramLicense is value 0, so it is the default.
 */
namespace WelleVex.Enums
{
    public enum LicenseType
    {
        ProgramLicense,

        ArchiverCompanyLicense,

        ArchiverOneStandLicense,

        InvalidLicense
    }
}
