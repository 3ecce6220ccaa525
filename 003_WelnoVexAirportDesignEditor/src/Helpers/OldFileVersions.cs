/*
 * Reads the scenery file at the source path into an in-memory Scenery model using a BGL9Reader.
 */
using ASToFra.ObjectModel3D;
using ASToFra.ObjectReader;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    static public class OldFileVersions
    {
        static public void ReadWriteOldBglFiles(string source, string destination)
        {
            BGL9Reader reader = new BGL9Reader();
            Scenery scenery = reader.Read(source);
        }
    }
}
