// Stand-in for the simulator SDK's BGL compiler (bglcomp.exe) and, under the name bglc.exe, for
// the FS2004 ASM compiler. It reads the XML (FSData: ModelData, SceneryObject, Airport with its
// records, Vor, Ndb, Marker, Waypoint, ExclusionRectangle) or the ASM (ADDCAT, SCALE_AGL,
// VERTEX_DEF, DRAW_TRI) it is given, writes every error with its line to <source>.log as a
// compiler log does (ERROR lines, WARNING lines, ending with "... failed"), and on success writes
// the .bgl in the published layout: a 0x38-byte header, section pointers, subsection headers,
// data; the airport (with its name, runway, delete, apron and taxiway sub-records), navaid and
// exclusion records in their sections.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Xml;

namespace BglComp
{
    /// <summary>
    /// Main reads the source and counts each fault through Error, and it writes the .bgl only when
    /// none was counted. Models and library-object placements are gathered here, and every other
    /// XML record goes to the shared Airports instance. WriteBgl then lays out ModelData,
    /// SceneryObject and the Airports sections, each as a single subsection under the cell of the
    /// first placed object or else the first airport record. The SDK compiler instead sorts records
    /// into subsections by the cell that holds each one.
    /// </summary>
    public static class Program
    {
        const uint SECTION_SCENERYOBJECT = 0x25, SECTION_MODELDATA = 0x2B;
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        class Placement { public double Lat, Lon, Alt, Heading, Scale = 1; public bool Agl; public Guid Model; }

        static readonly List<string> log = new List<string>();
        static readonly List<KeyValuePair<Guid, byte[]>> models = new List<KeyValuePair<Guid, byte[]>>();
        static readonly List<Placement> objects = new List<Placement>();
        static int errors;
        static readonly Airports air = new Airports(Error, Warning);

        public static int Main(string[] args)
        {
            if (args.Length < 1) { Console.WriteLine("usage: bglcomp <source.xml|source.asm> [output.bgl]"); return 1; }
            string source = args[0], output = args.Length > 1 ? args[1] : Path.ChangeExtension(args[0], ".bgl");
            log.Add("Parsing " + source);
            try
            {
                if (source.EndsWith(".asm", StringComparison.OrdinalIgnoreCase)) ReadAsm(source); else ReadXml(source);
            }
            catch (Exception ex) { Error(0, ex.Message); }
            if (errors == 0 && objects.Count == 0 && air.Records == 0) Error(0, "nothing to compile");
            if (errors == 0)
            {
                File.WriteAllBytes(output, WriteBgl());
                log.Add(string.Format("{0} models, {1} objects, {2} airport and navaid records written to {3}", models.Count, objects.Count, air.Records, output));
            }
            else
            {
                if (File.Exists(output)) File.Delete(output);
                log.Add("Compilation of " + source + " failed");
            }
            File.WriteAllLines(Path.ChangeExtension(source, ".log"), log.ToArray());
            foreach (string s in log) Console.WriteLine(s);
            return errors == 0 ? 0 : 1;
        }

        static void Error(int line, string message)
        {
            errors++;
            log.Add(string.Format("ERROR: line {0}: {1}", line, message));
        }

        static void Warning(int line, string message)
        {
            log.Add(string.Format("WARNING: line {0}: {1}", line, message));
        }

        static void ReadXml(string source)
        {
            var doc = new XmlDocument();
            try { using (var reader = new XmlTextReader(source)) doc.Load(reader); }
            catch (XmlException ex) { Error(ex.LineNumber, ex.Message); return; }
            if (doc.DocumentElement.Name != "FSData") { Error(1, "root element must be FSData"); return; }
            foreach (XmlNode n in doc.DocumentElement.ChildNodes)
            {
                var e = n as XmlElement;
                if (e == null) continue;
                switch (e.Name)
                {
                    case "ModelData":
                        string file = e.GetAttribute("sourceFile");
                        if (!File.Exists(file)) { Error(0, "ModelData: model file not found: " + file); break; }
                        byte[] mdl = File.ReadAllBytes(file);
                        Guid g = ModelGuid(mdl);
                        if (g == Guid.Empty) Error(0, "ModelData: no model GUID in " + file); else models.Add(new KeyValuePair<Guid, byte[]>(g, mdl));
                        break;
                    case "SceneryObject":
                        var p = new Placement();
                        var lib = e["LibraryObject"];
                        if (lib == null) break; // the other placed objects: Airports.Read
                        if (!Num(e, "lat", -90, 90, ref p.Lat) | !Num(e, "lon", -180, 180, ref p.Lon) | !Num(e, "alt", -1000, 100000, ref p.Alt)) break;
                        if (e.HasAttribute("heading")) Num(e, "heading", 0, 360, ref p.Heading);
                        p.Agl = e.GetAttribute("altitudeIsAgl").Equals("TRUE", StringComparison.OrdinalIgnoreCase);
                        Guid id;
                        if (lib == null || !Guid.TryParse(lib.GetAttribute("name"), out id)) { Error(0, "SceneryObject: LibraryObject name must be a GUID"); break; }
                        p.Model = id;
                        if (lib.HasAttribute("scale")) Num(lib, "scale", 0.01, 100, ref p.Scale);
                        objects.Add(p);
                        break;
                    default:
                        if (!Airports.Handles(e.Name)) Error(0, "unknown element " + e.Name);
                        break;
                }
            }
            air.Read(source);
        }

