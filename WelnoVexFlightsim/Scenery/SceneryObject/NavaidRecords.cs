using System;
using System.Text;
using WelnoVex.Flightsim.Enumerations;

namespace WelnoVex.Flightsim.Scenery.SceneryObject
{
    /// <summary>
    /// Reading the navaid records of a BGL file (the simulator's published layout): a WORD id, a
    /// DWORD size, then the record's fields; positions in the packed BGL form, idents packed in
    /// base 38 (blank, -, 0-9, A-Z).
    /// </summary>
    internal static class BglRecord
    {
        public static string Ident(uint packed)
        {
            var text = new StringBuilder();
            // Peels base-38 digits from the low end, so each character is inserted at the front; a
            // packed value of 0 yields an empty string.
            for (; packed > 0; packed /= 38)
            {
                var c = (int)(packed % 38);
                // Worked case: 458 gives 458 % 38 = 2, which is '0', then 12, which is 'A', so the
                // result is "A0"; codes 0 and 1 both become a space.
                text.Insert(0, c >= 12 ? (char)('A' + c - 12) : c >= 2 ? (char)('0' + c - 2) : ' ');
            }
            return text.ToString().Trim();
        }

        public static void Place(SceneryBase item, byte[] bytes, int at)
        {
            item.Position.Longitude.Bgl = BitConverter.ToInt32(bytes, at);
            item.Position.Latitude.Bgl = BitConverter.ToInt32(bytes, at + 4);
            // The stored altitude is an integer in thousandths of the Altitude unit.
            item.Altitude = BitConverter.ToInt32(bytes, at + 8) / 1000.0;
        }

        /// <summary>The text of the name sub-record (id 0x19) among the sub-records from at on.</summary>
        public static string Name(byte[] bytes, int at)
        {
            while (at + 6 <= bytes.Length)
            {
                var size = BitConverter.ToInt32(bytes, at + 2);
                // A size below 6 would never advance past the header, so the scan stops there
                // instead of looping.
                if (size < 6) break;
                // Math.Min keeps a truncated record from reading past the array's end, and TrimEnd
                // strips the NUL padding.
                if (BitConverter.ToInt16(bytes, at) == 0x19) return Encoding.ASCII.GetString(bytes, at + 6, Math.Min(size, bytes.Length - at) - 6).TrimEnd('\0');
                at += size;
            }
            return string.Empty;
        }
    }

    public partial class Vor
    {
        /// <summary>A VOR/ILS record: type, flags, position, frequency (Hz), range, magvar, ident, region and airport.</summary>
        public override void Decompile(byte[] bytes)
        {
            int flags = bytes[7];
            // Type byte 4 maps to NAV; any other byte is cast directly.
            VorType = bytes[6] == 4 ? VorType.NAV : (VorType)bytes[6];
            // Bit 0 clear means the station is DME only.
            DmeOnly = (flags & 1) == 0;
            Backcourse = (flags & 4) != 0;
            GlideslopePresent = (flags & 8) != 0;
            DmePresent = (flags & 16) != 0;
            BglRecord.Place(this, bytes, 8);
            // Hz to MHz, for example 110300000 becomes 110.3.
            Frequency = BitConverter.ToInt32(bytes, 20) / 1000000.0;
            Range = BitConverter.ToSingle(bytes, 24);
            MagVar = BitConverter.ToSingle(bytes, 28);
            // The low 5 bits of this DWORD are dropped before the ident is unpacked.
            Ident = BglRecord.Ident(BitConverter.ToUInt32(bytes, 32) >> 5);
            // The low 11 bits hold the region, and the bits above them hold the airport ident.
            RegionID = BglRecord.Ident(BitConverter.ToUInt32(bytes, 36) & 0x7FF);
            AirportID = BglRecord.Ident(BitConverter.ToUInt32(bytes, 36) >> 11);
            Name = VorName = BglRecord.Name(bytes, 40);
        }
    }

