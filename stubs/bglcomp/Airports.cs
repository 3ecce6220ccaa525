// Part of the stand-in for the simulator SDK's BGL compiler: the airport and navaid records. It
// checks the Airport (with its runways, starts, frequencies, helipads, aprons, taxiway network,
// approaches, jetways and fences), Vor, Ndb, Marker, Waypoint, ExclusionRectangle and the placed
// objects other than library objects as the compiler's schema gives them, reports each fault with
// its line, and writes the records in the published BGL layout: the airport record (0x3C) with its
// name (0x19), runway (0x04), delete (0x33), apron (0x37), taxiway point (0x1A), parking (0x3D),
// taxi name (0x1D) and taxiway path (0x1C) sub-records in section 0x03, VOR/ILS (0x13), NDB (0x17),
// marker (0x18), waypoint (0x22) and exclusion (section 0x2E) records in sections of their own.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Linq;

namespace BglComp
{
    /// <summary>
    /// Each top-level record is built as bytes by Record and appended by Add to one buffer per
    /// section id, which also counts it there, and Sections hands the buffers over sorted by id.
    /// The first record added sets Lat and Lon, which the caller uses for the file's cell. Read
    /// loads the source itself, apart from the caller's own parse. Start, Com, Helipad, Approach,
    /// Jetway, fence and sign elements and the non-library placed objects are only checked, and
    /// nothing is written for them, while the SDK compiler writes them into the BGL.
    /// </summary>
    public class Airports
    {
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        static readonly string[] Handled = { "Airport", "Vor", "Ndb", "Marker", "Waypoint", "ExclusionRectangle", "Tacan" };
        static readonly string[] AirportChildren = { "Services", "DeleteAirport", "Tower", "Runway", "Start", "Com", "Helipad", "Aprons", "ApronEdgeLights",
            "TaxiwayPoint", "TaxiwayParking", "TaxiName", "TaxiwayPath", "TaxiwaySign", "Approach", "Waypoint", "Ndb", "Jetway", "BlastFence", "BoundaryFence" };
        static readonly string[] Surfaces = { "CONCRETE", "GRASS", "WATER", "CEMENT", "ASPHALT", "", "", "CLAY", "SNOW", "ICE", "", "", "DIRT", "CORAL", "GRAVEL",
            "OIL_TREATED", "STEEL_MATS", "BITUMINOUS", "BRICK", "MACADAM", "PLANKS", "SAND", "SHALE", "TARMAC" };
        static readonly string[] Compass = { "NORTH", "NORTHEAST", "EAST", "SOUTHEAST", "SOUTH", "SOUTHWEST", "WEST", "NORTHWEST" };
        static readonly string[] Designators = { "NONE", "LEFT", "RIGHT", "CENTER", "WATER", "A", "B" };

        readonly Action<int, string> error, warning;
        readonly Dictionary<uint, MemoryStream> sections = new Dictionary<uint, MemoryStream>();
        readonly Dictionary<uint, int> counts = new Dictionary<uint, int>();
        public int Records;
        public double Lat, Lon;

        public Airports(Action<int, string> error, Action<int, string> warning) { this.error = error; this.warning = warning; }

        public static bool Handles(string name) { return Array.IndexOf(Handled, name) >= 0; }

