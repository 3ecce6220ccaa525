using System.IO;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.AirportDesignEditor
{
    /// <summary>
    /// The file priority analyser (Tools menu): the scenery files that hold an airport, opened
    /// from it as a project, or all loaded into the project (on top of the stock airport).
    /// </summary>
    public partial class MainEditor
    {
        private FilePriorityAnalyzerGUI priorityAnalyzer;

        partial void InitializeSceneryFiles()
        {
            Menu("&Tools").DropDownItems.Add("File &Priority Analyzer...", null, (s, e) => ShowFilePriorityAnalyzer());
        }

        /// <summary>Shows the analyser (one at a time) beside the window.</summary>
        public FilePriorityAnalyzerGUI ShowFilePriorityAnalyzer()
        {
            if (priorityAnalyzer == null)
            {
                priorityAnalyzer = new FilePriorityAnalyzerGUI();
                priorityAnalyzer.OpenBglFile += OpenBglProject;
                priorityAnalyzer.OpenStockAirport += e => e.Cancel = !OpenStockAirport(e.NameRecord.Icao, e.NameRecord.Name, e.NameRecord.FileData);
                priorityAnalyzer.LoadAllCompleted += result =>
                {
                    LoadProject(FSEnvironment.SceneryFile, G.ProjectLoadType);
                    G.ProjectIsDirty = true;
                };
                priorityAnalyzer.Closing += () => priorityAnalyzer = null;
                priorityAnalyzer.Show(this);
            }
            priorityAnalyzer.Activate();
            return priorityAnalyzer;
        }

        /// <summary>Opens a BGL file's airports and navaids as a new project; Save asks for its project file.</summary>
        public void OpenBglProject(string bglPath)
        {
            if (!ProjectMayBeDropped()) return;
            var file = new SceneryFile(bglPath, FileType.Bgl);
            file.Decompile(DecompileType.Full);
            file.Filename = null;
            G.CurrentProjectSettings = ProjectSettings.Load(string.Empty, G.DefaultProjectSettings);
            LoadProject(file, ProjectLoadType.FromBgl);
        }

        /// <summary>
        /// Makes the stock airport the project: the airport read from its stock BGL file, or, where
        /// that file is not there, the open project when it is that airport, else a bare airport.
        /// False when the user cancels at the save question and keeps the open project.
        /// </summary>
        public bool OpenStockAirport(string icao, string name, FileInfo stockFile)
        {
            Airport airport = null;
            if (stockFile != null && stockFile.Exists)
            {
                var stock = new SceneryFile(stockFile.FullName, FileType.Bgl);
                stock.Decompile(DecompileType.Full);
                airport = stock.GetSingleAirport(icao);
            }
            if (airport == null && FSEnvironment.CurrentAirport != null && FSEnvironment.CurrentAirport.ICAO == icao) return true;
            if (!ProjectMayBeDropped()) return false;
            var file = new SceneryFile { ProjectName = icao };
            airport = airport ?? new Airport { ICAO = icao, AirportName = name };
            airport.AirportIsStock = true;
            airport.Parent = file;
            file.Items.Add(airport);
            G.CurrentProjectSettings = ProjectSettings.Load(string.Empty, G.DefaultProjectSettings);
            LoadProject(file, ProjectLoadType.FromStock);
            return true;
        }
    }
}
