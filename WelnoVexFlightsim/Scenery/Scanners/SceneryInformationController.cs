using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;
using WelnoVex.General.Messaging;
using WelnoVex.General.Progress;

namespace WelnoVex.Flightsim.Scenery.Scanners
{
    /// <summary>What a scan looks for: the airport's files, and also the scenery-object files around it.</summary>
    public enum SceneryScanType { AirportWithIdent, AirportWitSceneryObjIdent, SceneryObjWIthIdent }

    public class SceneryScanArgs
    {
        public FSVersion Version { get; set; }

        public SceneryScanType ScanType { get; set; }

        /// <summary>The airport's ICAO.</summary>
        public string ScanIdent { get; set; } = string.Empty;

        public bool IncludePreLoadFiles { get; set; }

        public bool IncludeInActiveSceneryAreas { get; set; }

        public bool IncludeStockFolders { get; set; }
    }

    /// <summary>
    /// Scans the scenery areas that scenery.cfg (in the folder FSEnvironment.SceneryConfigPath) lists for the
    /// BGL files (and the ones disabled as .adedis) that hold an airport, or scenery objects near
    /// the open airport, and lists them by priority: the highest layer first. An area's Local
    /// folder is taken relative to the folder of scenery.cfg; an area under "Scenery\" is stock, and
    /// Scenery\World is the pre-load area. Progress goes to ProgressController, one step an area.
    /// </summary>
    public class SceneryInformationController
    {
        private readonly List<FSSceneryInformationRecord> matchingFiles = new List<FSSceneryInformationRecord>();

        /// <summary>Raised with "FolderNotFound,folder" for an area whose scenery folder is missing.</summary>
        public event Action<string> FolderNotFound;

        public SceneryScanArgs Filter { get; private set; } = new SceneryScanArgs();

        public List<FSSceneryInformationRecord> MatchingFiles()
        {
            return matchingFiles;
        }

        public MessageService Scan(SceneryScanArgs args)
        {
            if (args == null) throw new ArgumentNullException(nameof(args));
            if (string.IsNullOrEmpty(args.ScanIdent)) throw new ArgumentOutOfRangeException(nameof(args), "No airport ident to scan for");
            var config = Path.Combine(FSEnvironment.SceneryConfigPath, "scenery.cfg");
            if (!File.Exists(config)) throw new FileNotFoundException("The scenery config file was not found", config);
            Filter = args;
            matchingFiles.Clear();
            var messages = new MessageService();
            var root = Path.GetDirectoryName(Path.GetFullPath(config));
            var near = args.ScanType != SceneryScanType.AirportWithIdent ? FSEnvironment.CurrentAirport : null;
            var areas = ReadAreas(config).ToList();
            ProgressController.Report(ProgressStatus.Start, areas.Count);
            for (int i = 0; i < areas.Count; i++)
            {
                var area = areas[i];
                ProgressController.Report(ProgressStatus.Update, i + 1);
                var local = area.Local.Replace('\\', Path.DirectorySeparatorChar);
                var isPreLoad = area.Local.TrimEnd('\\').Equals("Scenery\\World", StringComparison.OrdinalIgnoreCase);
                var isStock = area.Local.StartsWith("Scenery\\", StringComparison.OrdinalIgnoreCase);
                if ((isPreLoad ? !args.IncludePreLoadFiles : isStock && !args.IncludeStockFolders) || (!area.Active && !args.IncludeInActiveSceneryAreas)) continue;
                var folder = Path.Combine(Path.IsPathRooted(local) ? local : Path.Combine(root, local), "scenery");
                if (!Directory.Exists(folder))
                {
                    FolderNotFound?.Invoke("FolderNotFound," + folder);
                    continue;
                }
                foreach (var file in Directory.GetFiles(folder).Where(f => f.EndsWith(".bgl", StringComparison.OrdinalIgnoreCase) || f.EndsWith(".adedis", StringComparison.OrdinalIgnoreCase)).OrderBy(f => f))
                {
                    try
                    {
                        var bgl = new BglScan(File.ReadAllBytes(file));
                        var holdsAirport = bgl.AirportIdents().Contains(args.ScanIdent.ToUpperInvariant());
                        if (!holdsAirport && !(near != null && bgl.SceneryObjectsNear(near.Position, 5000))) continue;
                        matchingFiles.Add(new FSSceneryInformationRecord
                        {
                            FullPath = file, Layer = area.Layer, LayerIsActive = area.Active, IsStock = isStock,
                            ContainsAirport = holdsAirport, IncludeInLoadAll = !isStock
                        });
                    }
                    catch (Exception ex) when (ex is IOException || ex is ArgumentException || ex is UnauthorizedAccessException)
                    {
                        messages.ProcessMessage(Message.NewMessage(new MessageArgs(MessageType.Warn, file + ": " + ex.Message)));
                    }
                }
            }
            ProgressController.Report(ProgressStatus.End, areas.Count);
            matchingFiles.Sort((a, b) => b.Layer != a.Layer ? b.Layer.CompareTo(a.Layer) : string.CompareOrdinal(a.FullPath, b.FullPath));
            return messages;
        }