        public void Read(string source)
        {
            var doc = XDocument.Load(source, LoadOptions.SetLineInfo);
            foreach (var e in doc.Root.Elements())
                switch (e.Name.LocalName)
                {
                    case "Airport": Airport(e); break;
                    case "Vor": Vor(e, "", false); break;
                    case "Ndb": Ndb(e, ""); break;
                    case "Marker": Marker(e); break;
                    case "Waypoint": Waypoint(e, ""); break;
                    case "Tacan": Num(e, "lat", -90, 90); Num(e, "lon", -180, 180); Ident(e, "ident", 5, true); break;
                    case "ExclusionRectangle":
                        double south = Num(e, "latitudeMinimum", -90, 90), north = Num(e, "latitudeMaximum", -90, 90), west = Num(e, "longitudeMinimum", -180, 180), east = Num(e, "longitudeMaximum", -180, 180);
                        if (south > north || west > east) Error(e, "the minimum lies beyond the maximum");
                        Add(0x2E, north, west, Record(0x2E, w => { Place(w, north, west, null); Place(w, south, east, null); w.Write((ushort)Flags(e, ExcludeFlags)); }));
                        break;
                    case "SceneryObject": if (e.Element("LibraryObject") == null) Placed(e); break;
                }
        }

        /// <summary>One section per record kind that the XML gave.</summary>
        public IEnumerable<Section> Sections()
        {
            return sections.OrderBy(s => s.Key).Select(s => new Section(s.Key, counts[s.Key], s.Value.ToArray()));
        }

        void Error(XElement e, string message) { error(((IXmlLineInfo)e).LineNumber, e.Name.LocalName + ": " + message); }

        double Num(XElement e, string name, double min, double max, double? fallback = null)
        {
            var a = e.Attribute(name);
            if (a == null)
            {
                if (fallback == null) Error(e, "attribute " + name + " is missing");
                return fallback ?? 0;
            }
            string text = a.Value.Trim();
            double factor = 1, value;
            char unit = text.Length > 0 ? char.ToUpperInvariant(text[text.Length - 1]) : ' ';
            if (unit == 'M' || unit == 'F' || unit == 'N') { text = text.Substring(0, text.Length - 1); factor = unit == 'F' ? 0.3048 : unit == 'N' ? 1852 : 1; }
            if (!double.TryParse(text, NumberStyles.Float, Inv, out value) || value * factor < min || value * factor > max)
            {
                Error(e, string.Format("attribute {0}=\"{1}\" is not a number from {2} to {3}", name, a.Value, min, max));
                return fallback ?? 0;
            }
            return value * factor;
        }

        string Ident(XElement e, string name, int length, bool required)
        {
            string v = ((string)e.Attribute(name) ?? "").ToUpperInvariant();
            if ((required && v.Length == 0) || v.Length > length || v.Any(c => !char.IsLetterOrDigit(c) && c != ' '))
                Error(e, string.Format("attribute {0}=\"{1}\" must be up to {2} letters or digits", name, v, length));
            return v;
        }

        int Choice(XElement e, string name, string[] allowed, int fallback = -1)
        {
            var a = e.Attribute(name);
            int i = a == null ? fallback : Array.IndexOf(allowed, a.Value.ToUpperInvariant());
            if (i < 0 || a != null && a.Value.Length == 0) Error(e, string.Format("attribute {0}=\"{1}\" must be one of {2}", name, (string)a, string.Join(", ", allowed.Where(s => s.Length > 0))));
            return Math.Max(i, 0);
        }

        static uint Pack(string ident)
        {
            uint packed = 0;
            foreach (char c in ident) packed = packed * 38 + (uint)(char.IsDigit(c) ? 2 + c - '0' : char.IsLetter(c) ? 12 + c - 'A' : 0);
            return packed;
        }

        static byte[] Record(ushort id, Action<BinaryWriter> body)
        {
            var ms = new MemoryStream(); var w = new BinaryWriter(ms);
            w.Write(id); w.Write(0); body(w);
            ms.Position = 2; w.Write((int)ms.Length);
            return ms.ToArray();
        }

        static byte[] Name(string text) { return Record(0x19, w => w.Write(Encoding.ASCII.GetBytes(text ?? ""))); }

        void Place(BinaryWriter w, double lat, double lon, double? alt)
        {
            w.Write((int)Math.Round((lon + 180) * 3 * 0x10000000 / 360.0)); w.Write((int)Math.Round((90 - lat) * 2 * 0x10000000 / 180.0));
            if (alt != null) w.Write((int)Math.Round(alt.Value * 1000));
        }

