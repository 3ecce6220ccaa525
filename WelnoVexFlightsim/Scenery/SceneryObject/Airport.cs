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

        /// <summary>
        /// Reads the airport record: position at 0x0C, magnetic variation at 0x24, ICAO and region at 0x28 and 0x2C, the name,
        /// runway (0x04), delete (0x33), apron (0x37) and taxiway (0x1A points, 0x3D parking, 0x1D names, 0x1C paths) sub-records after the 0x38-byte header.
        /// </summary>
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
                if (id == 0x1A || id == 0x3D || id == 0x1C || id == 0x1D || id == 0x37) ReadTaxiways(id, bytes, at);
                if (id != 0x04 && id != 0x33) continue;
                SceneryBase child = id == 0x04 ? (SceneryBase)new AirportRecord.Runway { Parent = this } : new AirportRecord.AirportDelete { Parent = this };
                child.Decompile(bytes.Skip(at).Take(BitConverter.ToInt32(bytes, at + 2)).ToArray());
                Items.Add(child);
            }
        }

        private static readonly TaxiwayPointType?[] PointTypes = { null, TaxiwayPointType.Normal, TaxiwayPointType.HoldShort, null, TaxiwayPointType.ILS, TaxiwayPointType.HdShrtNotDrwn, TaxiwayPointType.ILSNotDrawn };

        /// <summary>
        /// A taxiway sub-record's entries (a WORD count at 0x06, an entry's place its index; empty entries are gaps) into the
        /// airport's collections as the editor keeps them, or an apron (surface, WORD vertex count, vertices) with its vertices.
        /// </summary>
        private void ReadTaxiways(int id, byte[] b, int at)
        {
            Func<FSPoint, FSPoint> copy = pt => new FSPoint(pt.Latitude.Decimal, pt.Longitude.Decimal);
            Func<SceneryBase, int, SceneryBase> place = (item, p) => { item.Position.Longitude.Bgl = BitConverter.ToInt32(b, p); item.Position.Latitude.Bgl = BitConverter.ToInt32(b, p + 4); return item; };
            if (id == 0x37)
            {
                var apron = new AirportRecord.Apron { Parent = this, Surface = b[at + 6] < AirportRecord.Runway.Surfaces.Length ? AirportRecord.Runway.Surfaces[b[at + 6]] : RunwaySurface.Unknown };
                for (int v = 0; v < BitConverter.ToUInt16(b, at + 7); v++) apron.Items.Add(place(new SceneryElement.Vertex { Index = v, Parent = apron }, at + 9 + 8 * v));
                apron.Position = copy(apron.Items.Count > 0 ? apron.Items[0].Position : Position);
                Items.Add(apron);
                return;
            }
            SceneryObjectType type = id == 0x1A ? SceneryObjectType.TaxiwayPointCollection : id == 0x3D ? SceneryObjectType.TaxiwayParkingCollection
                : id == 0x1D ? SceneryObjectType.TaxiNameCollection : SceneryObjectType.TaxiwayPathCollection;
            SceneryBase collection = Items.FirstOrDefault(i => i.Type == type);
            if (collection == null)
            {
                collection = id == 0x3D ? new AirportRecord.TaxiParkingCollection() : id == 0x1D ? new AirportRecord.TaxiNameCollection()
                    : id == 0x1C ? new AirportRecord.TaxiPathCollection() : (SceneryBase)new SceneryObject { Type = type };
                collection.Parent = this;
                Items.Add(collection);
            }
            for (int i = 0, p = at + 8; i < BitConverter.ToUInt16(b, at + 6) && p < b.Length; i++)
            {
                SceneryBase item = null;
                if (id == 0x1A)
                {
                    if (b[p] < PointTypes.Length && PointTypes[b[p]] != null)
                        item = place(new AirportRecord.TaxiwayPoint { Index = i, PointType = PointTypes[b[p]].Value, Orientation = (ForwardReverse)b[p + 1] }, p + 4);
                    p += 12;
                }
                else if (id == 0x3D)
                {
                    uint flags = BitConverter.ToUInt32(b, p);
                    int kind = (int)(flags >> 8) & 15;
                    if (BitConverter.ToSingle(b, p + 4) > 0)
                        item = place(new AirportRecord.TaxiwayParking
                        {
                            Index = i, ParkingName = (ParkingName)(flags & 63), Pushback = (PushbackType)((flags >> 6) & 3), Number = (int)(flags >> 12) & 0xFFF,
                            ParkingType = kind == 12 ? ParkingType.FuelTruck : kind == 13 ? ParkingType.VehicleTruck : (ParkingType)kind,
                            Radius = BitConverter.ToSingle(b, p + 4), Heading = BitConverter.ToSingle(b, p + 8), TeeOffset1 = BitConverter.ToSingle(b, p + 12),
                            TeeOffset2 = BitConverter.ToSingle(b, p + 16), TeeOffset3 = BitConverter.ToSingle(b, p + 20), TeeOffset4 = BitConverter.ToSingle(b, p + 24),
                            AirlineCodes = string.Join(",", Enumerable.Range(0, (int)(flags >> 24)).Select(c => System.Text.Encoding.ASCII.GetString(b, p + 36 + 4 * c, 4).TrimEnd('\0'))),
                        }, p + 28);
                    p += 36 + 4 * (int)(flags >> 24);
                }
                else if (id == 0x1D)
                {
                    string name = System.Text.Encoding.ASCII.GetString(b, p, 8).TrimEnd('\0');
                    if (name.Length > 0) item = new AirportRecord.TaxiwayName { Index = i, TaxiName = name, Position = copy(Position) };
                    p += 8;
                }
                else
                {
                    int end = BitConverter.ToUInt16(b, p + 2), kind = b[p + 4] & 0x1F, edges = b[p + 6];
                    var path = new AirportRecord.TaxiwayPath
                    {
                        PathStart = BitConverter.ToUInt16(b, p), PathEnd = end & 0xFFF, PathType = (TaxiPathType)kind, DrawSurface = (b[p + 4] & 0x20) != 0, DrawDetail = (b[p + 4] & 0x40) != 0,
                        CenterLine = (edges & 1) != 0, CenterLineLighted = (edges & 2) != 0, LeftEdge = (edges & 0x0C) != 0 ? TaxiPathLine.White : TaxiPathLine.None,
                        LeftEdgeLighted = (edges & 0x10) != 0, RightEdge = (edges & 0x60) != 0 ? TaxiPathLine.White : TaxiPathLine.None, RightEdgeLighted = (edges & 0x80) != 0,
                        Surface = b[p + 7] < AirportRecord.Runway.Surfaces.Length ? AirportRecord.Runway.Surfaces[b[p + 7]] : RunwaySurface.Unknown, Width = BitConverter.ToSingle(b, p + 8),
                    };
                    if (kind == (int)TaxiPathType.Runway) { path.RunwayNumber = (RunwayNumber)b[p + 5]; path.RunwayDesignator = (RunwayDesignator)(end >> 12); }
                    else path.TaxiNameIndex = b[p + 5];
                    var start = Items.FirstOrDefault(c => c.Type == SceneryObjectType.TaxiwayPointCollection)?.Items.OfType<AirportRecord.TaxiwayPoint>().FirstOrDefault(t => t.Index == path.PathStart);
                    path.Position = copy(start != null ? start.Position : Position);
                    item = path;
                    p += 20;
                }
                if (item == null) continue;
                item.Parent = collection;
                collection.Items.Add(item);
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
