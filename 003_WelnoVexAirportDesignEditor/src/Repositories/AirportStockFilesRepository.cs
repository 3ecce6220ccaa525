/*
 * Reads and writes AirportStockFileRecord items through the DatRepository base. It uses a new
 * FileWrap by default or an injected IFileWrap, and each constructor sets the file manager before
 * it calls InitializeRepository.
 */
#region Using directives
using WelnoVex.AirportDesignEditor.ObjectProperties;
using WelnoVex.General.Repositories;
using SystemWrapper.IO;
#endregion

namespace WelnoVex.AirportDesignEditor.Repositories
{
    public class AirportStockFilesRepository : DatRepository<AirportStockFileRecord>
    {
        public AirportStockFilesRepository()
        {
            fileManager = new FileWrap();
            InitializeRepository();
        }

        public AirportStockFilesRepository(IFileWrap pFileManager)
        {
            fileManager = pFileManager;
            InitializeRepository();
        }
    }
}
