/*
 * Checks what the editor's start-up leaves in its global lists and settings: the data files loaded
 * into FSGlobal, G and SYRITIAEnvironment, what happens when a list file or the stock-folders file
 * is missing, and how a unit setting that can't be used is replaced. Each test that renames shared
 * files or changes settings puts them back in a finally block, because the other tests read the
 * same globals.
 */
using System.IO;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using Xunit;

namespace Editor.Tests
{
    [Collection("Editor")]
    public class StartUpTests
    {
        private readonly EditorFixture editor;

        public StartUpTests(EditorFixture editor)
        {
            this.editor = editor;
        }

        [Fact]
        public void StartLoadsTheDataFiles()
        {
            // These exact counts depend on the data files present when the editor starts; changing
            // those files means changing these numbers.
            Assert.Equal(3, FSGlobal.StockObjectList.Count);
            Assert.Single(G.SyritiaObjectDictionary);
            Assert.Equal(3, FSGlobal.StockComList.Count);
            Assert.Equal(6, G.TaxiLinkDefaults.Count);
            Assert.True(SYRITIAEnvironment.SignDataList.ContainsKey("lA"));
            Assert.Contains(@"scenery\world\scenery\", G.StockFolderList[0]);
            Assert.True(FSGlobal.StockAirportList.ContainsKey("KSEA"));
            Assert.NotEmpty(G.CommandRecords);
        }

        [Fact]
        public void AMissingListLeavesItEmptyButMissingStockFoldersStopsTheStart()
        {
            string models = Path.Combine(editor.VersionFolder, "modelList.dat");
            string folders = Path.Combine(editor.VersionFolder, "stockFolders.dat");
            // The files are renamed rather than deleted, so the finally block can move them back
            // under their own names.
            File.Move(models, models + ".away");
            File.Move(folders, folders + ".away");
            try
            {
                // With its file gone, the object list loads as empty without throwing, whereas
                // loading the stock-folders list throws FileNotFoundException.
                DatHelper.LoadStockObjectList();
                Assert.Empty(FSGlobal.StockObjectList);
                Assert.Throws<FileNotFoundException>(() => DatHelper.LoadStockFoldersList());
            }
            finally
            {
                File.Move(models + ".away", models);
                File.Move(folders + ".away", folders);
                // The list is reloaded once its file is back, because the load above left
                // StockObjectList empty for any test that runs later.
                DatHelper.LoadStockObjectList();
            }
        }

        [Fact]
        public void ABadSettingsValueFallsBackToItsDefault()
        {
            G.Settings.SetValue("UNITS", "Dimension", "metres please");
            // A text value that names no unit falls back to Feet for dimensions, while a numeric 1
            // selects Meters for altitude.
            G.Settings.SetValue("UNITS", "Altitude", 1);
            try
            {
                StartUp.ApplySettings();
                Assert.Equal(DimensionUnits.Feet, DefinedUnits.Dimension);
                Assert.Equal(AltitudeUnits.Meters, DefinedUnits.Altitude);
            }
            finally
            {
                // Both values are reset to 0 and applied again, so later tests see the units that
                // 0 selects.
                G.Settings.SetValue("UNITS", "Dimension", 0);
                G.Settings.SetValue("UNITS", "Altitude", 0);
                StartUp.ApplySettings();
            }
        }
    }
}
