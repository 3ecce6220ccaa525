using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;
using Editor.Tests;
using Xunit;

namespace SceneryFiles.Tests
{
    /// <summary>
    /// The file priority analyser as the Tools menu opens it, on a simulator folder whose
    /// scenery.cfg lists the pre-load and a stock area and three add-on areas (one inactive, one
    /// missing), holding BGL files that the compiler stand-in made from projects.
    /// </summary>
    [Collection("Editor")]
    public partial class SceneryFilesTests : IDisposable
    {
        private static string template;
        private static readonly Guid Hangar = Guid.NewGuid();
        private readonly EditorFixture editor;
        private readonly string sim;
        private readonly MainEditor main = new MainEditor();
        private readonly FilePriorityAnalyzerGUI form;
        private readonly Timer answerer = new Timer { Interval = 50 };
        private readonly List<string> messages = new List<string>();
        private DialogResult answer = DialogResult.OK;

        public SceneryFilesTests(EditorFixture editor)
        {
            this.editor = editor;
            sim = Path.Combine(Path.GetTempPath(), "fpa-tests-" + Guid.NewGuid().ToString("N"));
            CopyFolder(template ?? (template = MakeTemplate()), sim);
            File.WriteAllText(Path.Combine(sim, "scenery.cfg"), string.Join(Environment.NewLine,
                "[General]", "Title=FS World", "Local=Scenery\\Ignored",
                "[Area.001]", "Title=Default Terrain", "Local=Scenery\\World", "Layer=1", "Active=TRUE",
                "[Area.002]", "Local=Scenery\\0501", "Layer=2", "Active=TRUE",
                "[Area.003]", "Local=Addon Scenery\\Low", "Layer=3", "Active=TRUE",
                "[Area.004]", "Local=" + Path.Combine(sim, "Addon Scenery", "Off"), "Layer=4", "Active=FALSE",
                " [Area.005] ", " Local = Addon Scenery\\High ", "Layer=5", "Active=true",
                "[Area.006]", "Local=Addon Scenery\\Gone", "Layer=6", "Active=TRUE"));
            FSEnvironment.SceneryConfigPath = sim;
            FSGlobal.StockAirportList["KFPA"] = new FSNameRecord("KFPA|Stock Field|" + Path.Combine(sim, "Scenery", "0501", "scenery", "apx_kfpa.bgl"));
            // Each message box is answered as the test sets, and its caption kept.
            answerer.Tick += (s, e) =>
            {
                foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.GetType().Name == "MessageBoxForm").ToList())
                {
                    messages.Add(box.Text);
                    box.DialogResult = answer;
                }
            };
            answerer.Start();
            main.Show();
            main.Menu("&Tools").DropDownItems.Cast<ToolStripItem>().Single(i => i.Text == "File &Priority Analyzer...").PerformClick();
            form = Application.OpenForms.OfType<FilePriorityAnalyzerGUI>().Single();
        }

        public void Dispose()
        {
            answerer.Dispose();
            form.Close();
            G.ProjectIsDirty = false;
            main.Close();
        }

        /// <summary>The compiled files: the airport KFPA in each area (a runway heading each), KSEA beside it.</summary>
        private string MakeTemplate()
        {
            string folder = Path.Combine(Path.GetTempPath(), "fpa-template-" + Guid.NewGuid().ToString("N"));
            Compile(folder, "Scenery\\World", "kfpa_alt", "KFPA", "Pre-load", 100);
            Compile(folder, "Scenery\\0501", "apx_kfpa", "KFPA", "Stock Field", 130);
            Compile(folder, "Addon Scenery\\Low", "kfpa_low", "KFPA", "Low Field", 140);
            Compile(folder, "Addon Scenery\\Low", "ksea", "KSEA", "Seattle", 160);
            Compile(folder, "Addon Scenery\\Off", "kfpa_off", "KFPA", "Off Field", 40);
            Compile(folder, "Addon Scenery\\High", "kfpa_high", "KFPA", "High Field", 180, true);
            // A file of placed objects only, beside the airport.
            var objects = new SceneryFile { ProjectName = "kfpa_objects" };
            var placed = new SceneryObject { Parent = objects, Position = new FSPoint(47.531, -122.302), Heading = 45 };
            placed.Items.Add(new LibraryObject { GUID = Hangar, Scale = 2, Parent = placed });
            objects.Items.Add(placed);
            string high = Path.Combine(folder, "Addon Scenery", "High", "scenery");
            objects.CompileBgl(Path.Combine(editor.VersionFolder, "bglcomp.exe"), high, objects.Code(FSVersion.FSX, FileType.Bgl), "kfpa_objects");
            return folder;
        }

        private SceneryFile Compile(string root, string area, string name, string icao, string airportName, double heading, bool withVor = false, string otherFirst = null)
        {
            var file = new SceneryFile { ProjectName = name };
            if (otherFirst != null)
                file.Items.Add(new Airport { ICAO = otherFirst, AirportName = otherFirst, Altitude = 6, RegionID = "K1", Parent = file, Position = new FSPoint(47.53, -122.302) });
            var airport = new Airport { ICAO = icao, AirportName = airportName, Altitude = 6, RegionID = "K1", Parent = file, Position = new FSPoint(47.53, -122.302) };
            file.Items.Add(airport);
            var runway = new Runway { Length = 2000, Width = 45, RunwaySurface = RunwaySurface.Asphalt, Parent = airport, Position = new FSPoint(47.53, -122.302) };
            runway.Heading = heading;
            airport.Items.Add(runway);
            if (withVor)
                file.Items.Add(new Vor { Ident = "FPA", Frequency = 116.8, VorName = "Field VOR", VorType = VorType.HIGH, Range = 50000, Parent = file, Position = new FSPoint(47.54, -122.31) });
            string folder = Path.Combine(root, area.Replace('\\', Path.DirectorySeparatorChar), "scenery");
            file.CompileBgl(Path.Combine(editor.VersionFolder, "bglcomp.exe"), folder, file.Code(FSVersion.FSX, FileType.Bgl), name);
            File.Delete(Path.Combine(folder, name + ".xml"));
            Assert.True(File.Exists(Path.Combine(folder, name + ".bgl")), File.ReadAllText(Path.Combine(folder, name + ".log")));
            return file;
        }

        /// <summary>
        /// Compiles into the High area the airport KFPA with only a delete record that deletes all
        /// runways, and an exclusion rectangle of all objects over the airport.
        /// </summary>
        private void CompileDelete()
        {
            var file = new SceneryFile { ProjectName = "kfpa_a_delete" };
            var airport = new Airport { ICAO = "KFPA", Parent = file, Position = new FSPoint(47.53, -122.302) };
            airport.Items.Add(new AirportDelete { DeleteRunways = true, Parent = airport });
            file.Items.Add(airport);
            file.Items.Add(new ExclusionRectangle { Parent = file, Position = new FSPoint(47.53, -122.3), ExcludeWidth = 1500, ExcludeHeight = 2222, ExcludeAll = true });
            file.CompileBgl(Path.Combine(editor.VersionFolder, "bglcomp.exe"), Path.GetDirectoryName(Area("High", "x")), file.Code(FSVersion.FSX, FileType.Bgl), file.ProjectName);
            File.Delete(Area("High", "kfpa_a_delete.xml"));
        }

        private static void CopyFolder(string from, string to)
        {
            Directory.CreateDirectory(to);
            foreach (string file in Directory.GetFiles(from).Where(f => f.EndsWith(".bgl")))
                File.Copy(file, Path.Combine(to, Path.GetFileName(file)));
            foreach (string folder in Directory.GetDirectories(from))
                CopyFolder(folder, Path.Combine(to, Path.GetFileName(folder)));
        }

        private T Control<T>(string name) where T : Control
        {
            return (T)form.Controls.Find(name, true).Single();
        }

        private void Click(string button)
        {
            Control<Button>(button).PerformClick();
        }

        /// <summary>Scans for KFPA with the include options given; the rows as "layer|active|file|enabled|stock|load all".</summary>
        private List<string> Scan(bool inactive = false, bool stock = false, bool preLoad = false, bool objects = false, string ident = "KFPA")
        {
            Control<CheckBox>("includeSceneryObjectFiles").Checked = objects;
            Control<TextBox>("identToFind").Text = ident;
            Control<CheckBox>("includeInActiveSceneryAreas").Checked = inactive;
            Control<CheckBox>("includeStockFolders").Checked = stock;
            Control<CheckBox>("includePreLoadFiles").Checked = preLoad;
            Click("scanButton");
            return Rows();
        }

        private List<string> Rows()
        {
            return Control<ListView>("resultsListView").Items.Cast<ListViewItem>().Select(i =>
                string.Join("|", new[] { 0, 1, 3, 4, 5, 7 }.Select(c => i.SubItems[c].Text.Trim()))).ToList();
        }

        private void Select(string fileName)
        {
            ListView list = Control<ListView>("resultsListView");
            list.SelectedItems.Clear();
            list.Items.Cast<ListViewItem>().Single(i => i.SubItems[3].Text == fileName).Selected = true;
        }

        private string Area(string area, string file)
        {
            return Path.Combine(sim, "Addon Scenery", area, "scenery", file);
        }

        [Fact]
        public void ScanListsTheFilesHoldingTheAirportHighestLayerFirstWithTheIncludeOptions()
        {
            // The ident may be typed in lower case.
            Assert.Equal(new[] { "0005|Yes|kfpa_high.bgl|Yes|No|Yes", "0003|Yes|kfpa_low.bgl|Yes|No|Yes" }, Scan(ident: "kfpa"));
            // The missing area's folder is reported, and the scan goes on.
            Assert.Equal(new[] { "Airport Stock Folder" }, messages);
            Assert.Equal(new[] { "0005|Yes|kfpa_high.bgl|Yes|No|Yes", "0004|No|kfpa_off.bgl|Yes|No|Yes", "0003|Yes|kfpa_low.bgl|Yes|No|Yes",
                "0002|Yes|apx_kfpa.bgl|Yes|Yes|No", "0001|Yes|kfpa_alt.bgl|Yes|Yes|No" }, Scan(true, true, true));
            Assert.Equal(new[] { "0003", "0002" }, Scan(false, true).Select(r => r.Substring(0, 4)).Skip(1));

            // Without scenery.cfg the scan fails with the reason and keeps the list.
            FSEnvironment.SceneryConfigPath = Path.Combine(sim, "none");
            messages.Clear();
            Assert.Equal(3, Scan().Count);
            Assert.Equal(new[] { "Error" }, messages);
        }

        [Fact]
        public void OpenReadsTheCompiledFileIntoTheEditorAndDrawsItsAirport()
        {
            Scan();
            Select("kfpa_high.bgl");
            Click("openButton");
            Airport airport = FSEnvironment.CurrentAirport;
            Assert.Equal(new object[] { "KFPA", "High Field", "K1", ProjectLoadType.FromBgl }, new object[] { airport.ICAO, airport.AirportName, airport.RegionID, G.ProjectLoadType });
            Assert.Equal(47.53, airport.Latitude, 6);
            Assert.Equal(180, airport.Items.OfType<Runway>().Single().Heading, 3);
            Assert.Equal("Field VOR", FSEnvironment.SceneryFile.Items.OfType<Vor>().Single().VorName);
            Assert.Null(FSEnvironment.SceneryFile.Filename);
            var shape = (SYRITIAShapeBase)airport.Items.OfType<Runway>().Single().Tag;
            Assert.Contains(shape, G.Layers.GetLayer(shape).AllNodes.Cast<object>());
        }

        [Fact]
        public void DisableEnableRenameAndDeleteActOnTheFile()
        {
            Scan();
            Select("kfpa_low.bgl");
            answer = DialogResult.Cancel;
            Click("disableFileButton");
            Assert.True(File.Exists(Area("Low", "kfpa_low.bgl")));
            answer = DialogResult.OK;
            Click("disableFileButton");
            Assert.False(File.Exists(Area("Low", "kfpa_low.bgl")));
            Assert.Equal("0003|Yes|kfpa_low.adedis|No|No|Yes", Rows()[1]);

            // A disabled copy already there stops the disable, with a message.
            File.Copy(Area("Low", "kfpa_low.adedis"), Area("High", "kfpa_high.adedis"));
            Select("kfpa_high.bgl");
            messages.Clear();
            Click("disableFileButton");
            Assert.Equal(new[] { "Rename File", "File Operation Failed" }, messages.Where(m => m != "Airport Stock Folder"));
            File.Delete(Area("High", "kfpa_high.adedis"));

            Select("kfpa_low.adedis");
            Assert.False(Control<Button>("disableFileButton").Enabled);
            Click("enableFileButton");
            Assert.True(File.Exists(Area("Low", "kfpa_low.bgl")));

            Select("kfpa_low.bgl");
            // A key in the name box turns on Rename, as typing the name does.
            Control<TextBox>("name").Text = "kfpa_renamed";
            typeof(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(Control<TextBox>("name"), new object[] { new KeyEventArgs(Keys.D) });
            Click("renameFileButton");
            Assert.True(File.Exists(Area("Low", "kfpa_renamed.bgl")));
            Assert.Equal("0003|Yes|kfpa_renamed.bgl|Yes|No|Yes", Rows()[1]);

            Select("kfpa_renamed.bgl");
            Click("deleteFileButton");
            Assert.False(File.Exists(Area("Low", "kfpa_renamed.bgl")));
            Assert.Equal(new[] { "kfpa_high.bgl" }, Rows().Select(r => r.Split('|')[2]));
        }

        [Fact]
        public void LoadAllMergesTheActiveFilesIntoTheStockAirport()
        {
            // A file that holds another airport ahead of this one (runway 200) is merged as well.
            Compile(sim, "Addon Scenery\\High", "kfpa_two", "KFPA", "Two Field", 200, otherFirst: "KSEA");
            // With the airport open, the files of scenery objects about it are listed too.
            Scan();
            Select("kfpa_high.bgl");
            Click("openButton");
            Assert.Contains("0005|Yes|kfpa_objects.bgl|Yes|No|Yes", Scan(true, true, true, true));
            Select("kfpa_low.bgl");
            Control<CheckBox>("includeInLoadAll").Checked = false;
            Assert.Contains("0003|Yes|kfpa_low.bgl|Yes|No|No", Rows());
            Click("loadAllButton");
            Airport airport = FSEnvironment.CurrentAirport;
            // The stock airport, then the active, enabled files marked for Load All above layer 1.
            Assert.Equal(new object[] { "Stock Field", true, ProjectLoadType.FromStock }, new object[] { airport.AirportName, airport.AirportIsStock, G.ProjectLoadType });
            Assert.Equal(new[] { 130.0, 180.0, 200.0 }, airport.Items.OfType<Runway>().Select(r => Math.Round(r.Heading)).OrderBy(h => h));
            Assert.Equal("Field VOR", FSEnvironment.SceneryFile.Items.OfType<Vor>().Single().VorName);
            Assert.True(G.ProjectIsDirty);
            Assert.All(airport.Items.OfType<Runway>(), r => Assert.NotNull(r.Tag));
            SceneryObject hangar = FSEnvironment.SceneryFile.Items.OfType<SceneryObject>().Single(o => o.Type == SceneryObjectType.LibraryObject);
            Assert.Equal(new object[] { Hangar, 2.0, 45.0 }, new object[] { hangar.Items.OfType<LibraryObject>().Single().GUID, hangar.Items.OfType<LibraryObject>().Single().Scale, hangar.Heading });
            Assert.Equal(47.531, hangar.Position.Latitude.Decimal, 5);
            Assert.NotNull(hangar.Tag);
        }

        /// <summary>OK on Load All's own question, then Cancel on the save question of the edited project: it stays as it was and nothing is merged.</summary>
        [Fact]
        public void LoadAllCancelledAtTheSaveQuestionLeavesTheProject()
        {
            var project = new SceneryFile { ProjectName = "KOLD" };
            project.Items.Add(new Airport { ICAO = "KOLD", AirportName = "Old Field", Parent = project, Position = new FSPoint(47.53, -122.302) });
            string file = Path.Combine(sim, "kold.ad4");
            project.Save(file);
            main.OpenProject(file);
            G.ProjectIsDirty = true;
            Scan(false, false, false, true);
            answerer.Tick += (s, e) => { if (messages.Contains("Load All Files")) answer = DialogResult.Cancel; };
            Click("loadAllButton");
            Assert.Equal(new[] { "Load All Files", main.Text }, messages.Where(m => m != "Airport Stock Folder"));
            Assert.True(main.SaveProject(false));
            SceneryFile saved = SceneryFile.Open(file);
            Assert.Equal(new[] { "KOLD" }, saved.Items.OfType<Airport>().Select(a => a.ICAO));
            Assert.Empty(saved.Items.OfType<Vor>());
        }

        [Fact]
        public void LoadAllAppliesTheDeleteRecordAndExclusionOfAHigherFile()
        {
            CompileDelete();
            Scan();
            Select("kfpa_high.bgl");
            Click("openButton");
            Scan(false, false, false, true);
            Click("loadAllButton");
            // Applied after the objects and the high file of its layer, before nothing: no runway and no placed object stays.
            Assert.Empty(FSEnvironment.CurrentAirport.Items.OfType<Runway>());
            Assert.True(FSEnvironment.CurrentAirport.DeleteAirport.DeleteRunways);
            Assert.DoesNotContain(FSEnvironment.SceneryFile.Items, o => o.Type == SceneryObjectType.LibraryObject);
            Assert.InRange(FSEnvironment.SceneryFile.Items.OfType<ExclusionRectangle>().Single().ExcludeWidth, 1490, 1510);
        }
    }
}
