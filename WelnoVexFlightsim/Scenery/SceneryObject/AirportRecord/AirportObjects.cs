using System;
using System.Drawing;
using WelnoVex.Flightsim.Enumerations;

namespace WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord
{
    /// <summary>A paved area: its Items are its Vertex corners in drawing order.</summary>
    [Serializable]
    public partial class Apron : SceneryObject
    {
        public Apron() { Type = SceneryObjectType.Apron; }

        public RunwaySurface Surface { get; set; } = RunwaySurface.Asphalt;
        public bool DrawSurface { get; set; } = true;
        public bool DrawDetail { get; set; } = true;
        public PathFlattenType Flatten { get; set; }
        public PathSurfaceQueryType SurfaceQuery { get; set; }

        /// <summary>The surface's drawing transparency; 0 until the editor sets it from the surface.</summary>
        public int Transparency { get; set; }
    }

    /// <summary>The airport's apron edge lights: Items are EdgeLights lines; Separation in metres.</summary>
    [Serializable]
    public partial class ApronEdgeLightCollection : SceneryObject
    {
        public ApronEdgeLightCollection() { Type = SceneryObjectType.ApronLightCollection; }

        public float Brightness { get; set; } = 1;
        public float Separation { get; set; } = 60.96f;
        public Color LightsColor { get; set; } = Color.Blue;

        /// <summary>Where the record starts in the BGL file it was read from.</summary>
        public int Offset { get; set; }
    }

    /// <summary>One line of apron edge lights: its Items are Vertex points.</summary>
    [Serializable]
    public partial class EdgeLights : SceneryObject
    {
        public EdgeLights() { Type = SceneryObjectType.ApronEdgeLights; }
    }

    /// <summary>A jetway serving the parking spot with ParkingNumber and GateName; Parking is that spot.</summary>
    [Serializable]
    public partial class Jetway : SceneryObject
    {
        public Jetway() { Type = SceneryObjectType.Jetway; }

        public Guid GUID { get; set; } = Guid.NewGuid();
        public ParkingName GateName { get; set; } = ParkingName.Gate;
        public int ParkingNumber { get; set; }
        public double Scale { get; set; } = 1;
        public TaxiwayParking Parking { get; set; }
    }

    /// <summary>A start position; RunwayID is the ident of its runway end.</summary>
    [Serializable]
    public partial class Start : SceneryObject
    {
        public Start() { Type = SceneryObjectType.Start; }

        public StartType StartType { get; set; }
        public RunwayNumber RunwayNumber { get; set; } = RunwayNumber.RWY36;
        public RunwayDesignator RunwayDesignator { get; set; }

        public string RunwayID
        {
            get { return Runway.Ident(RunwayNumber, RunwayDesignator); }
        }
    }

    /// <summary>A helipad; Length and Width in metres.</summary>
    [Serializable]
    public partial class Helipad : SceneryObject
    {
        public Helipad() { Type = SceneryObjectType.Helipad; }

        public HelipadType HelipadType { get; set; } = HelipadType.Normal;
        public RunwaySurface Surface { get; set; } = RunwaySurface.Concrete;
        public double Length { get; set; } = 20;
        public double Width { get; set; } = 20;
        public bool Closed { get; set; }
        public bool Transparent { get; set; }
    }

    [Serializable]
    public partial class Tower : SceneryObject
    {
        public Tower() { Type = SceneryObjectType.ControlTower; }
    }

    /// <summary>A windsock; colours are colour names, empty for the default ones. Heights in metres.</summary>
    [Serializable]
    public partial class Windsock : SceneryObject
    {
        public Windsock() { Type = SceneryObjectType.Windsock; }

        public string PoleColor { get; set; } = string.Empty;
        public string SockColor { get; set; } = string.Empty;
        public double PoleHeight { get; set; } = 10;
        public double SockLength { get; set; } = 3;
        public bool Lighted { get; set; }
    }

    /// <summary>A blast or boundary fence (Type says which): its Items are its Vertex points; Profile names the fence model.</summary>
    [Serializable]
    public partial class Fence : SceneryObject
    {
        public Fence() : this(SceneryObjectType.Fence) { }

        public Fence(SceneryObjectType type) { Type = type; }

        public Guid Profile { get; set; }
    }
}
