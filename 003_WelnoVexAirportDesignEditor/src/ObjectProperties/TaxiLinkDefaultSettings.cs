/*
 * Reads one comma-separated line of taxi link defaults into a TaxiwayPath, and Serialize writes it
 * back in the same field order. Enums are written by name and booleans as True or False, both of
 * which the constructor parses again.
 */
using System;
using System.Globalization;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;

namespace WelnoVex.AirportDesignEditor.ObjectProperties
{
    /// <summary>
    /// The settings a new taxi link of one type starts with, one line of the defaults file:
    /// PathType,Width,Surface,CenterLine,CenterLineLighted,LeftEdge,LeftEdgeLighted,RightEdge,RightEdgeLighted
    /// </summary>
    public class TaxiLinkDefaultSettings
    {
        public TaxiLinkDefaultSettings(string line)
        {
            // A line with fewer than nine fields throws IndexOutOfRangeException. Fields beyond
            // the ninth are ignored.
            var f = line.Split(',');
            Path.PathType = parse(Path.PathType, f[0]);
            Path.Width = double.Parse(f[1], CultureInfo.InvariantCulture);
            Path.Surface = parse(Path.Surface, f[2]);
            Path.CenterLine = bool.Parse(f[3]);
            Path.CenterLineLighted = bool.Parse(f[4]);
            Path.LeftEdge = parse(Path.LeftEdge, f[5]);
            Path.LeftEdgeLighted = bool.Parse(f[6]);
            Path.RightEdge = parse(Path.RightEdge, f[7]);
            Path.RightEdgeLighted = bool.Parse(f[8]);
        }

        public TaxiwayPath Path { get; } = new TaxiwayPath();

        public string Serialize()
        {
            return string.Join(",", Path.PathType, Path.Width.ToString(CultureInfo.InvariantCulture), Path.Surface,
                Path.CenterLine, Path.CenterLineLighted, Path.LeftEdge, Path.LeftEdgeLighted, Path.RightEdge, Path.RightEdgeLighted);
        }

        /// <summary>
        /// The first argument only supplies T from the property's current value. The text is
        /// trimmed and parsed ignoring case, so " runway" gives TaxiPathType.Runway.
        /// </summary>
        private static T parse<T>(T type, string text) where T : struct
        {
            return (T)Enum.Parse(typeof(T), text.Trim(), true);
        }
    }
}
