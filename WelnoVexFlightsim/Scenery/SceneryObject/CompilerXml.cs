/*
 * Turns the scenery tree into the compiler's XML. ToXml on any object returns that object's
 * elements, or none when it is skipped. Each kind overrides XmlElements to build its own element,
 * while groups and collections gather their items' elements recursively. The helper class X builds
 * elements from flat name/value argument lists, formats values in the invariant culture
 * (upper-case enum names, TRUE/FALSE, metres with an M suffix) and maps enums whose schema names
 * differ. Airport then sorts its records into the schema's order and wraps aprons and edge lights;
 * all other elements follow it.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;

// Each kind of object writes its own elements of the BGL compiler's XML (FSData): SceneryFile.Code
// joins them. Positions are decimal degrees, altitudes and lengths metres ("M").
namespace WelnoVex.Flightsim.Scenery.SceneryObject
{
    internal static class X
    {
        /// <summary>
        /// All numbers are formatted with this culture, so a machine whose locale uses decimal
        /// commas still writes 47.5 and not 47,5.
        /// </summary>
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        /// <summary>An element; each pair of args after the name is an attribute name and value, an XElement or a sequence of them is a child.</summary>
        public static XElement E(string name, params object[] parts)
        {
            var e = new XElement(name);
            // Flattening first lets a helper such as Place return an object[] of pairs that
            // splices into the list as if it were written inline.
            var args = Flat(parts).ToArray();
            for (int i = 0; i < args.Length; i++)
            {
                // A string counts as an attribute name only when a next argument exists and is
                // neither an element nor a sequence of elements. Otherwise, as in "name",
                // X.E(...), the string is added as text content.
                if (args[i] is string a && i + 1 < args.Length && !(args[i + 1] is XElement) && !(args[i + 1] is IEnumerable<XElement>))
                {
                    // A null value drops the attribute but still consumes its name. This is why
                    // optional attributes are passed as cond ? value : null.
                    if (args[i + 1] != null) e.SetAttributeValue(a, Text(args[i + 1]));
                    i++;
                }
                else if (args[i] != null) e.Add(args[i]);
            }
            return e;
        }

        /// <summary>
        /// Only nested object arrays are expanded, recursively. Lists and other sequences pass
        /// through whole, and XElement.Add adds their items.
        /// </summary>
        private static IEnumerable<object> Flat(object[] parts)
        {
            foreach (var p in parts)
                if (p is object[] inner) foreach (var q in Flat(inner)) yield return q;
                else yield return p;
        }

        public static string Text(object v)
        {
            // Upper-case TRUE/FALSE, as the schema spells booleans.
            if (v is bool b) return b ? "TRUE" : "FALSE";
            // Up to eight decimals with trailing zeros dropped: 47.123456789 becomes "47.12345679"
            // and 1.0 becomes "1".
            if (v is double d) return d.ToString("0.########", Inv);
            // Floats are widened first and cut to four decimals, so 0.1f, held as 0.100000001...,
            // is written as "0.1".
            if (v is float f) return ((double)f).ToString("0.####", Inv);
            // Enums become the upper-case member name, so ParkingType.Ramp_GA_Small is written as
            // RAMP_GA_SMALL.
            if (v is Enum) return v.ToString().ToUpperInvariant();
            return Convert.ToString(v, Inv);
        }

        /// <summary>
        /// 12.5 becomes "12.5M", with the number formatted as a double above.
        /// </summary>
        public static string M(double metres) { return Text(metres) + "M"; }

        /// <summary>lat, lon and (unless alt is false) alt of an object.</summary>
        public static object[] Place(SceneryBase o, bool alt = true)
        {
            var p = new List<object> { "lat", o.Position.Latitude.Decimal, "lon", o.Position.Longitude.Decimal };
            // Only alt is preformatted as metres; lat and lon stay doubles and get Text's
            // eight-decimal format when E sets them.
            if (alt) p.AddRange(new object[] { "alt", M(o.Altitude) });
            return p.ToArray();
        }

        public static IEnumerable<XElement> Vertices(SceneryBase o)
        {
            // Each item becomes a Vertex with only lat and lon. The items' own ToXml, and so their
            // skip flags, are not consulted.
            return o.Items.Select(v => E("Vertex", Place(v, false)));
        }

        public static string Number(RunwayNumber n)
        {
            // Members up to RWY36 are written as their integer value in two digits (a value of 9
            // gives "09"); members after it use their upper-case name.
            return n <= RunwayNumber.RWY36 ? ((int)n).ToString("00") : n.ToString().ToUpperInvariant();
        }

        /// <summary>The schema's surface names (BITUMINOUS, OIL_TREATED, STEEL_MATS...).</summary>
        public static string Surface(RunwaySurface s)
        {
            // Only these three members are spelled differently in the schema; every other member
            // uses its upper-case name.
            return s == RunwaySurface.Bituminus ? "BITUMINOUS" : s == RunwaySurface.OilTreated ? "OIL_TREATED"
                : s == RunwaySurface.SteelMats ? "STEEL_MATS" : s.ToString().ToUpperInvariant();
        }

        /// <summary>
        /// DASH is written as the schema's NONE.
        /// </summary>
        public static string Designator(RunwayDesignator d) { return d == RunwayDesignator.DASH ? "NONE" : d.ToString().ToUpperInvariant(); }

        public static XElement Fuel(object services)
        {
            // Works on whatever object is passed (Services or a trigger's FuelTrigger) and picks
            // every public FuelAvailability property. With the AV prefix cut and leading zeros
            // trimmed, AV073 gives type "73", while JETA1 stays "JETA1". Fuels at UNKNOWN are
            // dropped.
            var fuel = services.GetType().GetProperties().Where(p => p.PropertyType == typeof(FuelAvailability))
                .Select(p => new { Type = p.Name.StartsWith("AV") ? p.Name.Substring(2).TrimStart('0') : p.Name, Value = (FuelAvailability)p.GetValue(services) })
                .Where(f => f.Value != FuelAvailability.UNKNOWN);
            // Returns null rather than an empty Services element when no fuel is known, so callers
            // can leave it out.
            return fuel.Select(f => E("Fuel", "type", f.Type, "availability", f.Value)).ToList() is var list && list.Count > 0 ? E("Services", list) : null;
        }

        public static string Fix(FixType t)
        {
            switch (t)
            {
                // Enroute and landing variants share one schema type.
                case FixType.EnrouteVor: case FixType.LandingVor: return "VOR";
                case FixType.EnrouteNdb: case FixType.LandingNdb: return "NDB";
                case FixType.TerminalNdb: return "TERMINAL_NDB";
                case FixType.EnrouteWaypoint: return "WAYPOINT";
                case FixType.LandingRunway: return "RUNWAY";
                // None gives null, so E leaves the fix type attribute out.
                case FixType.None: return null;
                // Any fix type not listed falls back to TERMINAL_WAYPOINT.
                default: return "TERMINAL_WAYPOINT";
            }
        }
    }

    public partial class SceneryBase
    {
        /// <summary>The compiler's XML elements for this object, none when it is left out of the compile.</summary>
        public IEnumerable<XElement> ToXml()
        {
            // A skipped object drops its whole subtree, because items are only reached through
            // this call.
            return SkipCompile || ForceSkipCompile ? Enumerable.Empty<XElement>() : XmlElements();
        }

        /// <summary>By default an object is a group: the elements of its items.</summary>
        protected virtual IEnumerable<XElement> XmlElements()
        {
            // Recurses through each item's ToXml, so a skipped item contributes nothing. The list
            // is materialised so the items are walked only once.
            return Items.SelectMany(i => i.ToXml()).ToList();
        }
    }

    public partial class SceneryObject
    {
        /// <summary>The placed object (its items a library object, effect, building, trigger or beacon): a SceneryObject element; a plain collection (taxi points, signs...) is a group.</summary>
        protected override IEnumerable<XElement> XmlElements()
        {
            // Subclasses that do not override this, and objects whose type name ends in
            // Collection, act as plain groups. Only an object of exactly SceneryObject type is
            // wrapped in a SceneryObject element around its items' elements.
            if (GetType() != typeof(SceneryObject) || Type.ToString().EndsWith("Collection")) return base.XmlElements();
            return new[] { Placed(base.XmlElements()) };
        }

        protected XElement Placed(object content)
        {
            // The complexity levels are mapped to the schema's words by hand, and any other value,
            // Normal included, becomes NORMAL. Each flag adds an empty child element only when it
            // is set, because E skips the nulls.
            return X.E("SceneryObject", X.Place(this), "altitudeIsAgl", IsAGL, "pitch", Pitch, "bank", Bank, "heading", Heading,
                "imageComplexity", ImageComplexity == ImageComplexity.VeryLow ? "VERY_SPARSE" : ImageComplexity == ImageComplexity.Low ? "SPARSE"
                : ImageComplexity == ImageComplexity.High ? "DENSE" : ImageComplexity == ImageComplexity.VeryHigh ? "VERY_DENSE" : "NORMAL",
                content, NoAutogenSuppress ? X.E("NoAutogenSuppression") : null, NoCrash ? X.E("NoCrash") : null,
                NoFog ? X.E("NoFog") : null, NoShadow ? X.E("NoShadow") : null);
        }
    }

    public partial class Airport
    {
        /// <summary>
        /// Elements with these local names go inside the Airport element and are sorted by their
        /// position in this array. Aprons and ApronEdgeLights are the wrapper elements built below,
        /// and TaxiName is the name TaxiwayName writes.
        /// </summary>
        static readonly string[] Order = { "Services", "DeleteAirport", "Tower", "Runway", "Start", "Com", "Helipad", "Aprons", "ApronEdgeLights",
            "TaxiwayPoint", "TaxiwayParking", "TaxiName", "TaxiwayPath", "TaxiwaySign", "Approach", "Waypoint", "Ndb", "Jetway", "BlastFence", "BoundaryFence" };

        /// <summary>The Airport element with its records in the schema's order; the objects that stand outside an airport (placed objects, VORs, markers, exclusions) follow it.</summary>
        protected override IEnumerable<XElement> XmlElements()
        {
            var all = base.XmlElements().ToList();
            // Apron and EdgeLights are not in Order by themselves, so they are picked out here to
            // be regrouped.
            var inside = all.Where(e => Order.Contains(e.Name.LocalName) || e.Name == "Apron" || e.Name == "EdgeLights").ToList();
            var aprons = inside.Where(e => e.Name == "Apron").ToList();
            var lights = inside.Where(e => e.Name == "EdgeLights").ToList();
            // Removing them lets the single wrapper elements take their place in the sort.
            inside = inside.Except(aprons).Except(lights).ToList();
            if (aprons.Count > 0) inside.Add(X.E("Aprons", aprons));
            if (lights.Count > 0) inside.Add(X.E("ApronEdgeLights", lights));
            // Attributes whose values are null, such as a missing State, are left out by E.
            // OrderBy is stable, so records of one kind keep the order of the items.
            var airport = X.E("Airport", "region", RegionID, "country", Country, "state", State, "city", City, "name", Name,
                X.Place(this), "magvar", MagVar, "trafficScalar", TrafficScalar, "airportTestRadius", X.M(AirportTestRadius), "ident", ICAO,
                inside.OrderBy(e => Array.IndexOf(Order, e.Name.LocalName)));
            // Everything not placed inside follows the Airport element at the same level:
            // SceneryObject elements from placed objects and windsocks, Vor and Ils elements,
            // markers and exclusions.
            return new[] { airport }.Concat(all.Where(e => !inside.Contains(e) && !aprons.Contains(e) && !lights.Contains(e)));
        }
    }

    public partial class Vor
    {
        /// <summary>A VOR or DME (a Vor element), or an ILS (an Ils element, which its runway holds).</summary>
        protected override IEnumerable<XElement> XmlElements()
        {
            // Null when there is no DME and an empty sequence when the DME is skipped; either way
            // E adds nothing.
            var dme = Dme?.ToXml();
            // A NAV type, or sitting under a Runway, makes this an Ils element; only the Ils
            // carries the glide slope.
            if (VorType == VorType.NAV || Parent is Runway)
                return new[] { X.E("Ils", X.Place(this), "heading", Heading, "frequency", Frequency, "end", End(), "range", Range > 0 ? X.M(Range) : null,
                    "magvar", MagVar, "ident", Ident, "width", Width, "name", VorName, "backCourse", Backcourse, Glideslope?.ToXml(), dme) };
            // A range of zero or less omits the attribute. nav is always written as the opposite
            // of dmeOnly.
            return new[] { X.E("Vor", X.Place(this), "type", VorType, "frequency", Frequency, "range", Range > 0 ? X.M(Range) : null,
                "magvar", MagVar, "region", RegionID, "ident", Ident, "name", VorName, "dme", DmePresent, "dmeOnly", DmeOnly, "nav", !DmeOnly, dme) };
        }

        private string End()
        {
            var runway = Parent as Runway;
            // SECONDARY only when this object's ID is non-empty and matches the parent runway's
            // secondary ID. Any other case, including no runway parent, gives PRIMARY.
            return runway != null && RunwayID.Length > 0 && RunwayID == runway.SecondaryRunwayID ? "SECONDARY" : "PRIMARY";
        }
    }

    public partial class DME
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // As with the other navaids, the range attribute is written only when it is positive.
            return new[] { X.E("Dme", X.Place(this), "range", Range > 0 ? X.M(Range) : null) };
        }
    }

    public partial class GlideSlope
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            return new[] { X.E("GlideSlope", X.Place(this), "pitch", Pitch, "range", Range > 0 ? X.M(Range) : null) };
        }
    }

    public partial class Ndb
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            return new[] { X.E("Ndb", X.Place(this), "type", NdbType, "frequency", Frequency, "range", Range > 0 ? X.M(Range) : null,
                "magvar", MagVar, "region", Region, "ident", Ident, "name", NdbName) };
        }
    }

    public partial class Tacan
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            return new[] { X.E("Tacan", X.Place(this), "channel", Channel, "range", Range > 0 ? X.M(Range) : null, "magvar", MagVar,
                "region", Region, "ident", TacanIdent, "name", TacanName, "dmeOnly", DMEOnly) };
        }
    }

    public partial class Marker
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            return new[] { X.E("Marker", X.Place(this), "type", MarkerType, "heading", Heading, "region", Region, "ident", Ident) };
        }
    }

    public partial class Waypoint
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // Waypoints carry lat and lon only, with no alt.
            return new[] { X.E("Waypoint", X.Place(this, false), "waypointType", WaypointType, "magvar", MagVar,
                "waypointRegion", Region, "waypointIdent", WaypointIdent) };
        }
    }

    public partial class LibraryObject
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // The GUID is written in braced upper-case form,
            // {XXXXXXXX-XXXX-XXXX-XXXX-XXXXXXXXXXXX}.
            return new[] { X.E("LibraryObject", "name", GUID.ToString("B").ToUpperInvariant(), "scale", Scale) };
        }
    }

    public partial class Effect
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // An empty parameter string leaves effectParams out.
            return new[] { X.E("Effect", "effectName", EffectName, "effectParams", EffectParameters.Length > 0 ? EffectParameters : null) };
        }
    }

    public partial class GenericBuilding
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // Any type other than multi-sided or pyramidal is written as a RectangularBuilding.
            string shape = Type == SceneryObjectType.MultiSidedBuilding ? "MultiSidedBuilding"
                : Type == SceneryObjectType.PyramidalBuilding ? "PyramidalBuilding" : "RectangularBuilding";
            // The roof word comes from the three roof types; FLAT is used for all others.
            string roof = Type == SceneryObjectType.RidgeRoofBuilding ? "RIDGE" : Type == SceneryObjectType.PeakedRoofBuilding ? "PEAKED"
                : Type == SceneryObjectType.SlantRoofBuilding ? "SLANT" : "FLAT";
            // The scale is always 1, written as "1"; the footprint comes from SizeX and SizeZ.
            return new[] { X.E("GenericBuilding", "scale", 1.0, X.E(shape, shape == "RectangularBuilding" ? "roofType" : null, roof, "sizeX", SizeX, "sizeZ", SizeZ)) };
        }
    }

    public partial class Trigger
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // Only the first FuelTrigger item is used.
            var fuel = Items.OfType<FuelTrigger>().FirstOrDefault();
            // The Services wrapper returned by Fuel is unwrapped, so the Fuel elements sit
            // directly in Trigger. With no known fuel the ?. yields null and nothing is added.
            // Bias offsets are plain numbers, without the M suffix.
            return new[] { X.E("Trigger", "type", "REFUEL_REPAIR", "triggerHeight", TriggerHeight,
                fuel != null ? X.Fuel(fuel)?.Elements() : null,
                Items.OfType<BiasVertex>().Select(v => X.E("Vertex", "biasX", v.BiasX, "biasZ", v.BiasZ))) };
        }
    }

    public partial class Beacon
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            return new[] { X.E("Beacon", "type", Beacon_Type, "baseType", BeaconBase_Type) };
        }
    }

    public partial class ExclusionRectangle
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // 111120 m is one degree of latitude (60 × 1852 m), and a degree of longitude shrinks
            // by cos(latitude). Half extents are used because the position is the centre. Worked
            // example: a 2222.4 m height gives dLat 0.01°, and a 1111.2 m width at 60° (cos 0.5)
            // gives dLon 555.6 / 55560 = 0.01°.
            double dLat = ExcludeHeight / 2 / 111120.0, dLon = ExcludeWidth / 2 / (111120.0 * Math.Cos(Position.Latitude.Radians));
            double lat = Position.Latitude.Decimal, lon = Position.Longitude.Decimal;
            // Each bound is the centre plus or minus the half extent.
            return new[] { X.E("ExclusionRectangle", "latitudeMinimum", lat - dLat, "latitudeMaximum", lat + dLat,
                "longitudeMinimum", lon - dLon, "longitudeMaximum", lon + dLon, "excludeAllObjects", ExcludeAll,
                "excludeBeaconObjects", ExcludeBeacons, "excludeEffectObjects", ExcludeEffects,
                "excludeExtrusionBridgeObjects", ExcludeExtrusionBridges, "excludeGenericBuildingObjects", ExcludeGenericBuildings,
                "excludeLibraryObjects", ExcludeLibraryObjects, "excludeTaxiwaySignObjects", ExcludeTaxiwaySigns,
                "excludeTriggerObjects", ExcludeTriggers, "excludeWindsockObjects", ExcludeWindsocks) };
        }
    }
}

namespace WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord
{
    public partial class Runway
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            var m = Markings;
            // Takeoff and landing are written TRUE for every value except NO. The items' own
            // elements come last inside Runway; an ILS whose parent is this runway lands there.
            return new[] { X.E("Runway", X.Place(this), "surface", X.Surface(RunwaySurface), "heading", Heading, "length", X.M(Length), "width", X.M(Width),
                "number", X.Number(PrimaryRunwayNumber), "designator", X.Designator(PrimaryRunwayDesignator),
                "patternAltitude", X.M(PatternAltitude), "primaryTakeoff", PrimaryTakeoff != YesNo.NO, "primaryLanding", PrimaryLanding != YesNo.NO,
                "primaryPattern", PrimaryPattern, "secondaryTakeoff", SecondaryTakeoff != YesNo.NO, "secondaryLanding", SecondaryLanding != YesNo.NO,
                "secondaryPattern", SecondaryPattern, "primaryMarkingBias", X.M(PrimaryMarkingBias), "secondaryMarkingBias", X.M(SecondaryMarkingBias),
                X.E("Markings", "alternateThreshold", m.AlternateThreshold, "alternateTouchdown", m.AlternateTouchdown, "alternateFixedDistance", m.AlternateFixedDistance,
                    "alternatePrecision", m.AlternatePrecision, "leadingZeroIdent", m.LeadingZeroIdent, "noThresholdEndArrows", m.NoThresholdEndArrows,
                    "edges", m.Edges, "threshold", m.Threshold, "fixedDistance", m.FixedDistance, "touchdown", m.Touchdown, "dashes", m.Dashes, "ident", m.Ident,
                    "precision", m.Precision, "edgePavement", m.EdgePavement, "singleEnd", m.SingleEnd, "primaryClosed", m.PrimaryClosed,
                    "secondaryClosed", m.SecondaryClosed, "primaryStol", m.PrimaryStol, "secondaryStol", m.SecondaryStol),
                X.E("Lights", "center", Lighting.CenterLights, "edge", Lighting.EdgeLights, "centerRed", Lighting.CenterRed),
                Extension("OffsetThreshold", PrimaryOffsetThreshold, SecondaryOffsetThreshold),
                Extension("BlastPad", PrimaryExtension, SecondaryExtension, RunwayExtensionType.Blastpad),
                Extension("Overrun", PrimaryExtension, SecondaryExtension, RunwayExtensionType.Overrun),
                new[] { PrimaryApproachLights, SecondaryApproachLights }.Where(a => a.Active).Select(a => X.E("ApproachLights", "end", a.End,
                    "system", a.LightType == ApproachLightType.NoApproachAssistance ? "NONE" : a.LightType, "strobes", a.StrobeCount,
                    "reil", a.REIL, "touchdown", a.Touchdown, "endLights", a.EndLights)),
                Vasi("PRIMARY", "LEFT", PrimaryLeftVasi), Vasi("PRIMARY", "RIGHT", PrimaryRightVasi),
                Vasi("SECONDARY", "LEFT", SecondaryLeftVasi), Vasi("SECONDARY", "RIGHT", SecondaryRightVasi),
                base.XmlElements()) };
        }

        /// <summary>
        /// OffsetThreshold passes no type, so any active extension with a length counts. BlastPad
        /// and Overrun read the same two extensions and keep only those of their own type.
        /// </summary>
        private static IEnumerable<XElement> Extension(string name, RunwayExtension primary, RunwayExtension secondary, RunwayExtensionType? type = null)
        {
            // Each end appears at most once, tagged with its End value; inactive or zero-length
            // ends are skipped.
            return new[] { primary, secondary }.Where(x => x.Active && x.Length > 0 && (type == null || x.ExtensionType == type))
                .Select(x => X.E(name, "end", x.End, "length", X.M(x.Length)));
        }

        private static XElement Vasi(string end, string side, Vasi v)
        {
            // Returns null, so nothing is written, for a missing, inactive or None VASI. The type
            // is written as its member name with underscores removed, upper-cased.
            return v == null || !v.Active || v.VasiType == VasiType.None ? null
                : X.E("Vasi", "end", end, "type", v.VasiType.ToString().Replace("_", "").ToUpperInvariant(), "side", side, "biasX", X.M(v.BiasX),
                      "biasZ", X.M(v.BiasZ), "spacing", X.M(v.Spacing), "pitch", v.Pitch);
        }
    }

    public partial class Start
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            return new[] { X.E("Start", "type", StartType, X.Place(this), "heading", Heading,
                "number", X.Number(RunwayNumber), "designator", X.Designator(RunwayDesignator)) };
        }
    }

    public partial class Com
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // The frequency in MHz is written as a double with up to eight decimals.
            return new[] { X.E("Com", "frequency", Frequency, "type", ComType, "name", ComName) };
        }
    }

    public partial class Services
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // Writes nothing when every fuel is UNKNOWN.
            return new[] { X.Fuel(this) }.Where(e => e != null);
        }
    }

    public partial class AirportDelete
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // Each delete flag becomes a TRUE/FALSE deleteAll attribute.
            return new[] { X.E("DeleteAirport", "deleteAllApproaches", DeleteApproaches, "deleteAllApronLights", DeleteApronLights,
                "deleteAllAprons", DeleteAprons, "deleteAllFrequencies", DeleteFrequencies, "deleteAllHelipads", DeleteHelipads,
                "deleteAllRunways", DeleteRunways, "deleteAllStarts", DeleteStarts, "deleteAllTaxiways", DeleteTaxiways,
                "deleteAllBlastFences", DeleteBlastFences, "deleteAllBoundaryFences", DeleteBoundaryFences,
                "deleteAllControlTowers", DeleteControlTowers, "deleteAllJetways", DeleteJetways) };
        }
    }

    public partial class Helipad
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // Normal becomes H and ClosedOffshore becomes CIRCLE; other types use their upper-case
            // name.
            return new[] { X.E("Helipad", X.Place(this), "surface", X.Surface(Surface), "heading", Heading, "length", X.M(Length), "width", X.M(Width),
                "type", HelipadType == HelipadType.Normal ? "H" : HelipadType == HelipadType.ClosedOffshore ? "CIRCLE" : HelipadType,
                "closed", Closed, "transparent", Transparent) };
        }
    }

    public partial class Tower
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // The tower's items become child elements of Tower.
            return new[] { X.E("Tower", X.Place(this), base.XmlElements()) };
        }
    }

    public partial class Windsock
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // Wrapped by Placed, so a windsock is written as a SceneryObject carrying position and
            // flags, which the Airport writer keeps outside the Airport element.
            return new[] { Placed(X.E("Windsock", "poleHeight", X.M(PoleHeight), "sockLength", X.M(SockLength), "lighted", Lighted,
                Colour("PoleColor", PoleColor), Colour("SockColor", SockColor))) };
        }

        private static XElement Colour(string name, string rgb)
        {
            // "255, 0, 0" gives red 255, green 0 and blue 0. A null or empty string, or any count
            // of parts other than three, omits the element.
            var c = (rgb ?? string.Empty).Split(',');
            return c.Length == 3 ? X.E(name, "red", c[0].Trim(), "green", c[1].Trim(), "blue", c[2].Trim()) : null;
        }
    }

    public partial class Fence
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // FenceBlast is written as BlastFence and every other type as BoundaryFence; the
            // profile is a braced upper-case GUID.
            return new[] { X.E(Type == SceneryObjectType.FenceBlast ? "BlastFence" : "BoundaryFence",
                "profile", Profile.ToString("B").ToUpperInvariant(), X.Vertices(this)) };
        }
    }

    public partial class Apron
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            return new[] { X.E("Apron", "surface", X.Surface(Surface), "drawSurface", DrawSurface, "drawDetail", DrawDetail, X.Vertices(this)) };
        }
    }

    public partial class ApronEdgeLightCollection
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            var own = Items.Where(i => !(i is EdgeLights)).ToList();
            // EdgeLights items write themselves through the base call. Any other items become
            // vertices of one more EdgeLights element, which is left out when there are none.
            // Airport later gathers every EdgeLights element into one ApronEdgeLights.
            return base.XmlElements().Concat(own.Count > 0 ? new[] { X.E("EdgeLights", own.Select(v => X.E("Vertex", X.Place(v, false)))) } : new XElement[0]);
        }
    }

    public partial class EdgeLights
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            return new[] { X.E("EdgeLights", X.Vertices(this)) };
        }
    }

    public partial class Jetway
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // Built inline rather than through Placed, so the jetway's SceneryObject has no
            // imageComplexity attribute and no flag elements.
            return new[] { X.E("Jetway", "gateName", GateName, "parkingNumber", ParkingNumber,
                X.E("SceneryObject", X.Place(this), "altitudeIsAgl", IsAGL, "pitch", Pitch, "bank", Bank, "heading", Heading,
                    X.E("LibraryObject", "name", GUID.ToString("B").ToUpperInvariant(), "scale", Scale))) };
        }
    }

    public partial class TaxiwayPoint
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // Point types not listed here are written as NORMAL.
            string type = PointType == TaxiwayPointType.HoldShort ? "HOLD_SHORT" : PointType == TaxiwayPointType.ILS ? "ILS_HOLD_SHORT"
                : PointType == TaxiwayPointType.HdShrtNotDrwn ? "HOLD_SHORT_NO_DRAW" : PointType == TaxiwayPointType.ILSNotDrawn ? "ILS_HOLD_SHORT_NO_DRAW" : "NORMAL";
            return new[] { X.E("TaxiwayPoint", "index", Index, "type", type, "orientation", Orientation, X.Place(this, false)) };
        }
    }

    public partial class TaxiwayParking
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // airlineCodes is omitted when empty. Tee offsets are floats, written with four
            // decimals.
            return new[] { X.E("TaxiwayParking", "index", Index, X.Place(this, false), "heading", Heading, "radius", X.M(Radius),
                "type", ParkingType, "name", ParkingName, "number", Number,
                "airlineCodes", AirlineCodes.Length > 0 ? AirlineCodes : null, "pushBack", Pushback,
                "teeOffset1", TeeOffset1, "teeOffset2", TeeOffset2, "teeOffset3", TeeOffset3, "teeOffset4", TeeOffset4) };
        }
    }

    public partial class TaxiwayName
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            return new[] { X.E("TaxiName", "index", Index, "name", TaxiName) };
        }
    }

    public partial class TaxiwayPath
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            bool runway = PathType == TaxiPathType.Runway;
            // weightLimit is always 0. Runway paths get number and designator but no name; other
            // paths get name set to TaxiNameIndex and no runway fields. The (object) cast lets the
            // int and the null share one conditional.
            return new[] { X.E("TaxiwayPath", "type", PathType, "start", PathStart, "end", PathEnd, "width", X.M(Width),
                "weightLimit", 0, "surface", X.Surface(Surface), "drawSurface", DrawSurface, "drawDetail", DrawDetail,
                "centerLine", CenterLine, "centerLineLighted", CenterLineLighted, "leftEdge", LeftEdge == TaxiPathLine.None ? "NONE" : "SOLID", "leftEdgeLighted", LeftEdgeLighted,
                "rightEdge", RightEdge == TaxiPathLine.None ? "NONE" : "SOLID", "rightEdgeLighted", RightEdgeLighted,
                "number", runway ? X.Number(RunwayNumber) : null, "designator", runway ? X.Designator(RunwayDesignator) : null,
                "name", runway ? null : (object)TaxiNameIndex) };
        }
    }

    public partial class TaxiwaySign
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // The first character of the size's member name is replaced by SIZE, so Y3 becomes
            // SIZE3.
            return new[] { X.E("TaxiwaySign", X.Place(this, false), "heading", Heading, "label", Label,
                "size", "SIZE" + Size.ToString().Substring(1), "justification", Justification) };
        }
    }

    public partial class Approach
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            var legs = Items.OfType<Leg>().ToList();
            // Transitions write their own elements. Legs are split into approach legs (neither
            // missed nor transition legs) and missed-approach legs. suffix is omitted when empty.
            return new[] { X.E("Approach", "type", ApproachType, "runway", X.Number(RunwayNumber), "designator", X.Designator(RunwayDesignator),
                "suffix", Suffix.Length > 0 ? Suffix : null, "gpsOverlay", GpsOverlay, "fixType", X.Fix(FixType), "fixRegion", Region, "fixIdent", FixIdent,
                "altitude", X.M(ApproachAltitude), "heading", Heading, "missedAltitude", X.M(MissedAltitude),
                Items.OfType<Transition>().SelectMany(t => t.ToXml()),
                Legs("ApproachLegs", legs.Where(l => l.Type != SceneryObjectType.MissedLeg && l.Type != SceneryObjectType.TRANSITIONLEG)),
                Legs("MissedApproachLegs", legs.Where(l => l.Type == SceneryObjectType.MissedLeg))) };
        }

        internal static XElement Legs(string name, IEnumerable<Leg> legs)
        {
            var list = legs.SelectMany(l => l.ToXml()).ToList();
            // Returns null when there are no legs, so E adds no empty group; Transition uses this
            // too.
            return list.Count > 0 ? X.E(name, list) : null;
        }
    }
}

namespace WelnoVex.Flightsim.Scenery.SceneryElement
{
    using WelnoVex.Flightsim.Scenery.SceneryObject;

    public partial class Leg
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // The recommended region and ident are written only when a recommended fix type is
            // set. The course attribute's name follows CourseType, and LegBasis picks time or
            // distance. For altitudeDescriptor, None is omitted, Plus becomes "+", Minus becomes
            // "-", and other values use their upper-case name.
            return new[] { X.E("Leg", "type", LegType, "fixType", X.Fix(FixType), "fixRegion", Region, "fixIdent", FixIdent,
                "flyOver", FlyOver, "turnDirection", TurnDirection, "recommendedType", X.Fix(RecommendedType),
                "recommendedRegion", RecommendedType == FixType.None ? null : RecommendedRegion, "recommendedIdent", RecommendedType == FixType.None ? null : RecommendedIdent,
                "theta", Theta, "rho", X.M(Rho), CourseType == CourseType.True ? "trueCourse" : "magneticCourse", Course,
                LegBasis == LegBasis.TIME ? "time" : "distance", LegBasis == LegBasis.TIME ? Time : Distance,
                "altitudeDescriptor", AltitudeDescriptor == AltitudeDescriptor.None ? null : AltitudeDescriptor == AltitudeDescriptor.Plus ? "+" : AltitudeDescriptor == AltitudeDescriptor.Minus ? "-" : AltitudeDescriptor,
                "altitude1", X.M(Altitude1), "altitude2", X.M(Altitude2)) };
        }
    }

    public partial class Transition
    {
        protected override IEnumerable<XElement> XmlElements()
        {
            // Only the first DMEArc item becomes a DmeArc, and DMEArc items are kept out of the
            // transition legs.
            var arc = Items.OfType<DMEArc>().FirstOrDefault();
            return new[] { X.E("Transition", "transitionType", TransitionType, "fixType", X.Fix(FixType), "fixRegion", Region, "fixIdent", FixIdent,
                "altitude", X.M(Altitude),
                arc != null ? X.E("DmeArc", "radial", arc.Radial, "distance", X.M(arc.Distance), "dmeRegion", arc.Region, "dmeIdent", arc.Ident) : null,
                Approach.Legs("TransitionLegs", Items.OfType<Leg>().Where(l => !(l is DMEArc)))) };
        }
    }
}
