/*
 * Maps each archive-upload result to the Polish message shown to the user. Any value not listed
 * gets a generic text saying an unexpected error occurred and to try again.
 */
using WelleVex.Enums;

namespace CloudApiClient.Helpers
{
    public static class ShowCreateArchiveResult
    {
        public static string Show(CreateArchiveResult result)
        {
            switch (result)
            {
                case CreateArchiveResult.Success: return "Kopia bazy danych została zarchiwizowana.";
                case CreateArchiveResult.SpaceLimitReached: return "Osiągnięto limit miejsca na serwerze.";
                // This one is for a single file larger than the plan's whole space, whereas
                // SpaceLimitReached is for the space already used on the server.
                case CreateArchiveResult.TooSmallSpaceLimit: return "Plik jest większy niż miejsce dostępne w planie.";
                case CreateArchiveResult.FrequencyLimitReached: return "Kolejną kopię można wysłać dopiero po upływie czasu określonego w planie.";
                case CreateArchiveResult.DailyQuantityLimitReached: return "Osiągnięto dzienny limit wysyłanych kopii.";
                case CreateArchiveResult.QuantityFilesLimitReached: return "Osiągnięto limit liczby plików na serwerze.";
                case CreateArchiveResult.FoundNoPlanArchiver: return "Nie znaleziono planu archiwizatora.";
                case CreateArchiveResult.NotVerifiedLicense: return "Licencja nie została zweryfikowana.";
                case CreateArchiveResult.NotVerifiedActivation: return "Aktywacja nie została zweryfikowana.";
                case CreateArchiveResult.UnsupportedMediaType: return "Nieobsługiwany typ pliku.";
                case CreateArchiveResult.InternalServerError: return "Wystąpił błąd serwera. Spróbuj ponownie.";
                case CreateArchiveResult.NoArchiverLicenseFound: return "Nie znaleziono licencji archiwizatora.";
                case CreateArchiveResult.ArchiverLicenseExpired: return "Licencja archiwizatora wygasła.";
                case CreateArchiveResult.DatabaseLimitForLicenseReached: return "Osiągnięto limit baz danych dla licencji.";
                // Any result without its own case, including values the enum may gain, falls here,
                // so a new result needs a case to get a specific message.
                default: return "Nastąpił nieoczekiwany błąd. Spróbuj ponownie.";
            }
        }
    }
}
