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

        /// <summary>
        /// The colour with the transparency given as its alpha (0 invisible, 255 opaque), as the
        /// shapes keep it: a surface's colour alpha, or 255 for an opaque ground polygon.
        /// </summary>
        public static Color UpdateTransparency(this Color color, int transparency)
        {
            return Color.FromArgb(Math.Max(0, Math.Min(255, transparency)), color);
        }
    }
}
