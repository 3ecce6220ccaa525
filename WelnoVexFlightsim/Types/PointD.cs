using System;

namespace WelnoVex.Flightsim.Types
{
    /// <summary>An offset on the map in metres: X eastward, Y northward.</summary>
    [Serializable]
    public struct PointD
    {
        public double X { get; set; }

        public double Y { get; set; }
    }
}
