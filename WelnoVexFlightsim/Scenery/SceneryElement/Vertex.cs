using System;
using WelnoVex.Flightsim.Enumerations;

namespace WelnoVex.Flightsim.Scenery.SceneryElement
{
    /// <summary>A corner of an apron, fence, edge-light line or ground poly; Index is its place in its owner's Items.</summary>
    [Serializable]
    public class Vertex : SceneryObject.SceneryObject
    {
        public int Index { get; set; }
    }

    /// <summary>A VASI beside a runway end: BiasX across and BiasZ along the runway from that end, in metres; Pitch in degrees.</summary>
    [Serializable]
    public class Vasi
    {
        public bool Active { get; set; }
        public VasiType VasiType { get; set; } = VasiType.PAPI_4;
        public double BiasX { get; set; } = 15;
        public double BiasZ { get; set; } = 300;
        public double Pitch { get; set; } = 3;
        public double Spacing { get; set; } = 9;
    }
}
