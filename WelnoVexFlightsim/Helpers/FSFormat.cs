using System.Globalization;
using System.Linq;

namespace WelnoVex.Flightsim.Helpers
{
    /// <summary>Display forms of the names the scenery formats use.</summary>
    public static class FSFormat
    {
        /// <summary>
        /// An enum or XML name for display: words split at '_' and spaces, a word in capitals
        /// written with a capital first letter only ("GATE_HEAVY" gives "Gate Heavy"), a word
        /// that has small letters left as it is ("HoldShort").
        /// </summary>
        public static string PascalCase(this string text)
        {
            if (string.IsNullOrEmpty(text)) return text ?? string.Empty;
            var words = text.Split(new[] { '_', ' ' }, System.StringSplitOptions.RemoveEmptyEntries)
                .Select(w => w.Any(char.IsLower) ? w : CultureInfo.InvariantCulture.TextInfo.ToTitleCase(w.ToLowerInvariant()));
            return string.Join(" ", words);
        }
    }
}
