using System;
using System.Collections.Generic;
using System.Linq;
using WelnoVex.Flightsim.Enumerations;

namespace WelnoVex.Flightsim.Scenery.SceneryObject
{
    // What a SceneryObject (the placed object: position, heading, flags) holds as its item: a
    // library object, an effect, a generic building or a trigger.

    /// <summary>A model from a library, by its GUID, drawn Scale times its size.</summary>
    [Serializable]
    public partial class LibraryObject : SceneryBase
    {
        public LibraryObject()
        {
            Type = SceneryObjectType.LibraryObject;
        }

        public Guid GUID { get; set; }

        public double Scale { get; set; } = 1;

        /// <summary>The model's size (X by Y) and facing, from its library record.</summary>
        public double Width { get; set; }

        public double Length { get; set; }

        public double Facing { get; set; }

        public string Category { get; set; } = string.Empty;

        public bool IsKnownLibraryObject { get; set; }
    }

    /// <summary>A simulator effect (a .fx file) with its parameters.</summary>
    [Serializable]
    public partial class Effect : SceneryBase
    {
        public Effect()
        {
            Type = SceneryObjectType.Effect;
        }

        public string EffectName { get; set; } = string.Empty;

        public string EffectParameters { get; set; } = string.Empty;
    }

    /// <summary>A generic building; SizeX and SizeZ are its width and length.</summary>
    [Serializable]
    public partial class GenericBuilding : SceneryBase
    {
        public GenericBuilding() : this(SceneryObjectType.FlatRoofBuilding) { }

        protected GenericBuilding(SceneryObjectType type)
        {
            Type = type;
        }

        public float SizeX { get; set; } = 20;

        public float SizeZ { get; set; } = 20;
    }

    [Serializable]
    public class FlatRoofBuilding : GenericBuilding
    {
        public FlatRoofBuilding() : base(SceneryObjectType.FlatRoofBuilding) { }
    }

    [Serializable]
    public class RidgeRoofBuilding : GenericBuilding
    {
        public RidgeRoofBuilding() : base(SceneryObjectType.RidgeRoofBuilding) { }
    }

    [Serializable]
    public class MultiSidedBuilding : GenericBuilding
    {
        public MultiSidedBuilding() : base(SceneryObjectType.MultiSidedBuilding) { }
    }

    [Serializable]
    public class PeakedRoofBuilding : GenericBuilding
    {
        public PeakedRoofBuilding() : base(SceneryObjectType.PeakedRoofBuilding) { }
    }

    [Serializable]
    public class PyramidalBuilding : GenericBuilding
    {
        public PyramidalBuilding() : base(SceneryObjectType.PyramidalBuilding) { }
    }

    [Serializable]
    public class SlantRoofBuilding : GenericBuilding
    {
        public SlantRoofBuilding() : base(SceneryObjectType.SlantRoofBuilding) { }
    }

    /// <summary>A trigger: its item says what it triggers (a SceneryElement.FuelTrigger).</summary>
    [Serializable]
    public partial class Trigger : SceneryBase
    {
        public Trigger()
        {
            Type = SceneryObjectType.Trigger;
        }

        public double TriggerHeight { get; set; }
    }

    /// <summary>
    /// A terrain shape polygon (its items are the vertices). Type here is the polygon's kind as
    /// the user names it ("Airport Background"); TypeCodeName is the compiler's name for it.
    /// </summary>
    [Serializable]
    public class ShapePoly : SceneryObject
    {
        public ShapePoly()
        {
            base.Type = SceneryObjectType.ShapePolygon;
        }

        public new string Type { get; set; } = "Not Set";

        public string TypeCodeName { get; set; } = string.Empty;

        public string TagName { get; set; } = "Not Set";

        /// <summary>Each vertex keeps its own altitude.</summary>
        public bool EditIndividualPoints { get; set; }

        public int Transparency { get; set; }
    }

    /// <summary>
    /// A rectangle (Position its centre, ExcludeWidth by ExcludeHeight metres, north up) in which
    /// the simulator leaves out the kinds of scenery objects it names, or all of them.
    /// </summary>
    [Serializable]
    public partial class ExclusionRectangle : SceneryObject
    {
        public ExclusionRectangle()
        {
            Type = SceneryObjectType.ExclusionRectangle;
        }

