using System;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;

namespace WelnoVex.Flightsim.Types
{
    /// <summary>A length held in metres, read in metres, feet or the user's dimension units.</summary>
    [Serializable]
    public class FSDimension
    {
        public FSDimension() { }

        public FSDimension(double meters)
        {
            Meters = meters;
        }

        public double Meters { get; set; }

        public double Feet
        {
            get { return Meters * 3.2808399200439453; }
        }

        /// <summary>The length in DefinedUnits.Dimension.</summary>
        public double Value
        {
            get { return DefinedUnits.Dimension == DimensionUnits.Feet ? Feet : Meters; }
            set { Meters = DefinedUnits.Dimension == DimensionUnits.Feet ? value / 3.2808399200439453 : value; }
        }
    }
}