        void Add(uint section, double lat, double lon, byte[] record)
        {
            if (!sections.ContainsKey(section)) { sections[section] = new MemoryStream(); counts[section] = 0; }
            if (Records++ == 0) { Lat = lat; Lon = lon; }
            sections[section].Write(record, 0, record.Length);
            counts[section]++;
        }

        void Airport(XElement e)
        {
            string ident = Ident(e, "ident", 4, true), region = Ident(e, "region", 2, false);
            double lat = Num(e, "lat", -90, 90), lon = Num(e, "lon", -180, 180), alt = Num(e, "alt", -500, 10000), magvar = Num(e, "magvar", -360, 360, 0);
            var runways = new List<byte[]>();
            var points = new HashSet<int>(); var parking = new HashSet<int>(); var names = new HashSet<int>();
            foreach (var c in e.Elements())
                switch (c.Name.LocalName)
                {
                    case "Runway": runways.Add(Runway(c, ident)); break;
                    case "Start": Num(c, "lat", -90, 90); Num(c, "lon", -180, 180); Num(c, "heading", 0, 360); break;
                    case "Com": Num(c, "frequency", 108, 136.992); break;
                    case "Helipad": Num(c, "lat", -90, 90); Num(c, "lon", -180, 180); Num(c, "length", 0.1, 10000); Num(c, "width", 0.1, 10000); break;
                    case "Aprons": foreach (var a in c.Elements()) if (a.Elements("Vertex").Count() < 3) Error(a, "an apron needs at least 3 vertices"); break;
                    case "ApronEdgeLights": foreach (var a in c.Elements()) if (a.Elements("Vertex").Count() < 2) Error(a, "edge lights need at least 2 vertices"); break;
                    case "BlastFence": case "BoundaryFence": if (c.Elements("Vertex").Count() < 2) Error(c, "a fence needs at least 2 vertices"); break;
                    case "TaxiwayPoint": if (!points.Add((int)Num(c, "index", 0, 65535))) Error(c, "index " + (string)c.Attribute("index") + " is used twice"); break;
                    case "TaxiwayParking": if (!parking.Add((int)Num(c, "index", 0, 65535))) Error(c, "index " + (string)c.Attribute("index") + " is used twice"); Num(c, "radius", 0.1, 1000); break;
                    case "TaxiName": names.Add((int)Num(c, "index", 0, 255)); break;
                    case "Waypoint": Waypoint(c, ident); break;
                    case "Ndb": Ndb(c, ident); break;
                    case "Approach": if (c.Attribute("type") == null) Error(c, "attribute type is missing"); break;
                    case "Services": case "DeleteAirport": case "Tower": case "TaxiwaySign": case "TaxiwayPath": case "Jetway": break;
                    default: Error(c, "element " + c.Name.LocalName + " is not allowed in an Airport"); break;
                }
            foreach (var p in e.Elements("TaxiwayPath"))
            {
                bool toParking = ((string)p.Attribute("type") ?? "").ToUpperInvariant() == "PARKING";
                int start = (int)Num(p, "start", 0, 65535), end = (int)Num(p, "end", 0, 65535);
                if (!points.Contains(start) && !parking.Contains(start)) Error(p, "start " + start + " is no TaxiwayPoint");
                if (toParking ? !parking.Contains(end) : !points.Contains(end)) Error(p, "end " + end + " is no " + (toParking ? "TaxiwayParking" : "TaxiwayPoint"));
                if ((int?)p.Attribute("name") > 0 && !names.Contains((int)Num(p, "name", 0, 255))) Error(p, "name " + (string)p.Attribute("name") + " is no TaxiName");
            }
            if (runways.Count == 0) warning(((IXmlLineInfo)e).LineNumber, "Airport " + ident + " has no runway");
            var subs = e.Elements("DeleteAirport").Select(d => Record(0x33, w => { w.Write((ushort)Flags(d, DeleteFlags)); w.Write(0); }))
                .Concat(e.Elements("Aprons").Elements("Apron").Select(Apron)).Concat(Taxiways(e).Where(r => r != null)).ToList();
            // The airport record carries counts of frequencies, starts, approaches and helipads
            // taken from the XML, but no sub-records follow for them, unlike the SDK compiler,
            // which writes a sub-record for each one.
            Add(0x03, lat, lon, Record(0x3C, w =>
            {
                w.Write((byte)runways.Count); w.Write((byte)e.Elements("Com").Count()); w.Write((byte)e.Elements("Start").Count());
                w.Write((byte)e.Elements("Approach").Count()); w.Write((byte)e.Elements("Aprons").Elements().Count()); w.Write((byte)e.Elements("Helipad").Count());
                // The second position is the tower's place, and it gets the airport's own position
                // even when a Tower element gives another. Services is not encoded.
                Place(w, lat, lon, alt); Place(w, lat, lon, alt); w.Write((float)magvar); w.Write(Pack(ident)); w.Write(Pack(region));
                w.Write(0); w.Write(0); w.Write(Name((string)e.Attribute("name")));
                foreach (var r in runways.Concat(subs)) w.Write(r);
            }));
        }

