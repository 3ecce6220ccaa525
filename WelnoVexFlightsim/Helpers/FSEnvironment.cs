using System;
using System.IO;
using Microsoft.Win32;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.Flightsim.Helpers
{
    /// <summary>
    /// The state the whole program shares: the simulator it targets, the folder that holds that
    /// version's settings and data, the open project and the airport being edited, and where the
    /// simulators and their SDKs are installed (read from the registry; empty when absent).
    /// </summary>
    public static class FSEnvironment
    {
        private static string versionFolder;

        public static FSVersion TargetVersion { get; set; }

        /// <summary>The program's folder plus the version's name, unless the start-up sets another.</summary>
        public static string VersionFolder
        {
            get { return versionFolder ?? Path.Combine(AppDomain.CurrentDomain.BaseDirectory, TargetVersion.ToString()); }
            set { versionFolder = value; }
        }

        /// <summary>The program's title, as written into the logs.</summary>
        public static string Title { get; set; } = string.Empty;

        public static SceneryFile SceneryFile { get; set; }

        public static Airport CurrentAirport { get; set; }

        public static CoordMathMethod CoordMathMethod { get; set; }

        public static bool AirportIsSloped { get; set; }

        /// <summary>Compiler XML is being made only to be shown, not compiled.</summary>
        public static bool GenerateXmlForInfo { get; set; }

        public static string SceneryConfigPath { get; set; } = string.Empty;

        /// <summary>The target uses the BGL formats that began with FSX.</summary>
        public static bool FsxBased
        {
            get { return TargetVersion != FSVersion.FS9 && TargetVersion != FSVersion.FS98 && TargetVersion != FSVersion.FS2002; }
        }

        private const string Fs = @"Microsoft\Microsoft Games\Flight Simulator";
        private const string P3d = @"Lockheed Martin\Prepar3D";
        private const string FsxKit = @"Environment Kit\";
        private const string P3dKit = @"World\";

        public static string Fs9RegistryPath => Installed(Fs + @"\9.0", "EXE Path");
        public static string FsxRegistryPath => Installed(Fs + @"\10.0", "SetupPath");
        public static string FsxBglCompRegistryPath => Installed(Fs + " X SDK", "SetupPath", FsxKit + "BGL Compiler SDK");
        public static string FsxShp2VecRegistryPath => Installed(Fs + " X SDK", "SetupPath", FsxKit + "Terrain SDK");
        public static string P32RegistryPath => Installed(P3d, "SetupPath");
        public static string P32BglCompRegistryPath => Installed(P3d + " SDK", "SetupPath", FsxKit + "BGL Compiler SDK");
        public static string P32Shp2VecRegistryPath => Installed(P3d + " SDK", "SetupPath", FsxKit + "Terrain SDK");
        public static string P33RegistryPath => Installed(P3d + " v2", "SetupPath");
        public static string P33BglCompRegistryPath => Installed(P3d + " v2 SDK", "SetupPath", P3dKit + "Scenery");
        public static string P33Shp2VecRegistryPath => Installed(P3d + " v2 SDK", "SetupPath", P3dKit + "Terrain");
        public static string P34RegistryPath => Installed(P3d + " v3", "SetupPath");
        public static string P34BglCompRegistryPath => Installed(P3d + " v3 SDK", "SetupPath", P3dKit + "Scenery");
        public static string P34Shp2VecRegistryPath => Installed(P3d + " v3 SDK", "SetupPath", P3dKit + "Terrain");
        public static string P35RegistryPath => Installed(P3d + " v4", "SetupPath");
        public static string P35BglCompRegistryPath => Installed(P3d + " v4 SDK", "SetupPath", P3dKit + "Scenery");
        public static string P35Shp2VecRegistryPath => Installed(P3d + " v4 SDK", "SetupPath", P3dKit + "Terrain");

        /// <summary>
        /// The folder a product's setup wrote under HKLM\SOFTWARE (32-bit view), with subFolder
        /// added; empty when the key or value is missing.
        /// </summary>
        private static string Installed(string key, string value, string subFolder = "")
        {
            try
            {
                using (var root = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32))
                using (var product = root.OpenSubKey(@"SOFTWARE\" + key))
                {
                    var folder = product?.GetValue(value) as string;
                    return string.IsNullOrEmpty(folder) ? string.Empty : Path.Combine(folder, subFolder);
                }
            }
            catch (Exception)
            {
                return string.Empty;
            }
        }
    }
}
