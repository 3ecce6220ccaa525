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

        /// <summary>The delete record (0x33): a WORD of flags at 0x06, bit 0 up in the order of the flags above.</summary>
        public override void Decompile(byte[] bytes)
        {
            int flags = BitConverter.ToUInt16(bytes, 6);
            Func<int, bool> bit = n => (flags & (1 << n)) != 0;
            DeleteApproaches = bit(0); DeleteApronLights = bit(1); DeleteAprons = bit(2); DeleteFrequencies = bit(3);
            DeleteHelipads = bit(4); DeleteRunways = bit(5); DeleteStarts = bit(6); DeleteTaxiways = bit(7);
            DeleteBlastFences = bit(8); DeleteBoundaryFences = bit(9); DeleteControlTowers = bit(10); DeleteJetways = bit(11);
        }
    }
}