    public partial class Ndb
    {
        /// <summary>An NDB record: type, frequency (Hz), position, range, magvar, ident, region and airport.</summary>
        public override void Decompile(byte[] bytes)
        {
            NdbType = (NdbType)BitConverter.ToInt16(bytes, 6);
            // Hz to kHz, for example 350000 becomes 350.
            Frequency = BitConverter.ToInt32(bytes, 8) / 1000.0;
            BglRecord.Place(this, bytes, 12);
            Range = BitConverter.ToSingle(bytes, 24);
            MagVar = BitConverter.ToSingle(bytes, 28);
            Ident = BglRecord.Ident(BitConverter.ToUInt32(bytes, 32) >> 5);
            Region = BglRecord.Ident(BitConverter.ToUInt32(bytes, 36) & 0x7FF);
            Airport = BglRecord.Ident(BitConverter.ToUInt32(bytes, 36) >> 11);
            Name = NdbName = BglRecord.Name(bytes, 40);
        }
    }

    public partial class Waypoint
    {
        /// <summary>A waypoint record: type, route count, position, magvar, ident, region and airport.</summary>
        public override void Decompile(byte[] bytes)
        {
            // The byte is reduced by one and clamped at zero, so bytes 0 and 1 both give the first
            // WaypointType.
            WaypointType = (WaypointType)Math.Max(0, bytes[6] - 1);
            Position.Longitude.Bgl = BitConverter.ToInt32(bytes, 8);
            Position.Latitude.Bgl = BitConverter.ToInt32(bytes, 12);
            MagVar = BitConverter.ToSingle(bytes, 16);
            WaypointIdent = BglRecord.Ident(BitConverter.ToUInt32(bytes, 20) >> 5);
            Region = BglRecord.Ident(BitConverter.ToUInt32(bytes, 24) & 0x7FF);
            // Any nonzero airport bits mark the waypoint as belonging to an airport.
            OnAirport = (BitConverter.ToUInt32(bytes, 24) >> 11) != 0;
            Name = WaypointIdent;
        }
    }

    public partial class Marker
    {
        /// <summary>A marker record: heading at 7, type at 11, position, ident and region.</summary>
        public override void Decompile(byte[] bytes)
        {
            Heading = BitConverter.ToSingle(bytes, 7);
            MarkerType = (MarkerType)bytes[11];
            BglRecord.Place(this, bytes, 12);
            // Unlike the other records, the marker's ident DWORD is unpacked unshifted.
            Ident = BglRecord.Ident(BitConverter.ToUInt32(bytes, 24));
            Region = BglRecord.Ident(BitConverter.ToUInt32(bytes, 28));
            Name = Ident;
        }
    }
}

namespace WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord
{
    public partial class Runway
    {
        /// <summary>
        /// Indexed by the record's surface code, for example code 4 is Asphalt.
        /// </summary>
        internal static readonly RunwaySurface[] Surfaces =
        {
            RunwaySurface.Concrete, RunwaySurface.Grass, RunwaySurface.Water, RunwaySurface.Cement, RunwaySurface.Asphalt, RunwaySurface.Unknown,
            RunwaySurface.Unknown, RunwaySurface.Clay, RunwaySurface.Snow, RunwaySurface.Ice, RunwaySurface.Unknown, RunwaySurface.Unknown,
            RunwaySurface.Dirt, RunwaySurface.Coral, RunwaySurface.Gravel, RunwaySurface.OilTreated, RunwaySurface.SteelMats, RunwaySurface.Bituminus,
            RunwaySurface.Brick, RunwaySurface.Macadam, RunwaySurface.Planks, RunwaySurface.Sand, RunwaySurface.Shale, RunwaySurface.Tarmac
        };

        /// <summary>A runway sub-record: surface, both ends' numbers and designators, position, length, width, heading, pattern altitude.</summary>
        public override void Decompile(byte[] bytes)
        {
            int surface = BitConverter.ToUInt16(bytes, 6);
            // A code past the end of the table falls back to Unknown instead of throwing.
            RunwaySurface = surface < Surfaces.Length ? Surfaces[surface] : RunwaySurface.Unknown;
            BglRecord.Place(this, bytes, 20);
            Length = BitConverter.ToSingle(bytes, 32);
            Width = BitConverter.ToSingle(bytes, 36);
            Heading = BitConverter.ToSingle(bytes, 40);
            PatternAltitude = BitConverter.ToSingle(bytes, 44);
            PrimaryRunwayNumber = (RunwayNumber)bytes[8];
            PrimaryRunwayDesignator = (RunwayDesignator)bytes[9];
            SecondaryRunwayNumber = (RunwayNumber)bytes[10];
            SecondaryRunwayDesignator = (RunwayDesignator)bytes[11];
            // Name is copied only after both ends' numbers and designators have been read.
            Name = RunwayName;
        }
    }
}