        static bool Num(XmlElement e, string name, double min, double max, ref double value)
        {
            if (double.TryParse(e.GetAttribute(name).TrimEnd('M'), NumberStyles.Float, Inv, out value) && value >= min && value <= max) return true;
            Error(0, string.Format("{0}: attribute {1}=\"{2}\" is missing or out of range", e.Name, name, e.GetAttribute(name)));
            return false;
        }

        // The model GUID is the MDLG chunk of the RIFF model file.
        static Guid ModelGuid(byte[] mdl)
        {
            for (int i = 12; i + 8 <= mdl.Length; i += 8 + BitConverter.ToInt32(mdl, i + 4))
                if (Encoding.ASCII.GetString(mdl, i, 4) == "MDLG" && i + 24 <= mdl.Length) { var b = new byte[16]; Array.Copy(mdl, i + 8, b, 0, 16); return new Guid(b); }
            return Guid.Empty;
        }

        // Each ADDCAT group becomes one model placed at its SCALE_AGL reference: the vertices in
        // metres and the triangles of its DRAW_TRI blocks, stored as a RIFF "MDLX" model.
        static void ReadAsm(string source)
        {
            string[] lines = File.ReadAllLines(source);
            double units = 1;
            Placement p = null;
            var verts = new List<float[]>();
            var tris = new List<int>();
            int baseVertex = 0, count = 0;
            Action close = () =>
            {
                if (p == null) return;
                if (tris.Count > 0) { models.Add(new KeyValuePair<Guid, byte[]>(p.Model, AsmModel(verts, tris, units))); objects.Add(p); }
                verts.Clear(); tris.Clear(); p = null;
            };
            for (int i = 0; i < lines.Length; i++)
            {
                string s = lines[i].Trim(), u = s.ToUpperInvariant();
                int c = s.IndexOf(';');
                if (u.StartsWith("; MODELING UNITS =")) double.TryParse(s.Substring(s.IndexOf('=') + 1), NumberStyles.Float, Inv, out units);
                if (c >= 0) s = s.Substring(0, c).Trim();
                string[] f = s.Split(',');
                if (u.StartsWith("ADDCAT")) { close(); p = new Placement { Model = Guid.NewGuid() }; }
                else if (u.StartsWith("SCALE_AGL"))
                {
                    if (p == null) { Error(i + 1, "SCALE_AGL outside an ADDCAT group"); continue; }
                    if (f.Length != 10) { Error(i + 1, "SCALE_AGL needs 10 fields"); continue; }
                    long lat = Hex(f[4], i) * 65536 + Hex(f[5], i), lon = Hex(f[6], i) * 65536 + Hex(f[7], i);
                    p.Lat = lat / 65536.0 * 90 / 10001750; p.Lon = lon / 65536.0 * 180 / 0x7FFFFFFF; p.Agl = true;
                }
                else if (u.StartsWith("VERTEX_DEF"))
                {
                    var v = new float[8];
                    if (f.Length != 8) { Error(i + 1, "VERTEX_DEF needs 8 fields"); continue; }
                    f[0] = f[0].Substring(10);
                    for (int k = 0; k < 8; k++)
                        if (!float.TryParse(f[k], NumberStyles.Float, Inv, out v[k])) Error(i + 1, "invalid number " + f[k].Trim());
                    verts.Add(v);
                }
                else if (u.StartsWith("DRAW_TRI_BEGIN"))
                {
                    if (f.Length != 2 || !int.TryParse(f[0].Substring(14), out baseVertex) || !int.TryParse(f[1], out count)) Error(i + 1, "invalid DRAW_TRI_BEGIN");
                }
                else if (u.StartsWith("DRAW_TRI_END")) { }
                else if (u.StartsWith("DRAW_TRI"))
                {
                    for (int k = 0; k < 3; k++)
                    {
                        int n;
                        if (f.Length != 3 || !int.TryParse(k == 0 ? f[0].Substring(8) : f[k], out n) || n < 0 || n >= count || baseVertex + n >= verts.Count)
                        { Error(i + 1, "DRAW_TRI vertex out of range"); break; }
                        tris.Add(baseVertex + n);
                    }
                }
            }
            close();
        }

        static long Hex(string field, int line)
        {
            string s = field.Trim().TrimEnd('h', 'H');
            long v;
            if (!long.TryParse(s, NumberStyles.HexNumber, Inv, out v)) { Error(line + 1, "invalid hex number " + field.Trim()); return 0; }
            return s.Length == 8 && v > int.MaxValue ? v - 0x100000000L : v;
        }

