/*
 * Holds the Polish user-facing texts for license activation outcomes, one public static string per
 * result. The outcomes include success, expired or blocked license, used-up reactivations, too
 * many workstations, unknown account and an e-mail already in use. Multi-line texts are joined
 * with Environment.NewLine, which is read once when the class is first used, so line breaks follow
 * the host platform.
 */
namespace CloudApiClient.Consts
{
    public static class ActionMessage
    {
        public static string Success = "Aktywacja przebiegła pomyślnie";
        public static string AllReactivationUsed = "Wszystkie reaktywacje zostały już wykorzystane";
        /// <summary>
        /// Tells the user the program runs on more workstations than the purchased license allows,
        /// and to extend the license through its seller.
        /// </summary>
        public static string AllWorkstationUsed = "Program jest używany na większej liczbie stanowisk niż pozwala na to zakupiona licencja." + System.Environment.NewLine + "Rozszerz licencję o dodatkowe stanowisko. W tym celu skontaktuj się ze sprzedawcą licencji";
        /// <summary>
        /// Used when the login is already registered. It points the user to the existing-account
        /// option and to the password reminder.
        /// </summary>
        public static string CompanyAlreadExists = "Istnieje już zarejestrowane konto użytkownika o takim loginie." + System.Environment.NewLine + "Wybierz opcję \"Mam już utworzone konto użytkownika\" i ponownie zaloguj się." + System.Environment.NewLine + "Jeśli zapomniałeś hasła kliknij na opcję Przypomnij hasło.";
        /// <summary>
        /// Shares its first and last lines with InvalidPasswordOrNIP. This text also asks the user
        /// to check the password, while that one mentions only the login (NIP).
        /// </summary>
        public static string CompanyDoesNotExist = "System nie znalazł takiego konta użytkownika." + System.Environment.NewLine + "Sprawdź czy podałeś prawidłowy login (nr NIP) i hasło." + System.Environment.NewLine + "Jeśli jest to pierwsza aktywacja wybierz opcję \"Jestem nowym klientem/nie mam utworzonego konta użytkownika\"";
        public static string InvalidApplicationId = "Aplikacja o podanej nazwie i numerze wersji nie istnieje, lub została zablokowana." + System.Environment.NewLine + "Skontaktuj się z producentem";
        public static string ApplicationAndLicenseVersionDoesNotMatch = "Nr licencji jest niezgodny z zainstalowaną wersją programu lub aplikacja nie istnieje." + System.Environment.NewLine + "Skontaktuj się z producentem";
        public static string InvalidLicenseNumber = "Nie znaleziono podanego numeru licencji." + System.Environment.NewLine + "Skontaktuj się z producentem";
        public static string InvalidPasswordOrNIP = "System nie znalazł takiego konta użytkownika." + System.Environment.NewLine + "Sprawdź czy podałeś prawidłowy login (nr NIP)." + System.Environment.NewLine + "Jeśli jest to pierwsza aktywacja wybierz opcję \"Jestem nowym klientem/nie mam utworzonego konta użytkownika\"";
        public static string LicenseExpired = "Licencja wygasła";
        public static string TrialLicenseAlreadyUsed = "Licencja demonstracyjna wygasła lub została zastąpiona przez pełną wersję dla firmy.";
        /// <summary>
        /// Warns that the license is unpaid or blocked and that the program will be blocked within
        /// seven days.
        /// </summary>
        public static string LicenseIsBlocked = "Licencja nie została opłacona lub została zablokowana. " + System.Environment.NewLine + "W ciągu 7-dni program zostanie zablokowany." + System.Environment.NewLine + "Skontaktuj się z dostawcą oprogramowania.";
        public static string LoginFailed = "Logowanie nie powiodło się";
        public static string NoActivationForHardwareIdentifier = "Brak aktywacji dla podanego identyfikatora";
        public static string TrialLicensesAreNotAllowed = "Licencje demonstracyjne nie są dozwolone dla tej aplikacji";
        /// <summary>
        /// Says the license number was already activated by another user and asks the user to
        /// recheck it before contacting the producer.
        /// </summary>
        public static string LicenseInUseByAnotherCompany = "Nr licencji został wcześniej aktywowany przez innego użytkownika." + System.Environment.NewLine + "Proszę sprawdzić czy nr licencji został poprawnie wprowadzony." + System.Environment.NewLine + "Jeśli problem nadal występuje skontaktuj się z producentem programu";
        public static string EmailInUse = "Adres e-mail został już wykorzystany w systemie.";
        /// <summary>
        /// Fallback text for an activation error that matches no other case.
        /// </summary>
        public static string Unknown = "Nastąpił nieoczekiwany błąd podczas aktywacji.";
        /// <summary>
        /// Describes the offline flow. The saved file is taken to a workstation with internet
        /// access and activated there, and the file received back is loaded on the offline
        /// workstation.
        /// </summary>
        public static string ActivationOfflineFileSaved = "Plik do aktywacji bez połączenia z internetem został zapisany pod wskazanym adresem." + System.Environment.NewLine + "Możesz wykorzystać ten plik do aktywacji na innym stanowisku posiadającym dostęp do internetu." + System.Environment.NewLine + "W wyniku tej aktywacji otrzymasz plik, który należy wczytać na stanowisku nie mającym dostępu do internetu.";
    }
}
