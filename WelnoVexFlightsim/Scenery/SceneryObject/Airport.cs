using System;
using System.Linq;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.Flightsim.Scenery.SceneryObject
{
    /// <summary>
    /// An airport: its ICAO ident, name and place, its reference point (Position, also called
    /// ARP), altitude and magnetic variation; its Items are the objects that belong to it.
    /// </summary>
    [Serializable]
    public partial class Airport : SceneryObject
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

        /// <summary>Whether the airport came from the simulator's stock scenery.</summary>
        public bool AirportIsStock { get; set; }

        /// <summary>The share of AI traffic the airport gets, from 0 to 1.</summary>
        public double TrafficScalar { get; set; } = 0.7;

        /// <summary>The radius around the reference point inside which the airport's objects lie.</summary>
        public double AirportTestRadius { get; set; } = 5000;

        public string RegionID { get; set; } = string.Empty;

        /// <summary>Reads the airport record: position at 0x0C, magnetic variation at 0x24, ICAO and region at 0x28 and 0x2C, the name, runway (0x04) and delete (0x33) sub-records after the 0x38-byte header.</summary>
        public override void Decompile(byte[] bytes)
        {
            BglRecord.Place(this, bytes, 0x0C);
            MagVar = BitConverter.ToSingle(bytes, 0x24);
            ICAO = BglRecord.Ident(BitConverter.ToUInt32(bytes, 0x28));
            RegionID = BglRecord.Ident(BitConverter.ToUInt32(bytes, 0x2C));
            Name = BglRecord.Name(bytes, 0x38) ?? string.Empty;
            for (int at = 0x38; at + 6 <= bytes.Length && BitConverter.ToInt32(bytes, at + 2) >= 6; at += BitConverter.ToInt32(bytes, at + 2))
            {
                int id = BitConverter.ToInt16(bytes, at);
                if (id != 0x04 && id != 0x33) continue;
                SceneryBase child = id == 0x04 ? (SceneryBase)new AirportRecord.Runway { Parent = this } : new AirportRecord.AirportDelete { Parent = this };
                child.Decompile(bytes.Skip(at).Take(BitConverter.ToInt32(bytes, at + 2)).ToArray());
                Items.Add(child);
            }
        }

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

        /// <summary>The airport's delete record; one that deletes nothing when it has none.</summary>
        public AirportRecord.AirportDelete DeleteAirport
        {
            get { return Items.OfType<AirportRecord.AirportDelete>().FirstOrDefault() ?? new AirportRecord.AirportDelete(); }
        }
    }
}
