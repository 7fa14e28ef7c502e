/*
 * Polish error texts for failures outside the activation outcome itself: no internet, unexpected
 * exceptions, and bad local license or activation files. The file also holds the names of the two
 * local data files. Two messages insert their line break through string.Format, which gives the
 * same result as concatenating Environment.NewLine.
 */
namespace CloudApiClient.Consts
{
    public static class ErrorMessage
    {
        public static string NoInternetAccess = "Brak dostępu do internetu. Upewnij się, że masz dostęp do internetu i spróbuj ponownie";
        public static string UnknownException = "Nastąpił nieoczekiwany błąd. Spróbuj ponownie.";
        public static string CanNotSaveAccessCode = "Nastąpił błąd podczas zapisu wyniku aktywacji do pliku.";
        public static string ApplicationValidationFailed = "Podana nazwa aplikacji i numer wersji są niepoprawne, sprawdź czy nie podałeś pustych wartość";
        /// <summary>
        /// Same text as ActionMessage.InvalidApplicationId, except for a space after the line
        /// break.
        /// </summary>
        public static string ApplicationInvalid = "Aplikacja o podanej nazwie i numerze wersji nie istnieje, lub została zablokowana." + System.Environment.NewLine + " Skontaktuj się z producentem";
        public static string UserNotAuthorized = "Twoja aktywacja została usunięte. Zaloguj się ponownie.";
        public static string ApplicationIsNotValidWithLocalLicense = string.Format("Aplikacja o podanej nazwie i numerze wersji nie jest zgodna z lokalną wersją licencji.{0}Skontaktuj się z producentem", System.Environment.NewLine);
        public static string CorruptedLicenseFile = string.Format("Plik przechowujący lokalny model licencji został uszkodzony lub nie został odnaleziony.{0}Dokonaj ponownej aktywacji aby naprawić problem", System.Environment.NewLine);
        public static string IncorrectActivationFile = "Wczytany plik aktywacyjny zawiera niepoprawne dane. Upewnij się, że wczytałeś prawidłowy plik oraz, że jego zawartość nie została zmieniona.";
        public static string InvalidLicense = "Numer licencji nie został odnaleziony w systemie";
    }

    /// <summary>
    /// Bare file names with no directory; the caller decides where activationResult.dat and
    /// accessFile.dat are stored.
    /// </summary>
    public static class LocalFileName
    {
        public static string ActivationResultFile = "activationResult.dat";
        public static string AccessFile = "accessFile.dat";
    }
}
