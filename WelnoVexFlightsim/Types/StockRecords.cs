using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.Flightsim.Types
{
    // The records of the editor's data lists. A list file holds one record a line, its fields
    // separated by '|', numbers in invariant form.

    internal static class RecordText
    {
        public static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        public static string[] Fields(string line, int count)
        {
            var fields = (line ?? string.Empty).Split('|').Select(f => f.Trim()).ToList();
            while (fields.Count < count) fields.Add(string.Empty);
            return fields.ToArray();
        }

        public static double Number(string text)
        {
            double value;
            return double.TryParse(text, NumberStyles.Float, Inv, out value) ? value : 0;
        }
    }

    /// <summary>
    /// A library object's entry: GUID|Name|Library|Category|LibraryObjectType|X|Y|XMin|YMin|XMax|YMax|Facing,
    /// X and Y its size and the min/max its bounds.
    /// </summary>
    [Serializable]
    public class FSLibraryObjectRecord
    {
        public FSLibraryObjectRecord() { }

        public FSLibraryObjectRecord(string line)
        {
            var f = RecordText.Fields(line, 12);
            Guid guid;
            Guid.TryParse(f[0], out guid);
            GUID = guid;
            Name = f[1];
            Library = f[2];
            Category = f[3];
            LibraryObjectType type;
            LibraryObjectType = Enum.TryParse(f[4], out type) ? type : LibraryObjectType.Default;
            X = RecordText.Number(f[5]);
            Y = RecordText.Number(f[6]);
            XMin = RecordText.Number(f[7]);
            YMin = RecordText.Number(f[8]);
            XMax = RecordText.Number(f[9]);
            YMax = RecordText.Number(f[10]);
            Facing = RecordText.Number(f[11]);
        }

        public Guid GUID { get; set; }

        public string Name { get; set; } = string.Empty;

        public string Library { get; set; } = string.Empty;

        public string Category { get; set; } = string.Empty;

        public LibraryObjectType LibraryObjectType { get; set; }

        public double X { get; set; }

        public double Y { get; set; }

        public double XMin { get; set; }

        public double YMin { get; set; }

        public double XMax { get; set; }

        public double YMax { get; set; }

        public double Facing { get; set; }

        /// <summary>Where the library file is (from the stock folder index); not written to the line.</summary>
        public string FullPath { get; set; } = string.Empty;

        /// <summary>The record as one line, as the constructor reads it.</summary>
        public string Serialize()
        {
            return string.Join("|", GUID.ToString(), Name, Library, Category, LibraryObjectType.ToString(),
                string.Join("|", new[] { X, Y, XMin, YMin, XMax, YMax, Facing }.Select(v => v.ToString("R", RecordText.Inv))));
        }

        public string SerializeString()
        {
            return Serialize();
        }
    }

    /// <summary>A stock VOR, NDB or TACAN, by Key.</summary>
    [Serializable]
    public class FSNavRecord
    {
        public string Ident { get; set; } = string.Empty;

        public string Name { get; set; } = string.Empty;

        public string RegionID { get; set; } = string.Empty;

        public FSPoint Position { get; set; } = new FSPoint();

        public string Key { get; set; } = string.Empty;
    }

    /// <summary>A stock waypoint, by Key, with the waypoint itself.</summary>
    [Serializable]
    public class FSWaypointRecord
    {
        public string Ident { get; set; } = string.Empty;

        public string RegionID { get; set; } = string.Empty;

        public FSPoint Position { get; set; } = new FSPoint();

        public double MagVar { get; set; }

        public Waypoint WayPoint { get; set; }

        public string Key { get; set; } = string.Empty;
    }

    /// <summary>A stock airport: ICAO|Name|the BGL file that holds it.</summary>
    [Serializable]
    public class FSNameRecord
    {
        public FSNameRecord(string line)
        {
            var f = RecordText.Fields(line, 3);
            Icao = f[0].ToUpperInvariant();
            Name = f[1];
            FileData = f[2].Length > 0 ? new FileInfo(f[2]) : null;
        }

        public string Icao { get; set; }

        public string Ident
        {
            get { return Icao; }
        }

        public string Name { get; set; }

        public FileInfo FileData { get; set; }
    }

    /// <summary>A stock airport frequency: ICAO|Type|Frequency (MHz)|Name.</summary>
    [Serializable]
    public class FSComRecord
    {
        public FSComRecord(string line)
        {
            var f = RecordText.Fields(line, 4);
            Icao = f[0].ToUpperInvariant();
            ComType = f[1];
            Frequency = RecordText.Number(f[2]);
            Name = f[3];
        }

        public string Icao { get; set; }

        public string ComType { get; set; }

        public double Frequency { get; set; }

        public string Name { get; set; }
    }

    /// <summary>A navaid or waypoint an approach can use as a fix.</summary>
    public struct FSFix
    {
        public FixType Type { get; set; }

        public string Ident { get; set; }

        public string Name { get; set; }

        public string Region { get; set; }

        public bool DmePresent { get; set; }
    }

    /// <summary>A fix an approach names: its ident and region (equal when both are).</summary>
    public struct FSFixIdent
    {
        public string Ident { get; set; }

        public string Region { get; set; }
    }

    /// <summary>Where the user's aircraft is, when the simulator is connected.</summary>
    public class FSAircraftInfo
    {
        public FSPoint Position { get; set; } = new FSPoint();

        public double Altitude { get; set; }

        public double Heading { get; set; }
    }

    /// <summary>The folder of each stock library file: lines "library|folder", ';' starts a comment.</summary>
    public class FSStockFileFolderIndex
    {
        private readonly Dictionary<string, string> folders = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public void Load(string fileName)
        {
            folders.Clear();
            if (!File.Exists(fileName)) return;
            foreach (var line in File.ReadAllLines(fileName))
            {
                if (line.Trim().Length == 0 || line.TrimStart().StartsWith(";")) continue;
                var f = RecordText.Fields(line, 2);
                folders[f[0]] = f[1];
            }
        }

        /// <summary>The library file's full path, or "" when the library is not in the index.</summary>
        public string GetPath(string library)
        {
            string folder;
            return library != null && folders.TryGetValue(library, out folder) ? Path.Combine(folder, library) : string.Empty;
        }
    }

    /// <summary>A polygon of a model's footprint, in metres about the model (X east, Y north).</summary>
    [Serializable]
    public class PolyD
    {
        public List<PointD> Points { get; } = new List<PointD>();

        /// <summary>The points scaled, as the map draws them (Y down).</summary>
        public PointF[] PointFList(float scale)
        {
            return Points.Select(p => new PointF((float)(p.X * scale), (float)(-p.Y * scale))).ToArray();
        }
    }

    /// <summary>The outline of a model seen from above: its polygons, the first the largest.</summary>
    [Serializable]
    public class FSModelFootprint
    {
        public Guid Guid { get; set; }

        public PolyD[] PolyList { get; set; } = new PolyD[0];
    }
}
