using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.Flightsim.Types
{
    /// <summary>A magnetic variation as a BGL record holds it (degrees, 0 to 360, east below 180).</summary>
    public class FSMagVar
    {
        public float Bgl { get; set; }

        /// <summary>Degrees from -180 to 180.</summary>
        public double Degrees
        {
            get { return Bgl > 180 ? Bgl - 360 : Bgl; }
        }
    }

    /// <summary>An ICAO region as a BGL record packs it (two base-38 characters).</summary>
    public class FSRegion
    {
        public int Bgl { get; set; }

        public string ID
        {
            get { return BglRecord.Ident((uint)Bgl); }
        }
    }
}