        static readonly string[] DeleteFlags = new[] { "Approaches", "ApronLights", "Aprons", "Frequencies", "Helipads", "Runways", "Starts", "Taxiways",
            "BlastFences", "BoundaryFences", "ControlTowers", "Jetways" }.Select(f => "deleteAll" + f).ToArray();
        static readonly string[] ExcludeFlags = new[] { "All", "Beacon", "Effect", "ExtrusionBridge", "GenericBuilding", "Library", "TaxiwaySign", "Trigger", "Windsock" }
            .Select(f => "exclude" + f + "Objects").ToArray();
        static readonly string[] PointTypes = { "", "NORMAL", "HOLD_SHORT", "", "ILS_HOLD_SHORT", "HOLD_SHORT_NO_DRAW", "ILS_HOLD_SHORT_NO_DRAW" };
        static readonly string[] PathTypes = { "", "TAXI", "RUNWAY", "PARKING", "PATH", "CLOSED", "VEHICLE" };
        static readonly string[] ParkingTypes = { "NONE", "RAMP_GA", "RAMP_GA_SMALL", "RAMP_GA_MEDIUM", "RAMP_GA_LARGE", "RAMP_CARGO", "RAMP_MIL_CARGO",
            "RAMP_MIL_COMBAT", "GATE_SMALL", "GATE_MEDIUM", "GATE_HEAVY", "DOCK_GA", "FUEL", "VEHICLES" };
        static readonly string[] ParkingNames = new[] { "NONE", "PARKING", "N_PARKING", "NE_PARKING", "E_PARKING", "SE_PARKING", "S_PARKING", "SW_PARKING",
            "W_PARKING", "NW_PARKING", "GATE", "DOCK" }.Concat(Enumerable.Range('A', 26).Select(c => "GATE_" + (char)c)).ToArray();
        static readonly string[] Edges = { "NONE", "SOLID", "DASHED", "SOLID_DASHED" };

        static bool Flag(XElement e, string name) { return ((string)e.Attribute(name) ?? "").ToUpperInvariant() == "TRUE"; }

        /// <summary>One bit per attribute that is TRUE, bit 0 for the first.</summary>
        static int Flags(XElement e, string[] names) { return Enumerable.Range(0, names.Length).Sum(i => Flag(e, names[i]) ? 1 << i : 0); }

        int RunwayNumber(XElement e)
        {
            string n = ((string)e.Attribute("number") ?? "").ToUpperInvariant();
            int number, compass = Array.IndexOf(Compass, n);
            if (compass >= 0) return 37 + compass;
            if (!int.TryParse(n, out number) || number < 1 || number > 36) { Error(e, "attribute number=\"" + n + "\" must be 01 to 36 or a compass direction"); number = 36; }
            return number;
        }

