using System.Collections.Generic;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>The airports of the open project.</summary>
    public class AirportList : List<Airport>
    {
    }
}
