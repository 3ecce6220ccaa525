using System;
using System.Linq;
using WelnoVex.Flightsim.Enumerations;

namespace WelnoVex.Flightsim.Scenery.SceneryObject
{
    /// <summary>
    /// A VOR, a DME or an ILS localizer (Type Ils). An ILS sits under its runway and owns its
    /// glide slope and DME as items: Glideslope and Dme are those items, and setting one
    /// replaces the old one and makes the ILS its parent.
    /// </summary>
    [Serializable]
    public partial class Vor : SceneryObject
    {
        public Vor()
        {
            Type = SceneryObjectType.Vor;
        }

        public string Ident { get; set; } = string.Empty;

        /// <summary>The beacon's name; for an ILS its last word is the runway.</summary>
        public string VorName { get; set; } = string.Empty;

        public VorType VorType { get; set; } = VorType.HIGH;

        /// <summary>In MHz.</summary>
        public double Frequency { get; set; }

        public double Range { get; set; }

        public double MagVar { get; set; }

        public string RegionID { get; set; } = string.Empty;

        public string AirportID { get; set; } = string.Empty;

        public bool DmeOnly { get; set; }

        public bool DmePresent { get; set; }

        public bool GlideslopePresent { get; set; }

        public bool OnAirport { get; set; }

        /// <summary>The localizer's heading and beam width in degrees, and whether it has a back course.</summary>
        public double Heading { get; set; }

        public double Width { get; set; } = 5;

        public bool Backcourse { get; set; }

        /// <summary>The runway an ILS serves, as number and first letter of its designator ("09L").</summary>
        public string RunwayID { get; set; } = string.Empty;

        /// <summary>An ILS that is not under a runway.</summary>
        public bool IlsIsOrphan
        {
            get { return Parent == null || Parent.Type != SceneryObjectType.Runway; }
        }

        public DME Dme
        {
            get { return Items.OfType<DME>().FirstOrDefault(); }
            set { ReplaceChild(Dme, value); }
        }

        public GlideSlope Glideslope
        {
            get { return Items.OfType<GlideSlope>().FirstOrDefault(); }
            set { ReplaceChild(Glideslope, value); }
        }

        public override string Key
        {
            get { return Ident + "|" + RegionID + "|" + AirportID; }
        }

        private void ReplaceChild(SceneryBase old, SceneryBase child)
        {
            if (old != null) Items.Remove(old);
            if (child == null) return;
            child.Parent?.RemoveItem(child);
            child.Parent = this;
            Items.Add(child);
        }
    }

    /// <summary>The DME of an ILS: an item of the ILS (its Parent).</summary>
    [Serializable]
    public partial class DME : SceneryObject
    {
        public DME()
        {
            Type = SceneryObjectType.Dme;
        }

        public double Range { get; set; }

        public string Latitude
        {
            get { return Position.Latitude.Value; }
        }

        public string Longitude
        {
            get { return Position.Longitude.Value; }
        }
    }

    /// <summary>The glide slope of an ILS: an item of the ILS (its Parent); Pitch is its angle.</summary>
    [Serializable]
    public partial class GlideSlope : SceneryObject
    {
        public GlideSlope()
        {
            Type = SceneryObjectType.Glideslope;
            Pitch = 3;
        }

        public double Range { get; set; }

        public string Latitude
        {
            get { return Position.Latitude.Value; }
        }

        public string Longitude
        {
            get { return Position.Longitude.Value; }
        }
    }

    [Serializable]
    public partial class Ndb : SceneryObject
    {
        public Ndb()
        {
            Type = SceneryObjectType.Ndb;
        }

        public string Ident { get; set; } = string.Empty;

        public string NdbName { get; set; } = string.Empty;

        public NdbType NdbType { get; set; } = NdbType.H;

        /// <summary>In kHz.</summary>
        public double Frequency { get; set; }

        public double Range { get; set; }

        public double MagVar { get; set; }

        public string Region { get; set; } = string.Empty;

        /// <summary>The ICAO of the airport the beacon belongs to.</summary>
        public string Airport { get; set; } = string.Empty;

        public bool OnAirport { get; set; }

        public override string Key
        {
            get { return Ident + "|" + Region + "|" + Airport; }
        }
    }

    [Serializable]
    public partial class Tacan : SceneryObject
    {
        public Tacan()
        {
            Type = SceneryObjectType.Tacan;
        }

        public string TacanIdent { get; set; } = string.Empty;

        public string TacanName { get; set; } = string.Empty;

        /// <summary>The channel, e.g. "109X".</summary>
        public string Channel { get; set; } = string.Empty;

        public double Range { get; set; }

        public double MagVar { get; set; }

        public string Region { get; set; } = string.Empty;

        public bool DMEOnly { get; set; }

        public bool OnAirport { get; set; }

        public override string Key
        {
            get { return TacanIdent + "|" + Region; }
        }
    }

    [Serializable]
    public partial class Marker : SceneryObject
    {
        public Marker()
        {
            Type = SceneryObjectType.Marker;
        }

        public string Ident { get; set; } = string.Empty;

        public MarkerType MarkerType { get; set; } = MarkerType.OUTER;

        public string Region { get; set; } = string.Empty;

        public override string Key
        {
            get { return Ident + "|" + MarkerType + "|" + Position.Latitude.Bgl + "|" + Position.Longitude.Bgl; }
        }
    }

    [Serializable]
    public partial class Waypoint : SceneryObject
    {
        public Waypoint()
        {
            Type = SceneryObjectType.Waypoint;
        }

        public string WaypointIdent { get; set; } = string.Empty;

        public WaypointType WaypointType { get; set; } = WaypointType.NAMED;

        public string Region { get; set; } = string.Empty;

        public double MagVar { get; set; }

        /// <summary>A terminal waypoint of the airport rather than an enroute one.</summary>
        public bool OnAirport { get; set; }

        public override string Key
        {
            get { return WaypointIdent + "|" + Region; }
        }
    }
}
