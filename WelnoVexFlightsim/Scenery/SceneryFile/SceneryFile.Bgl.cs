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
    /// a DWORD size. The airport and navaid records become the file's items.
    /// </summary>
    public partial class SceneryFile
    {
        /// <summary>Which compiler builds an object.</summary>
        public enum FSCompiler { BglComp, SYRITIA }

        private const uint BglMagic = 0x19920201;
        private const int AirportSection = 0x0003;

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
                if (sectionType != AirportSection && !Enum.IsDefined(typeof(FsAirRecord), sectionType)) continue;
                int subsections = BitConverter.ToInt32(file, header + 8);
                int subsectionHeaders = BitConverter.ToInt32(file, header + 12);
                for (int n = 0; n < subsections; n++)
                {
                    int sub = subsectionHeaders + 16 * n;
                    int at = BitConverter.ToInt32(file, sub + 8);
                    int end = at + BitConverter.ToInt32(file, sub + 12);
                    while (at + 6 <= end)
                    {
                        int id = BitConverter.ToUInt16(file, at);
                        int size = BitConverter.ToInt32(file, at + 2);
                        if (size < 6 || at + size > end) break;
                        SceneryObjectType? type = RecordType(id);
                        if (type != null)
                            Items.Add(ObjectFactory.New(type.Value, string.Empty, file.Get(at, size), at, this));
                        at += size;
                    }
                }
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
