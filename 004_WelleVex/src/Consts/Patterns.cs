/*
 * Holds anchored regular expressions for version numbers, zip codes and prices.
 */
namespace WelleVex.Consts
{
    public static class Patterns
    {
        public const string VersionNumber = @"^[1-9]\d{0,2}\.\d{1,2}$";

        public const string ZipCode = @"^\d{2}-\d{3}$";
        /// <summary>
        /// Matches 12, 12. or 12,5 with comma or dot, up to two decimals.
        /// </summary>
        public const string Price = @"^(\d+(?:[,.]\d{0,2})?)$";

    }
}
