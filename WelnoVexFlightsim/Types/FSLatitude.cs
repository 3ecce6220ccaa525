using System;

namespace WelnoVex.Flightsim.Types
{
    /// <summary>
    /// A latitude in decimal degrees, north positive. Bgl is the packed form that BGL files
    /// store: 90 degrees north is 0 and each unit is 180 / (2 * 0x10000000) degrees southward.
    /// </summary>
    [Serializable]
    public class FSLatitude
    {
        private const double BglUnitsPerDegree = 2.0 * 0x10000000 / 180.0;

        public double Decimal { get; set; }

        public double Radians
        {
            get { return Decimal * Math.PI / 180.0; }
        }

        public int Bgl
        {
            get { return (int)Math.Round((90.0 - Decimal) * BglUnitsPerDegree); }
            set { Decimal = 90.0 - value / BglUnitsPerDegree; }
        }

        /// <summary>The latitude as text, in the format DefinedUnits.Coordinates names.</summary>
        public string Value
        {
            get { return CoordinateText.Format(Decimal, 'N', 'S'); }
        }
    }
}