        /// <summary>The apron sub-record (0x37): surface, vertex count, then each vertex's longitude and latitude.</summary>
        byte[] Apron(XElement e)
        {
            int surface = Choice(e, "surface", Surfaces);
            var vertices = e.Elements("Vertex").Select(v => new[] { Num(v, "lat", -90, 90), Num(v, "lon", -180, 180) }).ToList();
            return Record(0x37, w => { w.Write((byte)surface); w.Write((ushort)vertices.Count); foreach (var v in vertices) Place(w, v[0], v[1], null); });
        }

        /// <summary>
        /// The taxiway sub-records, each a WORD count of fixed-size entries whose place is their
        /// index (gaps are left as empty entries): taxiway points (0x1A), parking spots (0x3D),
        /// taxi names (0x1D) and taxiway paths (0x1C).
        /// </summary>
        IEnumerable<byte[]> Taxiways(XElement e)
        {
            Func<string, Action<BinaryWriter, XElement>, byte[]> list = (name, entry) =>
            {
                var items = e.Elements(name).GroupBy(c => (int)Num(c, "index", 0, 65535, -1)).Where(g => g.Key >= 0).ToDictionary(g => g.Key, g => g.First());
                return items.Count == 0 ? null : Record((ushort)(name == "TaxiwayPoint" ? 0x1A : name == "TaxiwayParking" ? 0x3D : 0x1D), w =>
                {
                    w.Write((ushort)(items.Keys.Max() + 1));
                    for (int i = 0; i <= items.Keys.Max(); i++) entry(w, items.ContainsKey(i) ? items[i] : null);
                });
            };
            yield return list("TaxiwayPoint", (w, p) =>
            {
                if (p == null) { w.Write(new byte[12]); return; }
                w.Write((byte)Choice(p, "type", PointTypes, 1)); w.Write((byte)(((string)p.Attribute("orientation") ?? "").ToUpperInvariant() == "REVERSE" ? 1 : 0));
                w.Write((ushort)0); Place(w, Num(p, "lat", -90, 90), Num(p, "lon", -180, 180), null);
            });
            yield return list("TaxiwayParking", (w, p) =>
            {
                if (p == null) { w.Write(new byte[36]); return; }
                var codes = ((string)p.Attribute("airlineCodes") ?? "").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(c => c.Trim()).ToList();
                w.Write(Choice(p, "name", ParkingNames, 1) | Choice(p, "pushBack", new[] { "NONE", "LEFT", "RIGHT", "BOTH" }, 0) << 6
                        | Choice(p, "type", ParkingTypes) << 8 | ((int)Num(p, "number", 0, 3999, 0)) << 12 | codes.Count << 24);
                w.Write((float)Num(p, "radius", 0.1, 1000)); w.Write((float)Num(p, "heading", 0, 360, 0));
                for (int t = 1; t <= 4; t++) w.Write((float)Num(p, "teeOffset" + t, 0, 50, 0));
                Place(w, Num(p, "lat", -90, 90), Num(p, "lon", -180, 180), null);
                foreach (var c in codes) w.Write(Encoding.ASCII.GetBytes(c.PadRight(4, '\0').Substring(0, 4)));
            });
            yield return list("TaxiName", (w, n) => w.Write(Encoding.ASCII.GetBytes(((string)n?.Attribute("name") ?? "").PadRight(8, '\0').Substring(0, 8))));
            var paths = e.Elements("TaxiwayPath").ToList();
            if (paths.Count > 0) yield return Record(0x1C, w =>
            {
                w.Write((ushort)paths.Count);
                foreach (var p in paths)
                {
                    int type = Choice(p, "type", PathTypes), runway = type == 2 ? RunwayNumber(p) : (int)Num(p, "name", 0, 255, 0);
                    w.Write((ushort)Num(p, "start", 0, 65535)); w.Write((ushort)((int)Num(p, "end", 0, 4095) | (type == 2 ? Choice(p, "designator", Designators, 0) << 12 : 0)));
                    w.Write((byte)(type | (Flag(p, "drawSurface") ? 0x20 : 0) | (Flag(p, "drawDetail") ? 0x40 : 0))); w.Write((byte)runway);
                    w.Write((byte)((Flag(p, "centerLine") ? 1 : 0) | (Flag(p, "centerLineLighted") ? 2 : 0) | Choice(p, "leftEdge", Edges, 0) << 2 | (Flag(p, "leftEdgeLighted") ? 0x10 : 0)
                                   | Choice(p, "rightEdge", Edges, 0) << 5 | (Flag(p, "rightEdgeLighted") ? 0x80 : 0)));
                    w.Write((byte)Choice(p, "surface", Surfaces, 4)); w.Write((float)Num(p, "width", 0.1, 1000)); w.Write((float)Num(p, "weightLimit", 0, 1e9, 0)); w.Write(0);
                }
            });
        }

