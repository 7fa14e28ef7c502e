/*
 * Polish messages for the outcomes of activating an archiver license. Several names repeat those
 * in ActionMessage (Success, InvalidLicenseNumber, LicenseIsBlocked, Unknown) but carry different
 * text, so the class must be named explicitly.
 */
namespace CloudApiClient.Consts
{
    public static class ArchiverActivationMessage
    {
        public static string Success = "Licencja archiwizatora została pomyślnie aktywowana";
        public static string ArchiverLicenseAlreadyUsed = "Licencja archiwizatora została już wykorzystana przez inną firmę";
        public static string InvalidLicenseNumber = "Niepoprawny numer licencji";
        public static string InvalidArchiverNumber = "Niepoprawny numer licencji archiwizatora";
        public static string LicenseIsBlocked = "Licencja jest zablokowana";
        /// <summary>
        /// Says the archiver license was already activated for another program license.
        /// </summary>
        public static string LicenseTypeIsOneLicense = "Licencji archiwizatora została ona już aktywowana dla innej licencji programu.";
        public static string LicenseTypeIsCompanyLicense = "Licencja należy do innej firmy";
        public static string ArchiverLicenseIdBlocked = "Licencja archiwizatora jest zablokowana";
        public static string LicenseIsExpired = "Licencja wygasła";
        public static string InvalidNIPOrPassword = "Niepoprawny numer NIP lub hasło";
        public static string Unknown = "Nastąpił nieoczekiwany bład. Spróbuj ponownie.";
    }
}
