/*
 * A single static slot shared by the whole program: each SetLastUpdateData call overwrites the
 * item and stamps local time together.
 */
using System;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.AirportDesignEditor.AutoHistory
{
    /// <summary>Remembers the object last changed through a dialog, and when.</summary>
    public static class AutoHistoryServices
    {
        /// <summary>
        /// Null and DateTime.MinValue until the first call.
        /// </summary>
        public static SceneryBase LastUpdated { get; private set; }

        public static DateTime LastUpdateTime { get; private set; }

        public static void SetLastUpdateData(SceneryBase item)
        {
            LastUpdated = item;
            LastUpdateTime = DateTime.Now;
        }
    }
}
