using System;

namespace WelnoVex.Flightsim.Types
{
    /// <summary>
    /// A position on the earth: a latitude and a longitude in decimal degrees.
    /// </summary>
    [Serializable]
    public class FSPoint
    {
        public FSPoint()
        {
        }

        public FSPoint(double latitude, double longitude)
        {
            Latitude.Decimal = latitude;
            Longitude.Decimal = longitude;
        }

        public FSLatitude Latitude { get; set; } = new FSLatitude();

        public FSLongitude Longitude { get; set; } = new FSLongitude();
    }
}
