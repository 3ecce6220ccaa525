using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.IssueHandling;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.Flightsim.Helpers
{
    /// <summary>The issue catalogue and byte helpers for BGL records.</summary>
    public static class FSUtil
    {
        /// <summary>The catalogue's checks by Id, read by LoadIssueCatalog.</summary>
        public static Dictionary<string, FSIssueRecord> IssueCatalog { get; } = new Dictionary<string, FSIssueRecord>();

        public static string IssueCatalogFile
        {
            get { return Path.Combine(FSEnvironment.VersionFolder, "issueCatalog.dat"); }
        }

        /// <summary>One check a line; blank lines and ';' comments are skipped, the first of an Id kept.</summary>
        public static void LoadIssueCatalog()
        {
            IssueCatalog.Clear();
            if (!File.Exists(IssueCatalogFile)) return;
            foreach (var line in File.ReadAllLines(IssueCatalogFile).Where(l => l.Trim().Length > 0 && !l.TrimStart().StartsWith(";")))
            {
                var record = new FSIssueRecord(line);
                if (!IssueCatalog.ContainsKey(record.Id)) IssueCatalog.Add(record.Id, record);
            }
        }

        /// <summary>Writes bytes over target from offset on and returns target.</summary>
        public static byte[] ReplaceBytes(byte[] bytes, byte[] target, int offset)
        {
            Array.Copy(bytes, 0, target, offset, bytes.Length);
            return target;
        }
    }

    /// <summary>Byte-array slices.</summary>
    public static class ByteArray
    {
        /// <summary>count bytes of source from offset.</summary>
        public static byte[] Get(this byte[] source, int offset, int count)
        {
            var part = new byte[count];
            Array.Copy(source, offset, part, 0, count);
            return part;
        }
    }

    /// <summary>Makes the model's object for a record read from a BGL file.</summary>
    public static class ObjectFactory
    {
        /// <summary>
        /// The object of the class named like type (a SceneryObject when there is none), named
        /// name, under parent, read from the record's bytes (which begin at offset in the file).
        /// </summary>
        public static SceneryBase New(SceneryObjectType type, string name, byte[] bytes, int offset, SceneryBase parent)
        {
            var kind = typeof(SceneryBase).Assembly.GetTypes()
                .FirstOrDefault(t => t.Name == type.ToString() && typeof(SceneryBase).IsAssignableFrom(t) && !t.IsAbstract && t.GetConstructor(Type.EmptyTypes) != null);
            var item = kind != null ? (SceneryBase)Activator.CreateInstance(kind) : new SceneryObject();
            item.Type = type;
            item.Name = name;
            item.Parent = parent;
            item.Decompile(bytes);
            return item;
        }
    }
}
