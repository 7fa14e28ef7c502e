/*
 * Holds the literal names AccessCode, ApiKey and Lang; Language maps to the shorter Lang.
 */
namespace WelleVex.Consts
{
    public static class WebApiAuthorizationVerbs
    {
        public const string AccessCode = @"AccessCode";

        public const string ApiKey = @"ApiKey";

        public const string Language = @"Lang";
    }
}
