using WelnoVex.Flightsim.Enumerations;

namespace WelnoVex.Flightsim.Common
{
    /// <summary>
    /// The units the user has chosen for the values the editor shows and takes in; the start-up
    /// and the program options set them from the settings.
    /// </summary>
    public static class DefinedUnits
    {
        public static DimensionUnits Dimension { get; set; }

        public static AltitudeUnits Altitude { get; set; }

        public static DistanceUnits Distance { get; set; }

        public static ParkingUnits Parking { get; set; }

        public static CoordinateUnits Coordinates { get; set; }

        /// <summary>The label of the dimension unit: "Feet" or "Meters" in full, else "ft" or "m".</summary>
        public static string DimensionUnitsLabel(bool full)
        {
            if (full) return Dimension.ToString();
            return Dimension == DimensionUnits.Feet ? "ft" : "m";
        }
    }
}
