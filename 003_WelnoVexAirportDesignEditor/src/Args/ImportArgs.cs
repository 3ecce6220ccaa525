/*
 * Plain settable options for one import: a source folder path plus flags for a backup step and for
 * each kind of data to bring in.
 */
namespace WelnoVex.AirportDesignEditor.Args
{
    public class ImportArgs
    {
        public bool BackupTargetFiles { get; set; }
        public bool ImportSettings { get; set; }
        public bool ImportColors { get; set; }
        public bool ImportLibraryObjects { get; set; }
        public bool ImportParkingSpecs { get; set; }
        public bool ImportGenericBuildings { get; set; }
        public string SourceFolder { get; set; }
    }
}