        private class Area
        {
            public string Local = string.Empty;
            public int Layer;
            public bool Active = true;
        }

        /// <summary>The [Area.nnn] sections of scenery.cfg with their Local, Layer and Active keys.</summary>
        private static IEnumerable<Area> ReadAreas(string config)
        {
            Area area = null;
            foreach (var raw in File.ReadAllLines(config))
            {
                var line = raw.Trim();
                if (line.StartsWith("["))
                {
                    if (area != null && area.Local.Length > 0) yield return area;
                    area = line.StartsWith("[Area.", StringComparison.OrdinalIgnoreCase) ? new Area() : null;
                    continue;
                }
                var eq = line.IndexOf('=');
                if (area == null || eq < 0) continue;
                var key = line.Substring(0, eq).Trim();
                var value = line.Substring(eq + 1).Trim();
                if (key.Equals("Local", StringComparison.OrdinalIgnoreCase)) area.Local = value;
                else if (key.Equals("Layer", StringComparison.OrdinalIgnoreCase)) int.TryParse(value, out area.Layer);
                else if (key.Equals("Active", StringComparison.OrdinalIgnoreCase)) area.Active = value.Equals("TRUE", StringComparison.OrdinalIgnoreCase);
            }
            if (area != null && area.Local.Length > 0) yield return area;
        }
    }

    /// <summary>
    /// The sections of a BGL file (the published layout): a 0x38-byte header whose DWORD at 0x14
    /// counts the sections, 20-byte section pointers (type, subsection-size flag, count, offset),
    /// 16-byte subsection headers (id, record count, data offset, data size).
    /// </summary>
    internal class BglScan
    {
        private const int AirportSection = 0x03, SceneryObjectSection = 0x25;
        private readonly byte[] bytes;

        public BglScan(byte[] bytes)
        {
            if (bytes.Length < 0x38) throw new ArgumentException("not a BGL file");
            this.bytes = bytes;
        }

        /// <summary>The data blocks (offset, size) of the sections of the type.</summary>
        private IEnumerable<KeyValuePair<int, int>> Blocks(int type)
        {
            int sections = BitConverter.ToInt32(bytes, 0x14);
            for (int s = 0; s < sections && 0x38 + s * 20 + 20 <= bytes.Length; s++)
            {
                int at = 0x38 + s * 20;
                if (BitConverter.ToInt32(bytes, at) != type) continue;
                int size = ((BitConverter.ToInt32(bytes, at + 4) & 0x10000) | 0x40000) >> 14;
                int count = BitConverter.ToInt32(bytes, at + 8), first = BitConverter.ToInt32(bytes, at + 12);
                for (int i = 0; i < count && first + i * size + size <= bytes.Length; i++)
                {
                    int sub = first + i * size;
                    yield return new KeyValuePair<int, int>(BitConverter.ToInt32(bytes, sub + size - 8), BitConverter.ToInt32(bytes, sub + size - 4));
                }
            }
        }

        /// <summary>The ICAO idents of the airport records, as Airport.Decompile reads them.</summary>
        public List<string> AirportIdents()
        {
            var idents = new List<string>();
            foreach (var block in Blocks(AirportSection))
                for (int at = block.Key; at + 0x2C <= Math.Min(bytes.Length, block.Key + block.Value);)
                {
                    int size = BitConverter.ToInt32(bytes, at + 2);
                    if (size < 0x2C || at + size > bytes.Length) break;
                    var airport = new Airport();
                    airport.Decompile(bytes.Get(at, size));
                    idents.Add(airport.ICAO);
                    at += size;
                }
            return idents;
        }

        /// <summary>Whether a scenery-object record (WORD id, WORD size, longitude, latitude) lies within metres of point.</summary>
        public bool SceneryObjectsNear(FSPoint point, double metres)
        {
            foreach (var block in Blocks(SceneryObjectSection))
                for (int at = block.Key; at + 12 <= Math.Min(bytes.Length, block.Key + block.Value);)
                {
                    var place = new FSPoint();
                    place.Longitude.Bgl = BitConverter.ToInt32(bytes, at + 4);
                    place.Latitude.Bgl = BitConverter.ToInt32(bytes, at + 8);
                    if (FSMath.Distance(place, point) <= metres) return true;
                    int size = BitConverter.ToInt16(bytes, at + 2);
                    if (size <= 0) break;
                    at += size;
                }
            return false;
        }
    }
}
