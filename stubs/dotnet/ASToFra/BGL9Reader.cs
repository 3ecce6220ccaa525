// Stand-in for the ASToFra object reader's FS9 BGL reader: Read gives the file's section
// directory (the published BGL header, section pointers and subsection headers). Turning the
// records into scenery objects is the model's BGL reader's work (WelnoVexFlightsim), which this
// library cannot reference.
using System;
using System.Collections.Generic;
using System.IO;
using ASToFra.ObjectModel3D;

namespace ASToFra.ObjectModel3D
{
    /// <summary>One subsection of a BGL section: where its records are and how many.</summary>
    public class SceneryPart
    {
        public uint SectionType, Id, RecordCount, Offset, Size;
    }

    /// <summary>What a BGL file holds, by section.</summary>
    public class Scenery
    {
        public Scenery() { Parts = new List<SceneryPart>(); }

        public List<SceneryPart> Parts { get; private set; }
    }
}

namespace ASToFra.ObjectReader
{
    public class BGL9Reader
    {
        const uint Magic = 0x19920201;

        public Scenery Read(string path)
        {
            var scenery = new Scenery();
            using (var r = new BinaryReader(File.OpenRead(path)))
            {
                if (r.BaseStream.Length < 0x38 || r.ReadUInt32() != Magic) throw new InvalidDataException(path + " is not a BGL file");
                uint headerSize = r.ReadUInt32();
                r.BaseStream.Position = 0x14;
                uint sections = r.ReadUInt32();
                for (uint s = 0; s < sections; s++)
                {
                    r.BaseStream.Position = headerSize + s * 20;
                    uint type = r.ReadUInt32(), sizeCode = r.ReadUInt32(), count = r.ReadUInt32(), first = r.ReadUInt32();
                    // Subsection headers are 16 bytes each, or 20 where the size code says so.
                    uint stride = ((sizeCode & 0x10000) != 0 ? 20u : 16u);
                    for (uint i = 0; i < count; i++)
                    {
                        r.BaseStream.Position = first + i * stride;
                        scenery.Parts.Add(new SceneryPart
                        {
                            SectionType = type, Id = r.ReadUInt32(), RecordCount = r.ReadUInt32(),
                            Offset = r.ReadUInt32(), Size = r.ReadUInt32()
                        });
                    }
                }
            }
            return scenery;
        }
    }
}
