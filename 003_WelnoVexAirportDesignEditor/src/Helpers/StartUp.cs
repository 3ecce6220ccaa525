/*
 * Builds the program's state at launch. Run creates the per-version folder, opens a per-version
 * Settings.ini and a program-wide one beside the executable, applies the saved settings, then
 * loads the data files one after another. ApplySettings reads units, default project settings and
 * general flags from G.Settings, so that field must be set before it runs. The loaders in this
 * file clear their list first, so calling one again replaces its contents rather than adding to
 * them; a missing file leaves the list empty.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using AMS.Profile;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>
    /// The start-up sequence after FSEnvironment's target version and folder are set: the
    /// settings, what ProgramOptions saved, and the data files in the order their readers need.
    /// </summary>
    public static class StartUp
    {
        public static void Run()
        {
            // CreateDirectory leaves an existing folder as it is, so both calls succeed on every
            // start; Thumbs sits inside the version folder.
            Directory.CreateDirectory(FSEnvironment.VersionFolder);
            Directory.CreateDirectory(Path.Combine(FSEnvironment.VersionFolder, "Thumbs"));
            G.Settings = new Ini(Path.Combine(FSEnvironment.VersionFolder, "Settings.ini"));
            // This second Settings.ini lives beside the executable, so it is shared across
            // simulator versions.
            SYRITIAEnvironment.GlobalSettings = new Ini(Path.Combine(Application.StartupPath, "Settings.ini"));
            G.MruFileListPath = Path.Combine(FSEnvironment.VersionFolder, "mru.txt");
            // ApplySettings reads G.Settings, so it must come after that field is assigned.
            ApplySettings();

            G.StockFileFolderIndex.Load(Path.Combine(FSEnvironment.VersionFolder, "stockFileFolders.dat"));
            DatHelper.LoadStockObjectList();
            DatHelper.LoadUserDatFiles();
            DatHelper.LoadStockFoldersList();
            DatHelper.LoadStockComList();
            DatHelper.LoadSignData();
            DatHelper.LoadStockFixes();
            U.LoadThumbnailIndex();
            LoadEffectsList();
            // commands.dat is read from beside the executable, not from the version folder.
            LoadCommandRecords(Path.Combine(Application.StartupPath, "commands.dat"));
            FSUtil.LoadIssueCatalog();
            LoadStockAirportList(Path.Combine(FSEnvironment.VersionFolder, "airportList.dat"));
            // The BGL compiler is set up only when the target is FSX.
            if (FSEnvironment.TargetVersion == FSVersion.FSX)
                FsxCompilerSupport.SetupBglCompiler();
        }

        /// <summary>Puts in force the settings that ProgramOptions saves, with its defaults.</summary>
        public static void ApplySettings()
        {
            Ini s = G.Settings;
            // Each unit is stored as its enum's integer value, and a missing key gives 0.
            DefinedUnits.Altitude = (AltitudeUnits)s.GetValue("UNITS", "Altitude", 0);
            DefinedUnits.Distance = (DistanceUnits)s.GetValue("UNITS", "Distance", 0);
            DefinedUnits.Dimension = (DimensionUnits)s.GetValue("UNITS", "Dimension", 0);
            DefinedUnits.Parking = (ParkingUnits)s.GetValue("UNITS", "Parking", 0);
            DefinedUnits.Coordinates = (CoordinateUnits)s.GetValue("UNITS", "Coords", 0);

            ProjectSettings d = G.DefaultProjectSettings;
            // Empty-string defaults leave the folder paths blank until the user picks them.
            d.ProjectFolder = s.GetValue("PATHS", "SaveProjectFolderPath", string.Empty);
            d.CompileLocation = (CompileLocation)s.GetValue("GENERAL", "CompileTo", 0);
            d.CustomCompileFolder = s.GetValue("PATHS", "CompileFolderPath", string.Empty);
            d.SaveXmlAfterCompile = (SaveXml)s.GetValue("GENERAL", "SaveSourceXml", 0);
            d.CustomXmlFolder = s.GetValue("PATHS", "XmlFolderPath", string.Empty);
            d.SplitCompile = s.GetValue("GENERAL", "SplitCompile", false);

            G.LogLevel = s.GetValue("GENERAL", "LogLevel", "INFO_");
            G.UserInitials = s.GetValue("GENERAL", "DesignerInitials", "SYRITIA");
            G.NoEditOnLock = s.GetValue("GENERAL", "noEditOnLock", true);
            G.UseAfcadLinkInheritance = s.GetValue("GENERAL", "NewLinkInheritFromLastDrawn", false);
            G.MinimumDragStartDistance = s.GetValue("VALUES", "MinDragStartDistance", 5);
            // The saved flag counts only while G.ProKeyActive is true; otherwise the && stops
            // early and the result is false whatever the file says.
            G.IgnoreLayerConstraints = G.ProKeyActive && s.GetValue("GENERAL", "IgnoreLayerConstraints", false);
            FSGlobal.DrawDetailedFootprints = s.GetValue("GENERAL", "DrawDetailedFootprints", true);
            FSEnvironment.SceneryConfigPath = s.GetValue("PATHS", "SceneryCfg", string.Empty);
            // The parking radius table is rebuilt last, from the PARKING section of the same
            // G.Settings.
            U.GenerateParkingRadiusDictionary();
        }

        /// <summary>The effect names: the .fx files of the simulator's Effects folder.</summary>
        public static void LoadEffectsList()
        {
            G.EffectsPath = Path.Combine(Paths.FsPath, "Effects");
            // The found flag is recorded even when the folder is missing, and the list is then
            // left empty.
            G.EffectsPathFound = Directory.Exists(G.EffectsPath);
            G.EffectsList.Clear();
            if (G.EffectsPathFound)
                G.EffectsList.AddRange(Directory.GetFiles(G.EffectsPath, "*.fx").Select(Path.GetFileName).OrderBy(n => n));
        }

        /// <summary>One command a line, as CommandRecord reads it; blank lines and ';' comments skipped.</summary>
        public static void LoadCommandRecords(string fileName)
        {
            G.CommandRecords.Clear();
            if (!File.Exists(fileName)) return;
            // The ';' test runs on the untrimmed line, so a line that starts with spaces before
            // ';' still goes to CommandRecord.
            foreach (string line in File.ReadAllLines(fileName))
                if (line.Trim().Length > 0 && !line.StartsWith(";"))
                    G.CommandRecords.Add(new CommandRecord(line));
        }

        /// <summary>The stock airports, one FSNameRecord line each, by ICAO.</summary>
        public static void LoadStockAirportList(string fileName)
        {
            FSGlobal.StockAirportList.Clear();
            if (!File.Exists(fileName)) return;
            foreach (string line in File.ReadAllLines(fileName))
            {
                if (line.Trim().Length == 0) continue;
                var record = new FSNameRecord(line);
                // When two lines share an Ident, the first one is kept and later ones are ignored.
                if (!FSGlobal.StockAirportList.ContainsKey(record.Ident))
                    FSGlobal.StockAirportList.Add(record.Ident, record);
            }
        }
    }
}
