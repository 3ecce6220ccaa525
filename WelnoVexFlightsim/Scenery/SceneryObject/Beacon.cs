using System;
using WelnoVex.Flightsim.Enumerations;

namespace WelnoVex.Flightsim.Scenery.SceneryObject
{
    /// <summary>An airport beacon: the item of its placed SceneryObject.</summary>
    [Serializable]
    public partial class Beacon : SceneryBase
    {
        public Beacon()
        {
            Type = SceneryObjectType.Beacon;
        }

        public BeaconType Beacon_Type { get; set; } = BeaconType.CIVILIAN;

        public BeaconBaseType BeaconBase_Type { get; set; } = BeaconBaseType.AIRPORT;
    }

    /// <summary>A terrain vector line (its items are the vertices): its kind and tag as the user names them.</summary>
    [Serializable]
    public class ShapeVector : SceneryObject
    {
        public ShapeVector()
        {
            base.Type = SceneryObjectType.Polyline;
        }

        public new string Type { get; set; } = "Not Set";

        public string TagName { get; set; } = "Not Set";
    }
}
