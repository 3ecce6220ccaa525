using System.IO;
using System.Windows.Forms;

namespace WelnoVex.AirportDesignEditor.Helpers {
    /// <summary>
    /// One settings file or data folder to import from another install: its check box offers it
    /// when the source holds it, and ExecuteImport copies it (a file with a .bak of the one it
    /// replaces, a folder merged) and records the import under IMPORT in the global settings.
    /// </summary>
    public class PathRecord {
        private readonly string sourcePath;
        private readonly string destinationPath;
        private readonly bool isFolder;

        public PathRecord(string sourceFolder, string destinationFolder, string name, bool isFolder, string friendlyName) {
            sourcePath = Path.Combine(sourceFolder, name);
            destinationPath = Path.Combine(destinationFolder, name);
            this.isFolder = isFolder;
            FriendlyName = friendlyName;
        }

        public string FriendlyName { get; }

        private string ImportKey => FriendlyName.Replace(" ", string.Empty);

        private bool SourceExists => isFolder ? Directory.Exists(sourcePath) : File.Exists(sourcePath);

        public void SetupCheckbox(CheckBox checkBox) {
            bool imported = SYRITIAEnvironment.GlobalSettings.GetValue("IMPORT", ImportKey, false);
            checkBox.Enabled = SourceExists;
            checkBox.Checked = SourceExists && !imported;
            checkBox.Text = !SourceExists ? "No " + FriendlyName + " found in source folders"
                : imported ? FriendlyName + " already imported" : FriendlyName;
        }

        public bool ExecuteImport() {
            if (!SourceExists) return false;
            if (isFolder) {
                CopyFolder(new DirectoryInfo(sourcePath), destinationPath);
            } else {
                Directory.CreateDirectory(Path.GetDirectoryName(destinationPath));
                if (File.Exists(destinationPath)) File.Copy(destinationPath, destinationPath + ".bak", true);
                File.Copy(sourcePath, destinationPath, true);
            }
            SYRITIAEnvironment.GlobalSettings.SetValue("IMPORT", ImportKey, true);
            return true;
        }

        /// <summary>Merges a folder: files already in the destination are kept.</summary>
        private static void CopyFolder(DirectoryInfo source, string destination) {
            Directory.CreateDirectory(destination);
            foreach (var dir in source.GetDirectories()) CopyFolder(dir, Path.Combine(destination, dir.Name));
            foreach (var file in source.GetFiles()) {
                var target = Path.Combine(destination, file.Name);
                if (!File.Exists(target)) file.CopyTo(target);
            }
        }
    }
}
