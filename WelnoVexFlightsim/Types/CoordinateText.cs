/*
 * Turns a signed coordinate in degrees into text led by a hemisphere letter, in the style
 * DefinedUnits.Coordinates picks, always with invariant-culture digits.
 */
using System;
using System.Globalization;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;

namespace WelnoVex.Flightsim.Types
{
    /// <summary>
    /// Prints a coordinate with its hemisphere letter: N47.258333°, N47° 15.5000' or
    /// N47° 15' 30.00", as DefinedUnits.Coordinates chooses.
    /// </summary>
    internal static class CoordinateText
    {
        internal static string Format(double value, char positive, char negative)
        {
            // Zero counts as the positive hemisphere; the sign moves into the letter, so the
            // numbers below are never negative.
            char hemisphere = value < 0 ? negative : positive;
            double degrees = Math.Abs(value);
            CultureInfo c = CultureInfo.InvariantCulture;
            switch (DefinedUnits.Coordinates)
            {
                case CoordinateUnits.Decimal:
                    return hemisphere + degrees.ToString("0.000000", c) + "°";
                case CoordinateUnits.DegMin:
                    // Total minutes are rounded before splitting, so degrees and minutes come from
                    // one value; 47.258333 gives 2835.5, so 47° 15.5000'.
                    double minutes = Math.Round(degrees * 60.0, 4);
                    return string.Format(c, "{0}{1}° {2:0.0000}'", hemisphere, Math.Floor(minutes / 60.0), minutes % 60.0);
                default:
                    // 47.258333 rounds to 170130.00 seconds: 47 degrees, 930 left, so 15' 30.00".
                    double seconds = Math.Round(degrees * 3600.0, 2);
                    return string.Format(c, "{0}{1}° {2}' {3:0.00}\"", hemisphere, Math.Floor(seconds / 3600.0),
                        Math.Floor(seconds % 3600.0 / 60.0), seconds % 60.0);
            }
        }
    }
}
