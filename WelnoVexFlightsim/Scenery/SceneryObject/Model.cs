using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.Flightsim.Scenery.SceneryObject
{
    /// <summary>
    /// A model (an .mdl file, a RIFF file: "MDLX" for FSX, older forms for FS9) added to the
    /// project. Its GUID comes from the MDLG chunk, its size (X wide, Y long, metres) and its
    /// footprint from the vertices of its VERT chunks.
    /// </summary>
    [Serializable]
    public class Model : SceneryObject
    {
        private readonly byte[] data;

        public Model(string name, byte[] modelData, int offset, SceneryBase parent)
        {
            Type = SceneryObjectType.Model;
            Name = name;
            Parent = parent;
            data = modelData.Skip(offset).ToArray();
            var form = data.Length >= 12 ? Encoding.ASCII.GetString(data, 8, 4) : string.Empty;
            ModelVersion = form == "MDLX" ? "FSX" : "FS9";
            var guid = Chunks().FirstOrDefault(c => c.Key == "MDLG");
            Guid = guid.Key != null && guid.Value.Length >= 16 ? new Guid(guid.Value.Take(16).ToArray()) : Guid.NewGuid();
            var points = Vertices().ToList();
            if (points.Count > 0)
            {
                X = (float)(points.Max(p => p.X) - points.Min(p => p.X));
                Y = (float)(points.Max(p => p.Y) - points.Min(p => p.Y));
            }
        }

        public Guid Guid { get; set; }

        /// <summary>"FSX" or "FS9".</summary>
        public string ModelVersion { get; }

        public float X { get; set; }

        public float Y { get; set; }

        public bool ModelFileFound
        {
            get { return File.Exists(SourceFile); }
        }

        /// <summary>The RIFF chunks, nested LIST/RIFF forms opened, as (id, body).</summary>
        private IEnumerable<KeyValuePair<string, byte[]>> Chunks()
        {
            var open = new Stack<KeyValuePair<int, int>>();
            open.Push(new KeyValuePair<int, int>(12, data.Length));
            while (open.Count > 0)
            {
                var range = open.Pop();
                for (int at = range.Key; at + 8 <= range.Value;)
                {
                    var id = Encoding.ASCII.GetString(data, at, 4);
                    var size = BitConverter.ToInt32(data, at + 4);
                    if (size < 0 || at + 8 + size > data.Length) break;
                    if (id == "RIFF" || id == "LIST") open.Push(new KeyValuePair<int, int>(at + 12, at + 8 + size));
                    else yield return new KeyValuePair<string, byte[]>(id, data.Skip(at + 8).Take(size).ToArray());
                    at += 8 + size + (size & 1);
                }
            }
        }

        /// <summary>The vertices seen from above: X east, Y north (32-byte vertices: position, normal, uv).</summary>
        private IEnumerable<PointD> Vertices()
        {
            foreach (var chunk in Chunks().Where(c => c.Key == "VERT"))
                for (int at = 0; at + 32 <= chunk.Value.Length; at += 32)
                    yield return new PointD { X = BitConverter.ToSingle(chunk.Value, at), Y = BitConverter.ToSingle(chunk.Value, at + 8) };
        }

        /// <summary>Stores the model's footprint (the outline of its vertices) and, when commit, saves the store.</summary>
        public void GetTriangles(bool commit)
        {
            var hull = new PolyD();
            var points = Vertices().Distinct().OrderBy(p => p.X).ThenBy(p => p.Y).ToList();
            if (points.Count > 2)
            {
                foreach (var pass in new[] { points, Enumerable.Reverse(points).ToList() })
                {
                    int start = hull.Points.Count;
                    foreach (var p in pass)
                    {
                        while (hull.Points.Count >= start + 2 && Cross(hull.Points[hull.Points.Count - 2], hull.Points[hull.Points.Count - 1], p) <= 0)
                            hull.Points.RemoveAt(hull.Points.Count - 1);
                        hull.Points.Add(p);
                    }
                    hull.Points.RemoveAt(hull.Points.Count - 1);
                }
            }
            ModelFootprintDatabaseManager.Set(new FSModelFootprint { Guid = Guid, PolyList = hull.Points.Count > 2 ? new[] { hull } : new PolyD[0] });
            if (commit) ModelFootprintDatabaseManager.Commit();
        }

        private static double Cross(PointD o, PointD a, PointD b)
        {
            return (a.X - o.X) * (b.Y - o.Y) - (a.Y - o.Y) * (b.X - o.X);
        }

        /// <summary>The model's library-object line (FSLibraryObjectRecord's form), its library the file.</summary>
        public string Serialize(FileInfo file)
        {
            return new FSLibraryObjectRecord
            {
                GUID = Guid, Name = Name, Library = file != null ? file.Name : "User Model", Category = "User Model",
                LibraryObjectType = LibraryObjectType.UserModel, X = X, Y = Y, XMin = -X / 2, YMin = -Y / 2, XMax = X / 2, YMax = Y / 2
            }.Serialize();
        }
    }
}
