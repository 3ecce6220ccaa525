using System;
using System.Collections.Generic;
using System.Linq;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.Flightsim.Scenery.SceneryObject
{
    /// <summary>
    /// The base of every object that a scenery file holds; the plug-in contract passes objects
    /// as this type. Objects form a tree: a file holds airports and other objects, an airport
    /// holds its runways, taxiways and the rest; Parent points one level up. The project file
    /// saves the whole tree, so every kind of object is serializable; Tag holds the editor's
    /// shape for the object and is not saved.
    /// </summary>
    [Serializable]
    public class SceneryBase
    {
        public SceneryObjectType Type { get; set; }

        public string Name { get; set; } = string.Empty;

        public List<SceneryBase> Items { get; } = new List<SceneryBase>();

        public SceneryBase Parent { get; set; }

        public FSPoint Position { get; set; } = new FSPoint();

        public double Altitude { get; set; }

        public LockStatus LockStatus { get; set; }

        /// <summary>The object stays in the project but is left out when it is compiled.</summary>
        public bool SkipCompile { get; set; }

        [field: NonSerialized]
        public object Tag { get; set; }

        public void RemoveItem(SceneryBase item)
        {
            Items.Remove(item);
        }

        /// <summary>
        /// Moves Position to the mean of the items' positions (left as it is when there are no
        /// items) and returns it.
        /// </summary>
        public FSPoint Centroid()
        {
            if (Items.Count > 0)
            {
                Position = new FSPoint(Items.Average(item => item.Position.Latitude.Decimal),
                                       Items.Average(item => item.Position.Longitude.Decimal));
            }
            return Position;
        }
    }
}
