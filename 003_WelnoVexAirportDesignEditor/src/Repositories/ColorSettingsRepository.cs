/*
 * Keeps ColorDataRecord items in a DatRepository and answers color lookups by SYRITIAColorType.
 * The constructors pick a new FileWrap or an injected IFileWrap, then call InitializeRepository.
 * GetColor finds the record whose Name equals the enum value's name.
 */
#region Using directives
using System.Drawing;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.General;
using WelnoVex.General.Repositories;
using SystemWrapper.IO;
#endregion

namespace WelnoVex.AirportDesignEditor.Repositories
{
    public class ColorSettingsRepository : DatRepository<ColorDataRecord>, IColorSettingsRepository
    {
        public ColorSettingsRepository()
        {
            fileManager = new FileWrap();
            InitializeRepository();
        }

        public ColorSettingsRepository(IFileWrap pFileManager)
        {
            fileManager = pFileManager;
            InitializeRepository();
        }

        public Color GetColor(SYRITIAColorType colorType)
        {
            string typeName = colorType.ToString();
            int recordCount = ItemList.Count;

            // This is a linear scan, and the first record with a matching name wins. A type with
            // no record gives Color.Black, so a missing SYRITIA_SELECTED_ITEM entry would draw
            // selected fences in black.
            for (int i = 0; i < recordCount; i++)
            {
                if (ItemList[i].Name == typeName)
                    return ItemList[i].GetColor();
            }

            return Color.Black;
        }
    }
}
