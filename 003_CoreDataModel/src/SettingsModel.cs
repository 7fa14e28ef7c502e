/*
 * Holds site and API URLs, default language and country, and the application and API versions.
 */
namespace Core.DataModel
{
    public class SettingsModel
    {
        public string SiteUrl { get; set; }
        public string APIUrl { get; set; }
        public string DefaultLanguageCode { get; set; }
        public string DefaultCountry { get; set; }
        public string ApplicationVersion { get; set; }
        public int APIVersion { get; set; }
    }
}
