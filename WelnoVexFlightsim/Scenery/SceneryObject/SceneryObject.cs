using System;

namespace WelnoVex.Flightsim.Scenery.SceneryObject
{
    /// <summary>
    /// An object placed in the scenery, as opposed to the file that holds it; the kinds of
    /// objects derive from it.
    /// </summary>
    [Serializable]
    public class SceneryObject : SceneryBase
    {
    }
}
