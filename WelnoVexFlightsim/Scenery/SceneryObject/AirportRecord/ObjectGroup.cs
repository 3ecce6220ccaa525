using System;

namespace WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord
{
    /// <summary>Objects grouped to be moved and undone together: its items.</summary>
    [Serializable]
    public class ObjectGroup : SceneryObject
    {
    }
}
