using System;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.Flightsim.Scenery.SceneryObject
{
    /// <summary>
    /// An airport: its ICAO ident, name and place, its reference point (Position, also called
    /// ARP), altitude and magnetic variation; its Items are the objects that belong to it.
    /// </summary>
    [Serializable]
    public class Airport : SceneryObject
    {
        public Airport()
        {
            Type = SceneryObjectType.Airport;
        }

        public string ICAO { get; set; } = string.Empty;

        /// <summary>The airport's name: the same value as Name.</summary>
        public string AirportName
        {
            get { return Name; }
            set { Name = value; }
        }

        public string City { get; set; } = string.Empty;

        public string State { get; set; } = string.Empty;

        public string Country { get; set; } = string.Empty;

        /// <summary>Magnetic variation in degrees.</summary>
        public double MagVar { get; set; }

        /// <summary>The airport reference point: the same point as Position.</summary>
        public FSPoint ARP
        {
            get { return Position; }
        }

        public double Latitude
        {
            get { return Position.Latitude.Decimal; }
            set { Position.Latitude.Decimal = value; }
        }

        public double Longitude
        {
            get { return Position.Longitude.Decimal; }
            set { Position.Longitude.Decimal = value; }
        }
    }
}
