/*
 * Footprints are held in one dictionary in memory, loaded with BinaryFormatter on first access,
 * and Get and Set touch only that dictionary until Commit overwrites the whole file with it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.Flightsim.Helpers
{
    /// <summary>
    /// The models' footprints by GUID, kept in modelFootprints.dat in the version folder: read on
    /// first use, written by Commit.
    /// </summary>
    public static class ModelFootprintDatabaseManager
    {
        private static Dictionary<Guid, FSModelFootprint> footprints;

        private static string FileName
        {
            get { return Path.Combine(FSEnvironment.VersionFolder, "modelFootprints.dat"); }
        }

        private static Dictionary<Guid, FSModelFootprint> Footprints
        {
            get
            {
                // The field caches the first load, so a later change to
                // FSEnvironment.VersionFolder does not reload, although Commit writes to the new
                // folder's file.
                if (footprints != null) return footprints;
                // Set before reading, so a missing file leaves an empty database, and if
                // deserialising throws, later calls find this empty dictionary.
                footprints = new Dictionary<Guid, FSModelFootprint>();
                if (File.Exists(FileName))
                    using (var stream = File.OpenRead(FileName))
                        footprints = (Dictionary<Guid, FSModelFootprint>)new BinaryFormatter().Deserialize(stream);
                return footprints;
            }
        }

        /// <summary>The footprint of the model, or null when it has none.</summary>
        public static FSModelFootprint Get(Guid guid)
        {
            FSModelFootprint footprint;
            return Footprints.TryGetValue(guid, out footprint) ? footprint : null;
        }

        public static void Set(FSModelFootprint footprint)
        {
            // Replaces any earlier footprint with the same Guid.
            Footprints[footprint.Guid] = footprint;
        }

        public static void Commit()
        {
            // Creates the folder first so File.Create works when it does not exist yet.
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(FileName)));
            using (var stream = File.Create(FileName))
                new BinaryFormatter().Serialize(stream, Footprints);
        }
    }
}
