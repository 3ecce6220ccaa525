using System;
using System.Collections.Generic;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.Flightsim.Helpers
{
    /// <summary>Drawing settings shared by the editor and the model.</summary>
    public static class FSGlobal
    {
        /// <summary>Library objects are drawn with their detailed footprint, not a plain box.</summary>
        public static bool DrawDetailedFootprints { get; set; }

        /// <summary>How many steps an apron's curved edges are drawn with; 36 at the least.</summary>
        public static int MakeApronSteps { get; set; } = 36;

        /// <summary>The open project: the same file as FSEnvironment.SceneryFile.</summary>
        public static SceneryFile SceneryFile
        {
            get { return FSEnvironment.SceneryFile; }
            set { FSEnvironment.SceneryFile = value; }
        }

        // The stock lists that the data files fill at start (appended with their records).

        /// <summary>The simulator's airports by ICAO.</summary>
        public static Dictionary<string, FSNameRecord> StockAirportList { get; } = new Dictionary<string, FSNameRecord>();

        /// <summary>The simulator's library objects by GUID.</summary>
        public static Dictionary<Guid, FSLibraryObjectRecord> StockObjectList { get; } = new Dictionary<Guid, FSLibraryObjectRecord>();

        /// <summary>The simulator's VORs, NDBs and TACANs by Key.</summary>
        public static Dictionary<string, FSNavRecord> StockNavaidList { get; } = new Dictionary<string, FSNavRecord>();

        public static Dictionary<string, FSWaypointRecord> StockWaypointList { get; } = new Dictionary<string, FSWaypointRecord>();

        public static List<FSComRecord> StockComList { get; } = new List<FSComRecord>();

        /// <summary>The navaid, marker and waypoint records of the fix list, as their BGL bytes.</summary>
        public static List<byte[]> StockFixList { get; } = new List<byte[]>();
    }
}
