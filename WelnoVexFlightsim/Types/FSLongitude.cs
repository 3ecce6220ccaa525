using System;

namespace WelnoVex.Flightsim.Types
{
    /// <summary>
    /// A longitude in decimal degrees, east positive. Bgl is the packed form that BGL files
    /// store: 180 degrees west is 0 and each unit is 360 / (3 * 0x10000000) degrees eastward.
    /// </summary>
    [Serializable]
    public class FSLongitude
    {
        private const double BglUnitsPerDegree = 3.0 * 0x10000000 / 360.0;

        public double Decimal { get; set; }

        public double Radians
        {
            get { return Decimal * Math.PI / 180.0; }
        }

        public int Bgl
        {
            get { return (int)Math.Round((Decimal + 180.0) * BglUnitsPerDegree); }
            set { Decimal = value / BglUnitsPerDegree - 180.0; }
        }

        /// <summary>The longitude as text, in the format DefinedUnits.Coordinates names.</summary>
        public string Value
        {
            get { return CoordinateText.Format(Decimal, 'E', 'W'); }
        }
    }
}
