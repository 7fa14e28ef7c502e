/*
 * Turns a comma-separated list of English weekday names into their Polish names, as a string
 * extension method.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace CloudApiClient.Helpers
{
    public static class ParseWeekDays
    {
        /// <summary>
        /// Keys compare case-insensitively, so monday maps as well as Monday.
        /// </summary>
        private static readonly Dictionary<string, string> PolishNames = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            { "Monday", "Poniedziałek" }, { "Tuesday", "Wtorek" }, { "Wednesday", "Środa" }, { "Thursday", "Czwartek" },
            { "Friday", "Piątek" }, { "Saturday", "Sobota" }, { "Sunday", "Niedziela" }
        };

        /// <summary>
        /// English day names joined by commas ("Monday,Friday") as Polish names.
        /// </summary>
        public static List<string> Parse(this string dayInWeek)
        {
            // Blank entries and unknown names are dropped, while order and duplicates are kept. "
            // Monday,,Foo,monday" gives two Poniedziałek entries, and null gives an empty list.
            return (dayInWeek ?? string.Empty).Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(day => day.Trim())
                .Where(PolishNames.ContainsKey)
                .Select(day => PolishNames[day])
                .ToList();
        }
    }
}
