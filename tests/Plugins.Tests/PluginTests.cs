using System;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using LanneDex;
using Microsoft.CSharp;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;
using Editor.Tests;
using Xunit;

namespace Plugins.Tests
{
    /// <summary>
    /// The plug-in host as the editor starts it: the three plug-ins from plugins/ beside the
    /// program, their lines in plugins.dat, their checks, their menu entries and what each
    /// entry's click does.
    /// </summary>
    [Collection("Editor")]
    public class PluginTests : IDisposable
    {
        private const string Statistics = "40c1634d-33c3-43a5-a731-7b10106e8465", Compile = "a7510065-07f0-4a5b-b7e1-c2c39aba0091",
            Addins = "5fffd0e5-17d5-41be-b596-b4cf78725845";
        private readonly EditorFixture editor;
        private MainEditor main;

        public PluginTests(EditorFixture editor)
        {
            this.editor = editor;
            File.Delete(MainEditor.PluginListPath);
            FSEnvironment.SceneryFile = null;
            FSEnvironment.CurrentAirport = null;
        }

        public void Dispose()
        {
            G.ProjectIsDirty = false;
            main?.Close();
        }

        private AvailablePlugin Plugin(string guid)
        {
            return main.AvailablePlugins.Single(p => p.GUID == guid);
        }

        private static string[] Entries(ToolStripMenuItem menu)
        {
            return menu.DropDownItems.OfType<ToolStripItem>().Select(i => i.Text).ToArray();
        }

        private ReturnArgs Click(string guid)
        {
            AvailablePlugin plugin = Plugin(guid);
            return main.RunPlugin(plugin, plugin.Instance.Menu[0]);
        }

        /// <summary>A saved project like the editor's: an airport with runways, a start, parking and taxiways, and a placed library object.</summary>
        private SceneryFile Project(bool save)
        {
            var file = new SceneryFile { ProjectName = "KPLG" };
            var airport = Add(file, new Airport { ICAO = "KPLG", AirportName = "Plugin Field", Latitude = 47.45, Longitude = -122.31 });
            Add(airport, new Runway { Length = 2500, Width = 45 }).Heading = 160;
            Add(airport, new Runway { Length = 1500, Width = 30 }).Heading = 90;
            Add(airport, new Start { RunwayNumber = RunwayNumber.RWY16, Heading = 160 });
            var parking = Add(airport, new TaxiParkingCollection());
            Add(parking, new TaxiwayParking { Index = 0, Number = 1 });
            Add(parking, new TaxiwayParking { Index = 1, Number = 2 });
            var names = Add(airport, new TaxiNameCollection());
            Add(names, new TaxiwayName { Index = 0, TaxiName = "A" });
            Add(Add(file, new SceneryObject { Type = SceneryObjectType.LibraryObject }), new LibraryObject { GUID = Guid.NewGuid() });
            if (save) file.Save(Path.Combine(Path.GetDirectoryName(editor.VersionFolder), "kplg.ad4"));
            FSEnvironment.SceneryFile = file;
            FSEnvironment.CurrentAirport = airport;
            return file;
        }

