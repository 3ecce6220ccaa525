/*
 * Places the bgl compiler in the simulator's version folder by copying it from a configured or
 * registry-listed location, and reports whether that copy is new enough for transparent runways.
 * SetupBglCompiler does nothing for any target other than FSVersion.FSX. It prefers the settings
 * path and writes a registry hit back into settings. It warns the user only when neither source
 * exists and no compiler is already in the version folder. BglCompSupportsTransparentRunways reads
 * the copy that CopyBglComp places.
 */
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Enumerations;
using System.IO;
using System.Windows.Forms;
using System.Diagnostics;

namespace WelnoVex.AirportDesignEditor.Helpers
{
	public static class FsxCompilerSupport
	{
		private static string bglCompilerName = "bglcomp.exe";

		public static void SetupBglCompiler()
		{
			// this is only releant for FSX;
			if (FSEnvironment.TargetVersion != FSVersion.FSX)
			{
				return;
			}

			string compilerSetting = Path.Combine(G.Settings.GetValue("PATHS", "FsxCompilerPath", string.Empty), bglCompilerName);
			string compilerRegistry = Path.Combine(FSEnvironment.FsxBglCompRegistryPath, bglCompilerName);
			if (File.Exists(compilerSetting))
			{
				CopyBglComp(compilerSetting);
			}
			else if (File.Exists(compilerRegistry))
			{
				// Saving the registry folder means the next call finds the compiler through the
				// settings branch.
				G.Settings.SetValue("PATHS", "FsxCompilerPath", FSEnvironment.FsxBglCompRegistryPath);
				CopyBglComp(compilerRegistry);
			}

			else
			{
				// For FSX, Paths.BglCompFound checks the version folder, so a copy left by an
				// earlier run suppresses the warning.
				if (!Paths.BglCompFound)
				{
					DialogResult ret = MessageBox.Show("Unfortunately SYRITIA cannot find the Bgl Compiler.  It has looked in both your settings file and the registry and cannot find a valid path.  This probably means that your FSX SDK is not installed in the default folder and/or the registry entry for the SDK does not match the location of the SDK.  Until this is corrected it is not going to be possible to compile your airport.   \n\nClick OK to open a help on how to resolve this or Cancel if you want to deal with it yourself", "Bgl Compiler", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning);
					if (ret == DialogResult.OK)
					{
						Process.Start("http://help.example/s/help_docs/m/20268/l/266066");
					}
				}
			}
		}

		public static bool CopyBglComp(string sourcePath)
		{
			string destPath = Path.Combine(FSEnvironment.VersionFolder, bglCompilerName);
			try
			{
				// Overwrite is true, so an existing copy is replaced; any failure, such as a
				// missing source or a locked destination, yields false instead of an exception.
				File.Copy(sourcePath, destPath, true);
			}
			catch
			{
				return false;
			}
			return true;
		}
		public static bool BglCompSupportsTransparentRunways
		{
			get
			{
				// Differs from bglCompilerName only in case, which names the same file on Windows
				// file systems.
				string compName = "BglComp.exe";
				string compPath = Path.Combine(FSEnvironment.VersionFolder, compName);
				if (File.Exists(compPath))
				{
					FileVersionInfo compInfo = FileVersionInfo.GetVersionInfo(compPath);
					// Only the build part of the file version is compared; a missing file gives
					// false rather than an exception.
					return compInfo.FileBuildPart >= 61637;
				}
				return false;
			}
		}
	}
}
