/*
 * Formats byte counts and second counts as short readable strings: sizes in English units,
 * durations in Polish.
 */
namespace CloudApiClient.Helpers
{
    public static class ConvertUnits
    {
        private static readonly string[] ByteUnits = { "B", "KB", "MB", "GB", "TB" };

        public static string ConvertBytesToDifferentUnits(long bytes)
        {
            double value = bytes;
            int unit = 0;
            // Divides by 1024 until the value is below 1024 or the unit is TB. For example, 1536
            // gives 1.5 KB, with the decimal separator taken from the current culture.
            while (value >= 1024 && unit < ByteUnits.Length - 1)
            {
                value /= 1024;
                unit++;
            }
            return string.Format("{0:0.##} {1}", value, ByteUnits[unit]);
        }

        public static string ConvertSecondsToDifferentUnits(int seconds)
        {
            // Only exact multiples pick a larger unit: 7200 gives 2 godz., but 5400 gives 90 min.
            if (seconds >= 86400 && seconds % 86400 == 0) return seconds == 86400 ? "1 dzień" : (seconds / 86400) + " dni";
            if (seconds >= 3600 && seconds % 3600 == 0) return (seconds / 3600) + " godz.";
            if (seconds >= 60 && seconds % 60 == 0) return (seconds / 60) + " min";
            return seconds + " s";
        }
    }
}