        byte[] Runway(XElement e, string airport)
        {
            double lat = Num(e, "lat", -90, 90), lon = Num(e, "lon", -180, 180), alt = Num(e, "alt", -500, 10000);
            double heading = Num(e, "heading", 0, 360), length = Num(e, "length", 1, 100000), width = Num(e, "width", 1, 10000), pattern = Num(e, "patternAltitude", 0, 10000, 0);
            int surface = Choice(e, "surface", Surfaces);
            int number = RunwayNumber(e);
            int designator = Choice(e, "designator", Designators, 0);
            int second = number <= 36 ? (number + 17) % 36 + 1 : (number - 37 + 4) % 8 + 37;
            int secondDesignator = designator == 1 ? 2 : designator == 2 ? 1 : designator;
            foreach (var ils in e.Elements("Ils")) Vor(ils, airport, true);
            // The runway's lighting, marking and threshold data are written as zeros, and its
            // child elements other than Ils are skipped. The SDK compiler encodes them, along with
            // offset thresholds, blast pads, overruns, VASIs and approach lights as runway
            // sub-records.
            return Record(0x04, w =>
            {
                w.Write((ushort)surface); w.Write((byte)number); w.Write((byte)designator); w.Write((byte)second); w.Write((byte)secondDesignator);
                w.Write(0); w.Write(0); Place(w, lat, lon, alt);
                w.Write((float)length); w.Write((float)width); w.Write((float)heading); w.Write((float)pattern); w.Write((ushort)0); w.Write((byte)0); w.Write((byte)0);
            });
        }

        void Vor(XElement e, string airport, bool ils)
        {
            double lat = Num(e, "lat", -90, 90), lon = Num(e, "lon", -180, 180), alt = Num(e, "alt", -500, 10000);
            double mhz = Num(e, "frequency", 108, 117.95), range = Num(e, "range", 0, 1000000, 0), magvar = Num(e, "magvar", -360, 360, 0);
            string ident = Ident(e, "ident", 5, true), region = Ident(e, "region", 2, false);
            int type = ils ? 4 : 1 + Choice(e, "type", new[] { "TERMINAL", "LOW", "HIGH", "ILS", "VOT" }, 2);
            bool dmeOnly = ((string)e.Attribute("dmeOnly") ?? "").ToUpperInvariant() == "TRUE";
            int flags = (dmeOnly ? 0 : 1) | (((string)e.Attribute("backCourse") ?? "").ToUpperInvariant() == "TRUE" ? 4 : 0)
                      | (e.Element("GlideSlope") != null ? 8 : 0) | (e.Element("Dme") != null || ((string)e.Attribute("dme") ?? "").ToUpperInvariant() == "TRUE" ? 16 : 0);
            Add(0x13, lat, lon, Record(0x13, w =>
            {
                w.Write((byte)type); w.Write((byte)flags); Place(w, lat, lon, alt); w.Write((int)Math.Round(mhz * 1000000)); w.Write((float)range); w.Write((float)magvar);
                w.Write(Pack(ident) << 5); w.Write((Pack(region) & 0x7FF) | Pack(airport) << 11); w.Write(Name((string)e.Attribute("name")));
            }));
        }

