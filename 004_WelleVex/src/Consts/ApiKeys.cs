/*
 * Holds two API keys as constants, which are compiled into any referencing assembly.
 */
namespace WelleVex.Consts
{
    public static class ApiKeys
    {
        public const string ProviderApiKey = "<PROVIDER_API_KEY>";

        public const string WebApiKey = "<WEB_API_KEY>";
    }
}
