/*
 * Resolves folders and tool executables for the simulator selected by FSEnvironment.TargetVersion.
 * Most paths are looked up in the PATHS section of settings first. The fallback is a
 * version-specific registry path or, when that is empty, the version folder captured in
 * defaultPath. The Found properties test whether the resolved file or folder exists. The AppData
 * properties give a per-user data folder independent of the simulator.
 */
using System;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Enumerations;
using System.IO;

namespace WelnoVex.AirportDesignEditor.Helpers
{
	public static class Paths
	{
		/// <summary>
		/// Initialised once, when the class is first used, from FSEnvironment.VersionFolder; every
		/// later fallback returns this captured value.
		/// </summary>
		static string defaultPath = FSEnvironment.VersionFolder;


		public static string AddonSceneryFolder
		{
			get
			{
				// Built on FsPath, so a settings override of FsPath moves this folder too.
				return Path.Combine(FsPath, @"Addon Scenery\scenery");
			}
		}

		public static bool AddonSceneryFolderFound
		{
			get { return Directory.Exists(AddonSceneryFolder); }
		}


		public static string FsPath
		{
			get
			{
				string registryPath = string.Empty;
				// A target version with no case here leaves registryPath empty, which
				// GetFallbackPath turns into defaultPath.
				switch (FSEnvironment.TargetVersion)
				{
					case FSVersion.FS9:
						{
							registryPath = FSEnvironment.Fs9RegistryPath;
						}
						break;
					case FSVersion.FSX:
						{
							registryPath = FSEnvironment.FsxRegistryPath;
						}
						break;
					case FSVersion.P32:
						{
							registryPath = FSEnvironment.P32RegistryPath;
						}
						break;
					case FSVersion.P33:
						{
							registryPath = FSEnvironment.P33RegistryPath;
						}
						break;
					case FSVersion.P34:
						{
							registryPath = FSEnvironment.P34RegistryPath;
						}
						break;
					case FSVersion.P35:
						{
							registryPath = FSEnvironment.P35RegistryPath;
						}
						break;
				}

				// The fallback is computed before the lookup and passed as GetValue's default for
				// PATHS/FsPath.
				return G.Settings.GetValue("PATHS", "FsPath",GetFallbackPath(registryPath));
			}
		}

		public static string BglCompilerPath
		{
			get
			{
				string name = "bglcomp.exe";
				string path = defaultPath;
				switch (FSEnvironment.TargetVersion)
				{
					case FSVersion.FS9:
					// FS9 and FSX read the current VersionFolder, where SetupBglCompiler copies
					// the compiler, instead of a settings entry.
					case FSVersion.FSX:
						{
							path = FSEnvironment.VersionFolder;
						}
						break;
					case FSVersion.P32:
						{
							path = G.Settings.GetValue("PATHS", "P32CompilerPath", GetFallbackPath(FSEnvironment.P32BglCompRegistryPath));
						}
						break;
					case FSVersion.P33:
						{
							path = G.Settings.GetValue("PATHS", "P33CompilerPath", GetFallbackPath(FSEnvironment.P33BglCompRegistryPath));
						}
						break;
					case FSVersion.P34:
						{
							path = G.Settings.GetValue("PATHS", "P34CompilerPath", GetFallbackPath(FSEnvironment.P34BglCompRegistryPath));
						}
						break;
					case FSVersion.P35:
						{
							path = G.Settings.GetValue("PATHS", "P35CompilerPath", GetFallbackPath(FSEnvironment.P35BglCompRegistryPath));
						}
						break;

				}
				// The file name is always appended, e.g. a P34 setting of D:\SDK\Bin yields
				// D:\SDK\Bin\bglcomp.exe.
				return Path.Combine(path, name);
			}
		}

		public static string Shp2VecPath
		{
			get
			{
				string name = "Shp2Vec.exe";
				string path = defaultPath;
				switch (FSEnvironment.TargetVersion)
				{
					case FSVersion.FS9:
						{
							// FS9 gets an empty path, which makes Shp2VecFound false because
							// File.Exists returns false for an empty string.
							return string.Empty;
						}
					case FSVersion.FSX:
						{
							path = G.Settings.GetValue("PATHS", "FsxShp2VecPath", GetFallbackPath(FSEnvironment.FsxShp2VecRegistryPath));
						}
						break;
					case FSVersion.P32:
						{
							path = G.Settings.GetValue("PATHS", "P32Shp2VecPath", GetFallbackPath(FSEnvironment.P32Shp2VecRegistryPath));
						}
						break;
					case FSVersion.P33:
						{
							path = G.Settings.GetValue("PATHS", "P33Shp2VecPath", GetFallbackPath(FSEnvironment.P33Shp2VecRegistryPath));
						}
						break;
					case FSVersion.P34:
						{
							path = G.Settings.GetValue("PATHS", "P34Shp2VecPath", GetFallbackPath(FSEnvironment.P34Shp2VecRegistryPath));
						}
						break;
					case FSVersion.P35:
						{
							path = G.Settings.GetValue("PATHS", "P35Shp2VecPath", GetFallbackPath(FSEnvironment.P35Shp2VecRegistryPath));
						}
						break;

				}
				return Path.Combine(path, name);
			}
		}

		static string GetFallbackPath(string path)
		{
			// Only an empty string is replaced; a null path is returned unchanged.
			if (path == string.Empty)
			{
				return defaultPath;
			}
			else return path;
		}

		public static bool BglCompFound
		{
			// Recomputes BglCompilerPath on every read and checks for the executable itself, not
			// just its folder.
			get { return File.Exists(BglCompilerPath); }
		}

		public static bool Shp2VecFound
		{
			get { return File.Exists(Shp2VecPath); }
		}



		public static string UserAppDataPath
		{
			get
			{
				// Roaming application data folder of the current user.
				return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
			}
		}

		public static string WelnoVexAppDataPath
		{
			// A fixed subfolder of the user's roaming application data; nothing here creates it.
			get { return Path.Combine(UserAppDataPath, "WelnoVex"); }

		}

	}
}