        static byte[] AsmModel(List<float[]> verts, List<int> tris, double units)
        {
            var vs = new MemoryStream(); var vw = new BinaryWriter(vs);
            foreach (var v in verts) { vw.Write((float)(v[0] / units)); vw.Write((float)(v[1] / units)); vw.Write((float)(v[2] / units)); vw.Write(v[6]); vw.Write(v[7]); vw.Write((short)0); }
            var ts = new MemoryStream(); var tw = new BinaryWriter(ts);
            foreach (int t in tris) tw.Write((ushort)t);
            var ms = new MemoryStream(); var w = new BinaryWriter(ms);
            w.Write(Encoding.ASCII.GetBytes("RIFF")); w.Write(0); w.Write(Encoding.ASCII.GetBytes("MDLX"));
            Chunk(w, "MDLG", Guid.NewGuid().ToByteArray()); Chunk(w, "VERT", vs.ToArray()); Chunk(w, "INDE", ts.ToArray());
            ms.Position = 4; w.Write((int)ms.Length - 8);
            return ms.ToArray();
        }

        static void Chunk(BinaryWriter w, string id, byte[] b) { w.Write(Encoding.ASCII.GetBytes(id)); w.Write(b.Length); w.Write(b); }

        // QMID of the level-9 cell holding a point (cells 480/2^9 degrees of longitude by 360/2^9
        // of latitude): the bits of u and v interleaved below a marker bit for the level.
        static uint Qmid(double lat, double lon)
        {
            const int L = 9;
            uint u = (uint)Math.Floor((lon + 180) / (480.0 / (1 << L))), v = (uint)Math.Floor((90 - lat) / (360.0 / (1 << L))), q = 1u << (2 * L);
            for (int b = 0; b < L; b++) q |= ((u >> b) & 1) << (2 * b) | ((v >> b) & 1) << (2 * b + 1);
            return q;
        }

        static byte[] WriteBgl()
        {
            uint qmid = objects.Count > 0 ? Qmid(objects[0].Lat, objects[0].Lon) : Qmid(air.Lat, air.Lon);
            var sections = new List<Section>();
            // ModelData: per model GUID, offset from the subsection start, size; then the model files
            var md = new MemoryStream(); var w = new BinaryWriter(md);
            int dataOffset = models.Count * 24;
            foreach (var m in models) { w.Write(m.Key.ToByteArray()); w.Write(dataOffset); w.Write(m.Value.Length); dataOffset += m.Value.Length; }
            foreach (var m in models) w.Write(m.Value);
            if (models.Count > 0) sections.Add(new Section(SECTION_MODELDATA, models.Count, md.ToArray()));
            // SceneryObject: one LibraryObject record each (id 0x0B, size, position, orientation, model GUID, scale)
            var so = new MemoryStream(); w = new BinaryWriter(so);
            foreach (var p in objects)
            {
                w.Write((ushort)0x0B); w.Write((ushort)70);
                w.Write((uint)((p.Lon + 180) * (3 << 28) / 360.0)); w.Write((uint)((90 - p.Lat) * (2 << 28) / 180.0)); w.Write((int)(p.Alt * 1000));
                // Pitch and bank are written as zero whatever the XML gives, and the instance GUID
                // that follows is all zero bytes, where the SDK compiler writes the
                // SceneryObject's pitch, bank and instanceId.
                w.Write((ushort)(p.Agl ? 1 : 0)); w.Write(0f); w.Write(0f); w.Write((float)p.Heading); w.Write((short)1); w.Write((short)0);
                w.Write(new byte[16]); w.Write(p.Model.ToByteArray()); w.Write((float)p.Scale);
            }
            if (objects.Count > 0) sections.Add(new Section(SECTION_SCENERYOBJECT, objects.Count, so.ToArray()));
            sections.AddRange(air.Sections());

            var ms = new MemoryStream(); w = new BinaryWriter(ms);
            long ft = DateTime.UtcNow.ToFileTimeUtc();
            // header
            w.Write(0x19920201u); w.Write(0x38u); w.Write((uint)ft); w.Write((uint)(ft >> 32)); w.Write(0x08051803u); w.Write((uint)sections.Count);
            for (int i = 0; i < 8; i++) w.Write(qmid);
            // section pointers (type, subsection header size flag, subsection count, offset, size), one 16-byte subsection header each, then the data
            long subHeaders = ms.Position + 20 * sections.Count;
            long data = subHeaders + 16 * sections.Count;
            for (int i = 0; i < sections.Count; i++)
            {
                w.Write(sections[i].Type); w.Write(1u); w.Write(1u); w.Write((uint)(subHeaders + 16 * i)); w.Write(16u);
            }
            foreach (var sec in sections)
            {
                w.Write(qmid); w.Write((uint)sec.Count); w.Write((uint)data); w.Write((uint)sec.Data.Length);
                data += sec.Data.Length;
            }
            foreach (var sec in sections) w.Write(sec.Data);
            return ms.ToArray();
        }
    }

    public class Section
    {
        public readonly uint Type; public readonly int Count; public readonly byte[] Data;
        public Section(uint type, int count, byte[] data) { Type = type; Count = count; Data = data; }
    }
}
