using System;
using System.Drawing;

namespace WelnoVex.AirportDesignEditor
{
    /// <summary>Text and colour helpers shared by the shapes and dialogs.</summary>
    public static class Common
    {
        /// <summary>The n-th (from 1) field of the text split at the separator; past the last field, the last.</summary>
        public static string NthField(this string text, string separator, int n)
        {
            if (string.IsNullOrEmpty(text)) return string.Empty;
            string[] fields = text.Split(new[] { separator }, StringSplitOptions.None);
            return fields[Math.Max(0, Math.Min(n, fields.Length) - 1)];
        }

        /// <summary>The colour with the transparency given in percent (0 opaque, 100 invisible).</summary>
        public static Color UpdateTransparency(this Color color, int transparency)
        {
            int percent = Math.Max(0, Math.Min(100, transparency));
            return Color.FromArgb(255 * (100 - percent) / 100, color);
        }
    }
}