        void Ndb(XElement e, string airport)
        {
            double lat = Num(e, "lat", -90, 90), lon = Num(e, "lon", -180, 180), alt = Num(e, "alt", -500, 10000);
            double khz = Num(e, "frequency", 190, 1750), range = Num(e, "range", 0, 1000000, 0), magvar = Num(e, "magvar", -360, 360, 0);
            string ident = Ident(e, "ident", 5, true), region = Ident(e, "region", 2, false);
            int type = Choice(e, "type", new[] { "COMPASS_POINT", "MH", "H", "HH" }, 2);
            Add(0x17, lat, lon, Record(0x17, w =>
            {
                w.Write((ushort)type); w.Write((int)Math.Round(khz * 1000)); Place(w, lat, lon, alt); w.Write((float)range); w.Write((float)magvar);
                w.Write(Pack(ident) << 5); w.Write((Pack(region) & 0x7FF) | Pack(airport) << 11); w.Write(Name((string)e.Attribute("name")));
            }));
        }

        void Marker(XElement e)
        {
            double lat = Num(e, "lat", -90, 90), lon = Num(e, "lon", -180, 180), alt = Num(e, "alt", -500, 10000), heading = Num(e, "heading", 0, 360, 0);
            int type = Choice(e, "type", new[] { "INNER", "MIDDLE", "OUTER", "BACKCOURSE" });
            string ident = Ident(e, "ident", 5, false), region = Ident(e, "region", 2, false);
            Add(0x18, lat, lon, Record(0x18, w =>
            {
                w.Write((byte)0); w.Write((float)heading); w.Write((byte)type); Place(w, lat, lon, alt); w.Write(Pack(ident)); w.Write(Pack(region));
            }));
        }

        void Waypoint(XElement e, string airport)
        {
            double lat = Num(e, "lat", -90, 90), lon = Num(e, "lon", -180, 180), magvar = Num(e, "magvar", -360, 360, 0);
            int type = Choice(e, "waypointType", new[] { "NAMED", "UNNAMED", "VOR", "NDB", "OFF_ROUTE", "IAF", "FAF" });
            string ident = Ident(e, "waypointIdent", 5, true), region = Ident(e, "waypointRegion", 2, false);
            Add(0x22, lat, lon, Record(0x22, w =>
            {
                w.Write((byte)(type + 1)); w.Write((byte)0); Place(w, lat, lon, null); w.Write((float)magvar);
                w.Write(Pack(ident) << 5); w.Write((Pack(region) & 0x7FF) | Pack(airport) << 11);
            }));
        }

        /// <summary>
        /// Effects, generic buildings, triggers, windsocks and beacons are only checked here and
        /// never written, whereas the SDK compiler places them as records in the scenery object
        /// section.
        /// </summary>
        void Placed(XElement e)
        {
            Num(e, "lat", -90, 90); Num(e, "lon", -180, 180); Num(e, "alt", -1000, 100000);
            var inner = e.Elements().FirstOrDefault(c => new[] { "Effect", "GenericBuilding", "Trigger", "Windsock", "Beacon" }.Contains(c.Name.LocalName));
            if (inner == null) Error(e, "holds no library object, effect, building, trigger, windsock or beacon");
            else if (inner.Name == "Effect" && string.IsNullOrEmpty((string)inner.Attribute("effectName"))) Error(inner, "attribute effectName is missing");
        }
    }
}
