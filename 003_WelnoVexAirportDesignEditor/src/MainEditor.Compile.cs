using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.AirportDesignEditor
{
    /// <summary>
    /// The Compile menu: the compile dialog (its StatusChanged asks for the compile), the advanced
    /// compile options, and the compile itself: the project's XML through the BGL compiler into
    /// the folder the options give, the XML kept where they say, the custom ground objects through
    /// part 001, the compiler's output shown when it warns or fails.
    /// </summary>
    public partial class MainEditor
    {
        partial void InitializeCompile()
        {
            ToolStripMenuItem compile = Menu("&Compile");
            compile.DropDownItems.Add("&Compile Project...", null, (s, e) => ShowCompileDialog());
            compile.DropDownItems.Add("Compile &Options...", null, (s, e) =>
            {
                if (FSEnvironment.SceneryFile == null) return;
                UpdateCompileFolders(G.CurrentProjectSettings);
                using (var options = new ProjectPropertiesAdvancedCompileOptions()) DialogHelper.ShowDialog(this, options);
                UpdateCompileFolders(G.CurrentProjectSettings);
            });
        }

        public void ShowCompileDialog()
        {
            if (FSEnvironment.SceneryFile == null || FSEnvironment.CurrentAirport == null) { ShowStatus("No project loaded"); return; }
            UpdateCompileFolders(G.CurrentProjectSettings);
            using (var dialog = new ProjectPropertiesCompileOptions())
            {
                dialog.StatusChanged += (compile, settingsChanged) => { if (compile) CompileProject(); };
                DialogHelper.ShowDialog(this, dialog);
            }
        }

        /// <summary>The folder the compile location names: the project's, the simulator's Addon Scenery or the custom one.</summary>
        public static string CompileFolder(ProjectSettings settings)
        {
            switch (settings.CompileLocation)
            {
                case CompileLocation.AddonSceneryFolder: return Paths.AddonSceneryFolder;
                case CompileLocation.ToCustomFolder: return settings.CustomCompileFolder;
                default: return settings.ProjectFolder;
            }
        }

        /// <summary>Where the XML is kept after the compile: nowhere (empty), with the project, with the .bgl, or in the custom folder.</summary>
        public static string XmlFolder(ProjectSettings settings)
        {
            switch (settings.SaveXmlAfterCompile)
            {
                case SaveXml.WithProjectFile: return settings.ProjectFolder;
                case SaveXml.WithBglFile: return CompileFolder(settings);
                case SaveXml.ToCustomFolder: return settings.CustomXmlFolder;
                default: return string.Empty;
            }
        }

        /// <summary>The compiler's log shows when it warns or fails.</summary>
        public static bool LogNeedsShowing(string log)
        {
            return log.Contains("WARNING") || log.Contains("ERROR") || log.Contains("failed");
        }

        private static void UpdateCompileFolders(ProjectSettings settings)
        {
            if (string.IsNullOrEmpty(settings.ProjectName)) settings.ProjectName = FSEnvironment.SceneryFile.ProjectName;
            if (string.IsNullOrEmpty(settings.ProjectFolder) && FSEnvironment.SceneryFile.FileInfo != null)
                settings.ProjectFolder = FSEnvironment.SceneryFile.FileInfo.DirectoryName;
            settings.CompileFolder = CompileFolder(settings);
            settings.XmlFolder = XmlFolder(settings);
        }

        /// <summary>
        /// Compiles the open project as the options say and returns the compiler's log (empty when
        /// nothing was compiled); shows the log when it warns or fails.
        /// </summary>
        public string CompileProject()
        {
            SceneryFile file = FSEnvironment.SceneryFile;
            ProjectSettings settings = G.CurrentProjectSettings;
            if (settings.CompileLocation == CompileLocation.WithProjectFile && file.FileInfo == null && !SaveProject(false)) return string.Empty;
            UpdateCompileFolders(settings);
            string folder = settings.CompileFolder;
            if (string.IsNullOrEmpty(folder) || !Directory.Exists(folder) || !CompilerServices.CompileToLocationIsAccessible(folder))
            {
                MessageBox.Show(this, "The compile folder \"" + folder + "\" cannot be written to. Choose another one in Compile Options.", "Compile", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return string.Empty;
            }
            string name = settings.SyncCompileNameWithProjectName || string.IsNullOrEmpty(settings.CompileFileName) ? file.ProjectName : settings.CompileFileName;
            string log = string.Empty;
            if (settings.CompileAirport)
            {
                // A split compile puts the airports in one file and the other objects in name_OBJ.
                var parts = settings.SplitCompile
                    ? new[] { Tuple.Create(name, Part(file, true)), Tuple.Create(name + "_OBJ", Part(file, false)) }.Where(p => p.Item2.Items.Count > 0)
                    : new[] { Tuple.Create(name, file) };
                foreach (var part in parts)
                {
                    log += part.Item2.CompileBgl(Paths.BglCompilerPath, folder, part.Item2.Code(FSEnvironment.TargetVersion, FileType.Bgl), part.Item1);
                    KeepXml(settings, folder, part.Item1);
                }
            }
            string groundObjects = string.Empty;
            if (settings.CompileGP && CompilerServices.ProjectHasCustomGpObjects())
                groundObjects = "; " + CompilerServices.CompileCustomGroundObjects(Path.Combine(folder, name + "_GP.bgl")).Message;
            bool failed = log.Contains("ERROR") || log.Contains("failed");
            ShowStatus((failed ? "Compile failed" : "Compiled to " + Path.Combine(folder, name + ".bgl")) + groundObjects);
            if (LogNeedsShowing(log))
                using (var display = new CompilerErrorDisplay(log)) DialogHelper.ShowDialog(this, display);
            return log;
        }

        private static SceneryFile Part(SceneryFile file, bool airports)
        {
            var part = new SceneryFile { ProjectName = file.ProjectName };
            part.Items.AddRange(file.Items.Where(i => (i is Airport) == airports));
            return part;
        }

        /// <summary>The compile leaves the XML beside the .bgl: it stays there, moves to the XML folder or goes.</summary>
        private static void KeepXml(ProjectSettings settings, string folder, string name)
        {
            string xml = Path.Combine(folder, name + ".xml"), keep = settings.XmlFolder;
            if (!File.Exists(xml) || (!string.IsNullOrEmpty(keep) && Path.GetFullPath(keep) == Path.GetFullPath(folder))) return;
            if (string.IsNullOrEmpty(keep)) { File.Delete(xml); return; }
            Directory.CreateDirectory(keep);
            string target = Path.Combine(keep, name + ".xml");
            if (File.Exists(target)) File.Delete(target);
            File.Move(xml, target);
        }
    }
}
