/*
 * Keeps the hidden objects in one list that Add, Delete and Contains search by the element type's
 * equality.
 */
using System;
using System.Collections.Generic;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.Flightsim.Types
{
    /// <summary>The objects the user hid from the map; saved with the project.</summary>
    [Serializable]
    public class CustomHideList
    {
        private readonly List<SceneryBase> items = new List<SceneryBase>();

        public void Add(SceneryBase item)
        {
            // Skipping an object already held keeps each object once, so a single Delete unhides
            // it.
            if (!items.Contains(item)) items.Add(item);
        }

        public void Delete(SceneryBase item)
        {
            items.Remove(item);
        }

        public bool Contains(SceneryBase item)
        {
            return items.Contains(item);
        }
    }
}