        public double ExcludeWidth { get; set; }

        public double ExcludeHeight { get; set; }

        public bool ExcludeAll { get; set; }

        public bool ExcludeBeacons { get; set; }

        public bool ExcludeEffects { get; set; }

        public bool ExcludeExtrusionBridges { get; set; }

        public bool ExcludeGenericBuildings { get; set; }

        public bool ExcludeLibraryObjects { get; set; }

        public bool ExcludeTaxiwaySigns { get; set; }

        public bool ExcludeTriggers { get; set; }

        public bool ExcludeWindsocks { get; set; }

        /// <summary>
        /// Reads an exclusion record (section 0x2E): after the WORD id and DWORD size, the west
        /// longitude, north latitude, east longitude and south latitude (packed BGL form) at 0x06,
        /// and a WORD of flags at 0x16, bit 0 up: all, beacons, effects, extrusion bridges, generic
        /// buildings, library objects, taxiway signs, triggers, windsocks.
        /// </summary>
        public override void Decompile(byte[] bytes)
        {
            Types.FSPoint northWest = new Types.FSPoint(), southEast = new Types.FSPoint();
            northWest.Longitude.Bgl = BitConverter.ToInt32(bytes, 0x06);
            northWest.Latitude.Bgl = BitConverter.ToInt32(bytes, 0x0A);
            southEast.Longitude.Bgl = BitConverter.ToInt32(bytes, 0x0E);
            southEast.Latitude.Bgl = BitConverter.ToInt32(bytes, 0x12);
            Position = new Types.FSPoint((northWest.Latitude.Decimal + southEast.Latitude.Decimal) / 2, (northWest.Longitude.Decimal + southEast.Longitude.Decimal) / 2);
            ExcludeHeight = (northWest.Latitude.Decimal - southEast.Latitude.Decimal) * 111120.0;
            ExcludeWidth = (southEast.Longitude.Decimal - northWest.Longitude.Decimal) * 111120.0 * Math.Cos(Position.Latitude.Radians);
            int flags = BitConverter.ToUInt16(bytes, 0x16);
            Func<int, bool> bit = n => (flags & (1 << n)) != 0;
            ExcludeAll = bit(0); ExcludeBeacons = bit(1); ExcludeEffects = bit(2); ExcludeExtrusionBridges = bit(3); ExcludeGenericBuildings = bit(4);
            ExcludeLibraryObjects = bit(5); ExcludeTaxiwaySigns = bit(6); ExcludeTriggers = bit(7); ExcludeWindsocks = bit(8);
        }

        /// <summary>The object stands inside the rectangle and is of a kind it excludes (all: any placed object, not airports or navaids).</summary>
        public bool Excludes(SceneryBase item)
        {
            var halfY = ExcludeHeight / 2 / 111120.0;
            var halfX = ExcludeWidth / 2 / (111120.0 * Math.Cos(Position.Latitude.Radians));
            if (Math.Abs(item.Position.Latitude.Decimal - Position.Latitude.Decimal) > halfY
                || Math.Abs(item.Position.Longitude.Decimal - Position.Longitude.Decimal) > halfX) return false;
            if (ExcludeAll) return item.GetType() == typeof(SceneryObject);
            var kinds = new HashSet<SceneryObjectType>(new[] { item.Type }.Concat(item.Items.Select(i => i.Type)));
            return (ExcludeBeacons && kinds.Contains(SceneryObjectType.Beacon))
                   || (ExcludeEffects && kinds.Contains(SceneryObjectType.Effect))
                   || (ExcludeGenericBuildings && item.Items.Any(i => i is GenericBuilding))
                   || (ExcludeLibraryObjects && kinds.Contains(SceneryObjectType.LibraryObject))
                   || (ExcludeTaxiwaySigns && (kinds.Contains(SceneryObjectType.TaxiwaySign) || kinds.Contains(SceneryObjectType.Signs)))
                   || (ExcludeTriggers && (kinds.Contains(SceneryObjectType.Trigger) || item.Items.Any(i => i is Trigger)))
                   || (ExcludeWindsocks && kinds.Contains(SceneryObjectType.Windsock));
        }
    }
}
