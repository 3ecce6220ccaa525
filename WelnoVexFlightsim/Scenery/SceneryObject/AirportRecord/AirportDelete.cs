using System;

namespace WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord
{
    /// <summary>
    /// An airport's delete record: which kinds of the simulator's own objects of that airport
    /// the scenery removes.
    /// </summary>
    [Serializable]
    public partial class AirportDelete : SceneryBase
    {
        public AirportDelete()
        {
            Type = Enumerations.SceneryObjectType.DeleteAirport;
        }

        public bool DeleteApproaches { get; set; }
        public bool DeleteApronLights { get; set; }
        public bool DeleteAprons { get; set; }
        public bool DeleteFrequencies { get; set; }
        public bool DeleteHelipads { get; set; }
        public bool DeleteRunways { get; set; }
        public bool DeleteStarts { get; set; }
        public bool DeleteTaxiways { get; set; }
        public bool DeleteBlastFences { get; set; }
        public bool DeleteBoundaryFences { get; set; }
        public bool DeleteControlTowers { get; set; }
        public bool DeleteJetways { get; set; }
    }
}
