/*
 * Gives typed access to the images embedded in the assembly's Resources resource set. Each image
 * is read through one ResourceManager created on first use and decoded into a new Bitmap. Culture
 * selects the culture for every lookup; when it is null, the current UI culture is used.
 */
using System.Drawing;
using System.IO;
using System.Globalization;
using System.Resources;

namespace WelnoVex.AirportDesignEditor.Properties {
    /// <summary>The images embedded from Resources.resx; the sign bitmaps and the help icon are blank placeholders.</summary>
    internal static class Resources {
        private static ResourceManager resourceManager;

        /// <summary>
        /// The manager is built on the first access and reused after that. Its base name is the
        /// namespace-qualified name of the embedded resources.
        /// </summary>
        internal static ResourceManager ResourceManager =>
            resourceManager ?? (resourceManager = new ResourceManager("WelnoVex.AirportDesignEditor.Properties.Resources", typeof(Resources).Assembly));

        internal static CultureInfo Culture { get; set; }

        /// <summary>The PNG bytes of an embedded image as a bitmap; the stream stays open for the bitmap's life, as GDI+ needs.</summary>
        private static Bitmap Picture(string name) => new Bitmap(new MemoryStream((byte[])ResourceManager.GetObject(name, Culture)));

        /// <summary>
        /// Each property decodes a new Bitmap on every read, so each caller gets its own image to
        /// dispose. Lookups are case-sensitive, so names such as signBorhSides and
        /// signRightdownArrow must match the resource keys exactly. A missing key makes GetObject
        /// return null, and constructing the MemoryStream then throws ArgumentNullException.
        /// </summary>
        internal static Bitmap Help1 => Picture("Help1");
        internal static Bitmap signBorhSides => Picture("signBorhSides");
        internal static Bitmap signDash => Picture("signDash");
        internal static Bitmap signDirection => Picture("signDirection");
        internal static Bitmap signDistanceRemaining2 => Picture("signDistanceRemaining2");
        internal static Bitmap signDot => Picture("signDot");
        internal static Bitmap signDownArrow => Picture("signDownArrow");
        internal static Bitmap signIlsBoundary => Picture("signIlsBoundary");
        internal static Bitmap signInformation => Picture("signInformation");
        internal static Bitmap signLeftBorder => Picture("signLeftBorder");
        internal static Bitmap signLeftDownArrow => Picture("signLeftDownArrow");
        internal static Bitmap signLeftUpArrow => Picture("signLeftUpArrow");
        internal static Bitmap signLocation => Picture("signLocation");
        internal static Bitmap signMandatory => Picture("signMandatory");
        internal static Bitmap signNoEntry => Picture("signNoEntry");
        internal static Bitmap signRightArrow => Picture("signRightArrow");
        internal static Bitmap signRightBorder => Picture("signRightBorder");
        internal static Bitmap signRightUpArrow => Picture("signRightUpArrow");
        internal static Bitmap signRightdownArrow => Picture("signRightdownArrow");
        internal static Bitmap signRunwayBoundary => Picture("signRunwayBoundary");
        internal static Bitmap signUpArrow => Picture("signUpArrow");
        internal static Bitmap signVerticalLine => Picture("signVerticalLine");
        internal static Bitmap signleftArrow => Picture("signleftArrow");
    }
}
