/*
 * Holds one project's compile options as public properties that XmlSerializer round-trips. Save
 * writes the whole object to a file. Load reads it back or, when no file exists, clones the
 * supplied defaults. XmlSerializer needs the parameterless constructor, which also sets the
 * starting values.
 */
using System;
using System.IO;
using System.Xml.Serialization;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.General.Enums;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>
    /// The compile and folder settings of one project, kept beside the program in its .apsf file
    /// (G.ProjectSettingsFilePath); G.DefaultProjectSettings gives a new project its values.
    /// </summary>
    [Serializable]
    public class ProjectSettings
    {
        /// <summary>
        /// Strings start empty rather than null, so the XML output writes them as empty elements
        /// instead of leaving them out.
        /// </summary>
        public ProjectSettings()
        {
            ProjectName = string.Empty;
            ProjectFolder = string.Empty;
            CompileFileName = string.Empty;
            CompileFolder = string.Empty;
            CustomCompileFolder = string.Empty;
            XmlFolder = string.Empty;
            CustomXmlFolder = string.Empty;
            CompileLocation = CompileLocation.WithProjectFile;
            SaveXmlAfterCompile = SaveXml.No;
            SyncCompileNameWithProjectName = true;
            CompileAirport = true;
            CompileGP = true;
            CompileTerrain = true;
            CompilePreLoad = true;
            CompileUnknownLibraryObjects = CheckState.NotSet;
            KeepRedundantCvxFile = CheckState.NotSet;
        }

        public string ProjectName { get; set; }
        public string ProjectFolder { get; set; }
        public string CompileFileName { get; set; }
        public string CompileFolder { get; set; }
        public string CustomCompileFolder { get; set; }
        public string XmlFolder { get; set; }
        public string CustomXmlFolder { get; set; }
        public CompileLocation CompileLocation { get; set; }
        public SaveXml SaveXmlAfterCompile { get; set; }
        public bool SyncCompileNameWithProjectName { get; set; }
        /// <summary>
        /// SplitCompile is not set here, so it starts false.
        /// </summary>
        public bool SplitCompile { get; set; }
        public bool CompileAirport { get; set; }
        public bool CompileGP { get; set; }
        public bool CompileTerrain { get; set; }
        public bool CompilePreLoad { get; set; }
        public CheckState CompileUnknownLibraryObjects { get; set; }
        public CheckState KeepRedundantCvxFile { get; set; }

        public void Save(string fileName)
        {
            // The folder is created first, because File.Create fails when it is missing.
            Directory.CreateDirectory(Path.GetDirectoryName(fileName));
            // File.Create truncates an existing file, so the old settings are replaced, not
            // merged.
            using (var stream = File.Create(fileName))
                new XmlSerializer(typeof(ProjectSettings)).Serialize(stream, this);
        }

        /// <summary>The settings saved in the file, or a copy of the defaults where there is none.</summary>
        public static ProjectSettings Load(string fileName, ProjectSettings defaults)
        {
            // Values missing from the file keep this class's constructor values, not those of
            // defaults, because XmlSerializer builds a fresh object.
            if (File.Exists(fileName))
            {
                using (var stream = File.OpenRead(fileName))
                    return (ProjectSettings)new XmlSerializer(typeof(ProjectSettings)).Deserialize(stream);
            }
            // MemberwiseClone gives a separate object, so assigning a property of the returned
            // copy leaves the defaults unchanged.
            var copy = (ProjectSettings)defaults.MemberwiseClone();
            return copy;
        }
    }
}
