using System;
using System.IO;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.Flightsim.Scenery.SceneryFile
{
    /// <summary>
    /// A scenery file read from a compiled BGL (the simulator's published layout): a 0x38-byte
    /// header whose DWORD at 0x14 counts the sections; 20-byte section headers from 0x38 (type,
    /// size flag, subsection count, offset and size of the subsection headers); 16-byte
    /// subsection headers (id, record count, data offset, data size); records of a WORD id and
    /// a DWORD size. The airport, navaid and exclusion (section 0x2E) records, the placed library
    /// objects (0x25) and the models (0x2B) become the file's items.
    /// </summary>
    public partial class SceneryFile
    {
        /// <summary>Which compiler builds an object.</summary>
        public enum FSCompiler { BglComp, SYRITIA }

        private const uint BglMagic = 0x19920201;
        private const int AirportSection = 0x0003, ExclusionSection = 0x002E, SceneryObjectSection = 0x0025, ModelDataSection = 0x002B;

        public SceneryFile(string fileName, FileType fileType) : this()
        {
            Filename = fileName;
            Name = Path.GetFileNameWithoutExtension(fileName);
        }

        public void Decompile(DecompileType decompileType)
        {
            byte[] file = File.ReadAllBytes(Filename);
            if (file.Length < 0x38 || BitConverter.ToUInt32(file, 0) != BglMagic)
                throw new InvalidDataException(Filename + " is not a BGL file");
            int sections = BitConverter.ToInt32(file, 0x14);
            for (int s = 0; s < sections; s++)
            {
                int header = 0x38 + 20 * s;
                int sectionType = BitConverter.ToInt32(file, header);
                if (sectionType != AirportSection && sectionType != ExclusionSection && sectionType != SceneryObjectSection
                    && sectionType != ModelDataSection && !Enum.IsDefined(typeof(FsAirRecord), sectionType)) continue;
                int subsections = BitConverter.ToInt32(file, header + 8);
                int subsectionHeaders = BitConverter.ToInt32(file, header + 12);
                for (int n = 0; n < subsections; n++)
                {
                    int sub = subsectionHeaders + 16 * n;
                    int at = BitConverter.ToInt32(file, sub + 8);
                    int end = at + BitConverter.ToInt32(file, sub + 12);
                    if (sectionType == ModelDataSection) ReadModels(file, at, BitConverter.ToInt32(file, sub + 4));
                    if (sectionType == SceneryObjectSection) ReadLibraryObjects(file, at, end);
                    while (at + 6 <= end && sectionType != ModelDataSection && sectionType != SceneryObjectSection)
                    {
                        int id = BitConverter.ToUInt16(file, at);
                        int size = BitConverter.ToInt32(file, at + 2);
                        if (size < 6 || at + size > end) break;
                        SceneryObjectType? type = sectionType == ExclusionSection ? SceneryObjectType.ExclusionRectangle : RecordType(id);
                        if (type != null)
                            Items.Add(ObjectFactory.New(type.Value, string.Empty, file.Get(at, size), at, this));
                        at += size;
                    }
                }
            }
        }

        /// <summary>The models of a model data subsection: per model its GUID, offset (from the subsection) and size, then the .mdl files.</summary>
        private void ReadModels(byte[] file, int at, int count)
        {
            for (int i = 0; i < count; i++)
            {
                int entry = at + 24 * i, offset = at + BitConverter.ToInt32(file, entry + 16), size = BitConverter.ToInt32(file, entry + 20);
                if (offset < 0 || size < 0 || offset + size > file.Length) break;
                Items.Add(new Model(Name, file.Get(offset, size), 0, this) { Type = SceneryObjectType.Library });
            }
        }

        /// <summary>
        /// The placed library objects (record 0x0B: WORD id, WORD size, position at 0x04, heading
        /// (float) at 0x1A, model GUID at 0x32, scale at 0x42), each a SceneryObject holding its LibraryObject.
        /// </summary>
        private void ReadLibraryObjects(byte[] file, int at, int end)
        {
            for (int size; at + 4 <= end; at += size)
            {
                size = BitConverter.ToUInt16(file, at + 2);
                if (size < 4 || at + size > end) break;
                if (BitConverter.ToUInt16(file, at) != 0x0B || size < 0x46) continue;
                var placed = new Scenery.SceneryObject.SceneryObject { Type = SceneryObjectType.LibraryObject, Parent = this, Heading = BitConverter.ToSingle(file, at + 0x1A) };
                BglRecord.Place(placed, file, at + 4);
                placed.Items.Add(new LibraryObject { GUID = new Guid(file.Get(at + 0x32, 16)), Scale = BitConverter.ToSingle(file, at + 0x42), Parent = placed });
                Items.Add(placed);
            }
        }

        private static SceneryObjectType? RecordType(int id)
        {
            switch (id)
            {
                case 0x3C: case 0x56: return SceneryObjectType.Airport;
                case (int)FsAirRecord.Vor: return SceneryObjectType.Vor;
                case (int)FsAirRecord.Ndb: return SceneryObjectType.Ndb;
                case (int)FsAirRecord.Marker: return SceneryObjectType.Marker;
                case (int)FsAirRecord.Waypoint: return SceneryObjectType.Waypoint;
                case (int)FsAirRecord.Tacan: return SceneryObjectType.Tacan;
                default: return null;
            }
        }
    }
}
