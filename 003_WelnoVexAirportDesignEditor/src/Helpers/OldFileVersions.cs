using ASToFra.ObjectModel3D;
using ASToFra.ObjectReader;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryFile;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    static public class OldFileVersions
    {
        static public void ReadWriteOldBglFiles(string source, string destination)
        {
            // The FS9 reader gives the file's section directory; the model's reader turns the
            // records into objects, and the project goes to destination.
            BGL9Reader reader = new BGL9Reader();
            Scenery scenery = reader.Read(source);
            var file = new SceneryFile(source, FileType.Bgl);
            file.Decompile(DecompileType.Full);
            file.Save(destination);
        }
    }
}
