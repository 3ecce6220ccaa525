using System;
using PropertyBagLib;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.Flightsim.Types
{
    /// <summary>
    /// A named view of an object for lists and grids: a property bag whose values the lister
    /// fills (SceneryBase.GenerateView fills it from the object's properties), with the object
    /// it shows.
    /// </summary>
    public class FSPropertiesView : PropertyTable
    {
        public SceneryBase SceneryObject { get; set; }

        public void AddProperty(PropertySpec spec)
        {
            Properties.Add(spec);
        }
    }
}