        private static IEnumerable<Control> All(Control control)
        {
            return control.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All(c)));
        }

        private static T Add<T>(SceneryBase parent, T item) where T : SceneryBase
        {
            item.Parent = parent;
            item.Position = new FSPoint(47.45, -122.31);
            parent.Items.Add(item);
            return item;
        }

        /// <summary>Plug-in types compiled into a DLL of their own, each from its name, host version, versions, Pro key and menu.</summary>
        private static string DropIn(params string[] plugins)
        {
            string folder = Path.Combine(Path.GetTempPath(), "plugins-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            string source = "using System; using System.Collections.Generic; using LanneDex; using WelnoVex.Flightsim.Scenery.SceneryFile; using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;\n" +
                string.Concat(plugins.Select((p, i) => string.Format(@"public class P{0} : IPlugin {{
  public event ProcessObjectDelegate ProcessObject; public Guid GUID {{ get; set; }} = new Guid(""00000000-0000-0000-0000-00000000000{0}"");
  public IPluginHost Host {{ get; set; }} public string Name {{ get; set; }} = ""P{0}""; public string Description {{ get; set; }} public string Author {{ get; set; }}
  public string Version {{ get; set; }} = ""1.0""; public string HostVersion {{ get; set; }} public bool Silent {{ get; set; }} public bool RequiresProKey {{ get; set; }}
  public SceneryFile SceneryFile {{ get; set; }} public List<PluginMenuItem> Menu {{ get; set; }} public FSVersionsSupported VersionsSupported {{ get; set; }}
  public P{0}() {{ {1} }}
  public void Initialize() {{ }} public bool CheckRegistered() {{ return true; }} public void Dispose() {{ }}
  public bool CheckHostVersion(Version h) {{ return h >= new Version(HostVersion); }}
  public ReturnArgs Execute(string f, SceneryFile s) {{ var o = Host.SelectedObject ?? new Windsock(); ProcessObject(o, Host.SelectedObject == null ? Result.Add : Result.Delete); return new ReturnArgs {{ ReturnCode = Result.NoAction, ReturnDescription = f }}; }}
}}
", i, p)));
            CompilerResults result = new CSharpCodeProvider().CompileAssemblyFromSource(new CompilerParameters(new[] { "System.dll",
                typeof(IPlugin).Assembly.Location, typeof(SceneryFile).Assembly.Location }, Path.Combine(folder, Path.GetFileName(folder) + ".dll")), source);
            Assert.False(result.Errors.HasErrors, string.Join("\n", result.Errors.Cast<CompilerError>()));
            return folder;
        }

        [Fact]
        public void TheEditorFindsThePluginsHooksThoseWhoseChecksPassAndSavesTheirLines()
        {
            main = new MainEditor();
            Assert.Equal(new[] { "Available Add-ins", "Extended Compile", "Project Statistics" }, main.AvailablePlugins.Select(p => p.ToString()).OrderBy(n => n));
            Assert.Contains("Extended Compile", Entries(main.Menu("&Plugins")));
            Assert.Contains("Project Statistics", Entries(main.Menu("&Help")));
            Assert.DoesNotContain("Available Add-ins", Entries(main.Menu("&File")));
            Assert.Equal("refused: not registered", main.PluginState(Plugin(Addins)));
            Assert.Equal(new[] { Statistics + ",True", Addins + ",True", Compile + ",True" }, File.ReadAllLines(MainEditor.PluginListPath).OrderBy(l => l));
        }

        [Fact]
        public void ASavedLineKeepsAPluginFromLoadingAtStartAndLinesOfMissingPluginsStay()
        {
            File.WriteAllLines(MainEditor.PluginListPath, new[] { Compile + ",False", "11111111-2222-3333-4444-555555555555,True" });
            main = new MainEditor();
            Assert.True(Plugin(Compile).Available);
            Assert.Equal("not loaded", main.PluginState(Plugin(Compile)));
            Assert.DoesNotContain("Extended Compile", Entries(main.Menu("&Plugins")));
            Assert.Contains("11111111-2222-3333-4444-555555555555,True", File.ReadAllLines(MainEditor.PluginListPath));
            Assert.Throws<FormatException>(() => new AvailablePlugin(Compile + ",yes"));
        }

        [Fact]
        public void PluginsFailingTheHostVersionTheTargetOrTheProKeyAreNotHooked()
        {
            main = new MainEditor();
            main.LoadPlugins(DropIn(
                "HostVersion = \"1.48.0\"; VersionsSupported = FSVersionsSupported.Both; Menu = new List<PluginMenuItem> { new PluginMenuItem { Name = \"New\", HostLocation = MenuLocation.Tools } };",
                "HostVersion = \"1.47.11\"; VersionsSupported = FSVersionsSupported.None;",
                "HostVersion = \"1.0.0\"; VersionsSupported = FSVersionsSupported.FS9; RequiresProKey = true;"));
            Assert.Equal(new Version(1, 47, 11, 0), main.Version());
            Assert.Equal(new[] { "refused: needs host version 1.48.0", "refused: does not support FSX", "refused: needs the Pro key" },
                Enumerable.Range(0, 3).Select(i => main.PluginState(Plugin("00000000-0000-0000-0000-00000000000" + i))));
            Assert.DoesNotContain("New", Entries(main.Menu("&Tools")));
        }

        [Fact]
        public void HookPutsEachItemAtItsIndexWithItsSubItemsAndAClickAddsOrDeletesTheObjectItSends()
        {
            Project(false);
            main = new MainEditor();
            main.Show();
            main.ShowAirport();
            main.LoadPlugins(DropIn("HostVersion = \"1.0.0\"; VersionsSupported = FSVersionsSupported.FSX; Menu = new List<PluginMenuItem> { " +
                "new PluginMenuItem { Name = \"Drop\", HostLocation = MenuLocation.Edit, Index = 1, MenuItems = new List<PluginMenuItem> { " +
                "new PluginMenuItem { Name = \"Sub\", Index = 7, IsChecked = true } } } };"));
            AvailablePlugin plugin = Plugin("00000000-0000-0000-0000-000000000000");
            var drop = (ToolStripMenuItem)main.Menu("&Edit").DropDownItems[1];
            Assert.Equal("Drop", drop.Text);
            var sub = (ToolStripMenuItem)drop.DropDownItems[0];
            Assert.True(sub.Checked);

            sub.PerformClick();
            SceneryBase added = FSEnvironment.SceneryFile.Items.Concat(FSEnvironment.CurrentAirport.Items).OfType<Windsock>().Single();
            Assert.NotNull(added.Tag);
            Assert.True(G.ProjectIsDirty);
            G.Selection.Click((WelnoVex.AirportDesignEditor.Shapes.SYRITIAShapeBase)added.Tag, false);
            Assert.Equal("7", main.RunPlugin(plugin, plugin.Instance.Menu[0].MenuItems[0]).ReturnDescription);
            Assert.False(added.Parent.Items.Contains(added));

            main.Hook(0, plugin);
            Assert.DoesNotContain("Drop", Entries(main.Menu("&Edit")));
        }

        [Fact]
        public void ProjectStatisticsCountsTheProjectAsksForASaveAndTellsWhenNoneIsOpen()
        {
            main = new MainEditor();
            string caption = null;
            EditorFixture.WhenShown<Form>(box => { caption = box.Text; box.Close(); });
            ReturnArgs none = Click(Statistics);
            Assert.Equal(Result.NoData, none.ReturnCode);
            Assert.Equal("No Project File Loaded", none.ReturnDescription);
            Assert.Equal("Project Statistics", caption);

            foreach (bool save in new[] { false, true })
            {
                SceneryFile file = Project(save);
                // A second airport's taxi groups add to the first one's.
                Add(Add(Add(file, new Airport { ICAO = "KPL2" }), new TaxiParkingCollection()), new TaxiwayParking { Index = 0, Number = 1 });
                string text = null;
                EditorFixture.WhenShown<Form>(form => { text = form.Controls["textBox1"].Text; form.Close(); });
                Assert.Equal(Result.NoAction, Click(Statistics).ReturnCode);
                if (!save) Assert.Equal("Please Save this project before checking statistics", text);
                else foreach (string line in new[] { "Total Count:        10", "Airports:           2", "Runways:            2", "Starts:             1",
                    "Parking Spots:      3", "Taxi Names:         1", "Library Objects:    1" })
                    Assert.Contains(line, text);
            }
        }

        [Fact]
        public void ExtendedCompileWritesTheSplitFilesAndShowsTheCompilerOutputOfEachWarning()
        {
            Project(true);
            main = new MainEditor();
            // Opened as the user opens it, so that its objects have their shapes on the map.
            main.OpenProject(Path.Combine(Path.GetDirectoryName(editor.VersionFolder), "kplg.ad4"));
            string folder = Path.Combine(Path.GetDirectoryName(editor.VersionFolder), "bgl");
            Directory.CreateDirectory(folder);
            var outputs = new List<string>();
            bool compiling = false, saving = false;
            var closer = new Timer { Interval = 50 };
            closer.Tick += (s, e) =>
            {
                foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToList())
                {
                    if (form is CompilerOutput) { outputs.Add(All(form).OfType<RichTextBox>().First().Text); form.Close(); }
                    else if (form.Text == "Extended Compile" && !compiling)
                    {
                        compiling = true;
                        ((ComboBox)form.Controls["splitOption"]).SelectedIndex = 3;
                        form.BeginInvoke((Action)((Button)form.Controls["compile"]).PerformClick);
                    }
                    else if (!saving && All(form).OfType<Button>().Any(b => b.Text == "Save"))
                    {
                        saving = true;
                        All(form).OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown).Text = Path.Combine(folder, "KPLG.bgl");
                        form.BeginInvoke((Action)All(form).OfType<Button>().First(b => b.Text == "Save").PerformClick);
                    }
                }
            };
            closer.Start();
            Assert.Equal(Result.NoAction, Click(Compile).ReturnCode);
            closer.Stop();
            foreach (string name in new[] { "KPLG", "KPLG_APR", "KPLG_SGN", "KPLG_APN", "KPLG_TXN", "KPLG_OBJ" })
                Assert.True(File.Exists(Path.Combine(folder, name + ".bgl")), name);
            Assert.Contains(outputs, o => o.Contains("WARNING") && o.Contains("KPLG_SGN"));
            Assert.Equal(3, new AMS.Profile.Ini(Path.Combine(Application.StartupPath, "plugins", "ECSettings.ini")).GetValue("PROJECT", "kplg", 0));
        }

        [Fact]
        public void AvailableAddinsListsThePluginsAndItsCheckHooksOrUnhooksOne()
        {
            main = new MainEditor();
            EditorFixture.WhenShown<AvailablePluginsDialog>(dialog =>
            {
                Assert.Equal(3, dialog.List.Items.Count);
                ListViewItem compile = dialog.List.Items.Cast<ListViewItem>().Single(i => i.Text == "Extended Compile");
                Assert.Equal("hooked", compile.SubItems[3].Text);
                compile.Checked = false;
                dialog.Close();
            });
            Assert.Equal(Result.Executed, Click(Addins).ReturnCode);
            Assert.DoesNotContain("Extended Compile", Entries(main.Menu("&Plugins")));
            Assert.Contains(Compile + ",False", File.ReadAllLines(MainEditor.PluginListPath));
        }
    }
}
