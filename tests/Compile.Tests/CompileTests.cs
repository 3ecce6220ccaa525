using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using Editor.Tests;
using Xunit;

namespace Compile.Tests
{
    /// <summary>
    /// Classes in the "Editor" collection share one EditorFixture and are not run in parallel,
    /// which matters because Load and the editor work through static state.
    /// </summary>
    [Collection("Editor")]
    public class CompileTests
    {
        /// <summary>
        /// Supplies VersionFolder, where the tests find bglcomp.exe.
        /// </summary>
        private readonly EditorFixture editor;

        public CompileTests(EditorFixture editor)
        {
            this.editor = editor;
        }

        /// <summary>
        /// Returns the item with its own type so calls can nest, as in Add(Add(ap, new Apron()),
        /// ...). Without a position every item sits on the airport's point, 47.45, -122.31.
        /// </summary>
        private static T Add<T>(SceneryBase parent, T item, double lat = 47.45, double lon = -122.31) where T : SceneryBase
        {
            item.Parent = parent;
            item.Position = new WelnoVex.Flightsim.Types.FSPoint(lat, lon);
            parent.Items.Add(item);
            return item;
        }

        /// <summary>
        /// Latitude rises 0.001 per vertex and longitude alternates between -122.31 and -122.309,
        /// so three vertices do not fall on one line. With count 3 they are (47.45, -122.31),
        /// (47.451, -122.309) and (47.452, -122.31), the latitudes read back from the apron in the
        /// taxiway test.
        /// </summary>
        private static void Vertices(SceneryBase shape, int count)
        {
            for (int i = 0; i < count; i++) Add(shape, new Vertex(), 47.45 + 0.001 * i, -122.31 + 0.001 * (i % 2));
        }

        /// <summary>A project with one object of each kind the compiler builds, one skipped object and one custom ground polygon.</summary>
        private static SceneryFile Sample()
        {
            // The project name becomes the output names ktst.bgl, ktst.xml and ktst_OBJ.bgl that
            // the tests look for.
            var file = new SceneryFile { ProjectName = "ktst" };
            var ap = Add(file, new Airport { ICAO = "KTST", AirportName = "Test Field", Altitude = 132.5, MagVar = -15.5, RegionID = "K1" });
            var rwy = Add(ap, new Runway { Length = 2500, Width = 45, RunwaySurface = RunwaySurface.Concrete });
            rwy.Heading = 160;
            rwy.PrimaryRunwayDesignator = RunwayDesignator.Left;
            // An ILS is a NAV Vor placed under its runway. With Glideslope and Dme set, Code
            // writes an Ils element holding GlideSlope and Dme.
            var ils = Add(rwy, new Vor { VorType = VorType.NAV, Ident = "ITST", Frequency = 110.3, Heading = 160, VorName = "TEST 17L" });
            ils.Glideslope = new GlideSlope();
            ils.Dme = new DME();
            Add(ap, new Start { RunwayNumber = RunwayNumber.RWY17, RunwayDesignator = RunwayDesignator.Left, Heading = 160 });
            Add(ap, new Com { ComType = ComType.TOWER, ComName = "Test Tower", Frequency = 118.3 });
            Add(ap, new Helipad());
            Vertices(Add(ap, new Apron()), 3);
            Vertices(Add(Add(ap, new ApronEdgeLightCollection()), new EdgeLights()), 2);
            // Points, parking, names and paths all go in this one collection. Read back from the
            // BGL they come apart into separate point, parking, name and path collections.
            var points = Add(ap, new TaxiPathCollection());
            Add(points, new TaxiwayPoint { Index = 0 });
            Add(points, new TaxiwayPoint { Index = 1 });
            // Parking number 3 is the one the Jetway below refers to through ParkingNumber.
            Add(points, new TaxiwayParking { Index = 0, ParkingType = ParkingType.GATE_Medium, ParkingName = ParkingName.Gate_A, Number = 3 });
            Add(points, new TaxiwayName { Index = 1, TaxiName = "A" });
            // PathStart and PathEnd are point indices, and TaxiNameIndex 1 is the TaxiwayName with
            // Index 1. It is written as name="1" and read back as "0-1 Taxi 1 20".
            Add(points, new TaxiwayPath { PathStart = 0, PathEnd = 1, TaxiNameIndex = 1 });
            // On this Parking path the end 0 reads back against parking index 0, giving "1-0
            // Parking 0 20".
            Add(points, new TaxiwayPath { PathStart = 1, PathEnd = 0, PathType = TaxiPathType.Parking });
            Add(ap, new TaxiwaySign { Label = "l17L" });
            Add(ap, new Tower());
            // The windsock is added straight to the airport, yet the XML holds it as a
            // SceneryObject element with a Windsock child. That is the sixth SceneryObject the
            // dialog test counts.
            Add(ap, new Windsock { PoleColor = "255,255,255" });
            Vertices(Add(ap, new Fence(SceneryObjectType.FenceBlast)), 2);
            Add(ap, new Jetway { ParkingNumber = 3 });
            // Gives Code an approach leg, a missed-approach leg and a transition with its own leg.
            // These come out as ApproachLegs, MissedApproachLegs and a Transition holding
            // TransitionLegs.
            var app = Add(ap, new Approach { RunwayNumber = RunwayNumber.RWY17, FixIdent = "CF17" });
            Add(app, new Leg { FixIdent = "CF17" });
            Add(app, new Leg(SceneryObjectType.MissedLeg) { FixIdent = "MA17" });
            Add(Add(app, new Transition { FixIdent = "IAF1" }), new Leg(SceneryObjectType.TRANSITIONLEG));
            Add(ap, new Services { JETA = FuelAvailability.YES });
            Add(ap, new AirportDelete { DeleteRunways = true });
            // This is the only object marked SkipCompile, so only the MIDDLE marker added to the
            // file below reaches the XML and the BGL.
            Add(ap, new Marker { Ident = "OM", MarkerType = MarkerType.OUTER, Heading = 160 }).SkipCompile = true;
            Add(file, new Vor { Ident = "TST", Frequency = 113.5, VorName = "Test VOR", VorType = VorType.HIGH, Range = 50000 }, 47.5, -122.2);
            Add(file, new Ndb { Ident = "TS", Frequency = 344, NdbName = "Test NDB" });
            Add(file, new Marker { Ident = "OM", MarkerType = MarkerType.MIDDLE, Heading = 160 });
            Add(file, new Waypoint { WaypointIdent = "TSTWP", Region = "K1" });
            // Each of the five contents gets its own SceneryObject wrapper. With the windsock that
            // makes the six SceneryObject elements counted in the XML.
            foreach (SceneryBase content in new SceneryBase[] { new LibraryObject { GUID = Guid.NewGuid() }, new Effect { EffectName = "fx_beacon" }, new RidgeRoofBuilding(), new Trigger(), new Beacon() })
                Add(Add(file, new SceneryObject()), content);
            Add(file, new ExclusionRectangle { ExcludeWidth = 100, ExcludeHeight = 100, ExcludeAll = true });
            // The schema check lists no top-level element for this polygon, and Load sets
            // CompileGP to false.
            Vertices(Add(file, new CustomGroundPoly()), 3);
            return file;
        }

        /// <summary>
        /// First() throws if the file has no Airport. Compiling goes to the given folder. With the
        /// default WithBglFile the XML is written next to the BGL, and "xml" under the folder is
        /// used only with ToCustomFolder.
        /// </summary>
        private void Load(SceneryFile file, string folder, SaveXml saveXml = SaveXml.WithBglFile)
        {
            FSEnvironment.SceneryFile = file;
            FSEnvironment.CurrentAirport = file.Items.OfType<Airport>().First();
            G.CurrentProjectSettings = new ProjectSettings { ProjectName = file.ProjectName, CompileLocation = CompileLocation.ToCustomFolder, CustomCompileFolder = folder,
                SaveXmlAfterCompile = saveXml, CustomXmlFolder = Path.Combine(folder, "xml"), CompileGP = false };
        }

        private static string NewFolder()
        {
            // The "N" form is 32 hex digits without hyphens, so every call gets its own folder and
            // outputs from different tests never meet.
            string folder = Path.Combine(Path.GetTempPath(), "compile-tests-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            return folder;
        }

        [Fact]
        public void CompileDialogCompilesTheProjectIntoTheChosenFolderAndTheBglReadsBack()
        {
            string folder = NewFolder();
            Load(Sample(), folder);
            // Registered before the dialog is opened, so its 50 ms timer is already polling when
            // the dialog shows and can press compile on it.
            EditorFixture.WhenShown<ProjectPropertiesCompileOptions>(dialog => ((Button)dialog.Controls.Find("compileButton", true)[0]).PerformClick());
            new MainEditor().ShowCompileDialog();

            var xml = XDocument.Load(Path.Combine(folder, "ktst.xml"));
            // Five wrapped contents plus the windsock make 6.
            Assert.Equal(6, xml.Root.Elements("SceneryObject").Count());
            var bgl = new SceneryFile(Path.Combine(folder, "ktst.bgl"), FileType.FSX);
            bgl.Decompile(DecompileType.Full);
            var ap = bgl.GetSingleAirport("KTST");
            Assert.Equal("Test Field", ap.AirportName);
            // Compared to 6 decimal places, since positions come back from the BGL's own encoding
            // rather than exactly.
            Assert.Equal(47.45, ap.Latitude, 6);
            Assert.Equal(-122.31, ap.Longitude, 6);
            Assert.Equal(132.5, ap.Altitude, 3);
            Assert.Equal(-15.5, ap.MagVar, 3);
            var rwy = ap.Items.OfType<Runway>().Single();
            Assert.Equal("18L/36R", rwy.RunwayName);
            Assert.Equal(new[] { 160.0, 2500, 45 }, new[] { rwy.Heading, rwy.Length, rwy.Width });
            Assert.Equal(RunwaySurface.Concrete, rwy.RunwaySurface);
            var vors = bgl.Items.OfType<Vor>().ToList();
            Assert.Equal(VorType.NAV, vors.Single(v => v.Ident == "ITST").VorType);
            // Read back from the GlideSlope that Sample attached to the ILS.
            Assert.True(vors.Single(v => v.Ident == "ITST").GlideslopePresent);
            var vor = vors.Single(v => v.Ident == "TST");
            Assert.Equal(new object[] { VorType.HIGH, 113.5, 50000.0, "Test VOR" }, new object[] { vor.VorType, vor.Frequency, vor.Range, vor.VorName });
            var ndb = bgl.Items.OfType<Ndb>().Single();
            Assert.Equal(new object[] { "TS", 344.0, "Test NDB" }, new object[] { ndb.Ident, ndb.Frequency, ndb.NdbName });
            var marker = bgl.Items.OfType<Marker>().Single();
            // The single marker is the MIDDLE one; the OUTER one was skipped.
            Assert.Equal(new object[] { "OM", MarkerType.MIDDLE, 160.0 }, new object[] { marker.Ident, marker.MarkerType, marker.Heading });
            var wpt = bgl.Items.OfType<Waypoint>().Single();
            // Sample sets no waypoint type, yet it reads back as NAMED.
            Assert.Equal(new object[] { "TSTWP", "K1", WaypointType.NAMED }, new object[] { wpt.WaypointIdent, wpt.Region, wpt.WaypointType });
        }

        [Fact]
        public void TaxiwayNetworkApronDeleteAndExclusionReadBackFromTheBgl()
        {
            string folder = NewFolder();
            var file = Sample();
            var network = file.Items.OfType<Airport>().First().Items.OfType<TaxiPathCollection>().First();
            // Index 3 leaves a gap after 0 and 1. The read-back list 0, 1, 3 shows indices are
            // kept as given, not renumbered.
            Add(network, new TaxiwayPoint { Index = 3, PointType = TaxiwayPointType.HoldShort }, 47.452, -122.312);
            Add(network, new TaxiwayPath { PathStart = 3, PathEnd = 1, TaxiNameIndex = 1, Width = 15 });
            // Compiles Code's XML straight into "net.bgl", without the editor's settings or
            // dialog.
            string log = file.CompileBgl(Path.Combine(editor.VersionFolder, "bglcomp.exe"), folder, file.Code(FSVersion.FSX, FileType.Bgl), "net");
            Assert.DoesNotContain("ERROR", log);
            var bgl = new SceneryFile(Path.Combine(folder, "net.bgl"), FileType.FSX);
            bgl.Decompile(DecompileType.Full);
            var ap = bgl.GetSingleAirport("KTST");
            var points = ap.Items.Single(i => i.Type == SceneryObjectType.TaxiwayPointCollection).Items.Cast<TaxiwayPoint>().ToList();
            Assert.Equal(new[] { 0, 1, 3 }, points.Select(p => p.Index));
            Assert.Equal(new object[] { TaxiwayPointType.HoldShort, 47.452, -122.312 }, new object[] { points[2].PointType, Math.Round(points[2].Position.Latitude.Decimal, 6), Math.Round(points[2].Position.Longitude.Decimal, 6) });
            var parking = ap.Items.OfType<TaxiParkingCollection>().Single().Items.Cast<TaxiwayParking>().Single();
            // Radius was never set in Sample but reads back as 10.0.
            Assert.Equal(new object[] { 0, ParkingType.GATE_Medium, ParkingName.Gate_A, 3, 10.0 }, new object[] { parking.Index, parking.ParkingType, parking.ParkingName, parking.Number, parking.Radius });
            Assert.Equal("1 A", string.Join(";", ap.Items.OfType<TaxiNameCollection>().Single().Items.Cast<TaxiwayName>().Select(n => n.Index + " " + n.TaxiName)));
            // Paths given no width read back as 20. The added path keeps its 15.
            Assert.Equal(new[] { "0-1 Taxi 1 20", "1-0 Parking 0 20", "3-1 Taxi 1 15" },
                ap.Items.OfType<TaxiPathCollection>().Single().Items.Cast<TaxiwayPath>().Select(p => $"{p.PathStart}-{p.PathEnd} {p.PathType} {p.TaxiNameIndex} {p.Width}"));
            var apron = ap.Items.OfType<Apron>().Single();
            Assert.Equal(new[] { 47.45, 47.451, 47.452 }, apron.Items.Select(v => Math.Round(v.Position.Latitude.Decimal, 6)));
            // The apron's surface was never set and reads back as Asphalt.
            Assert.Equal(RunwaySurface.Asphalt, apron.Surface);
            Assert.Equal(new[] { true, false }, new[] { ap.DeleteAirport.DeleteRunways, ap.DeleteAirport.DeleteTaxiways });
            var exclusion = bgl.Items.OfType<ExclusionRectangle>().Single();
            // The exclusion centre is compared at 5 decimals, and its width is allowed a range,
            // because the BGL does not return 100 exactly.
            Assert.Equal(new object[] { true, false, 47.45, -122.31 }, new object[] { exclusion.ExcludeAll, exclusion.ExcludeBeacons,
                Math.Round(exclusion.Position.Latitude.Decimal, 5), Math.Round(exclusion.Position.Longitude.Decimal, 5) });
            Assert.InRange(exclusion.ExcludeWidth, 99, 101);
            // Opened in the editor, the network and the apron are drawn on the map.
            new MainEditor().OpenBglProject(Path.Combine(folder, "net.bgl"));
            var drawn = FSEnvironment.CurrentAirport.Items.Where(i => i.Type == SceneryObjectType.TaxiwayPointCollection || i is TaxiParkingCollection || i is TaxiPathCollection)
                .SelectMany(c => c.Items).Concat(FSEnvironment.CurrentAirport.Items.OfType<Apron>()).ToList();
            // Three points, one parking, three paths and the apron make 8. A non-null Tag shows a
            // map shape was made for each.
            Assert.Equal(8, drawn.Count);
            Assert.All(drawn, i => Assert.NotNull(i.Tag));
        }

        [Fact]
        public void CodeWritesEachObjectKindInTheCompilersSchema()
        {
            // Code alone yields the compiler's XML, so this test runs without bglcomp.exe.
            var root = XDocument.Parse(Sample().Code(FSVersion.FSX, FileType.Bgl)).Root;
            Assert.Equal("FSData", root.Name);
            Assert.Equal(new[] { "Airport", "SceneryObject", "Vor", "Ndb", "Marker", "Waypoint", "ExclusionRectangle" }, root.Elements().Select(e => e.Name.LocalName).Distinct());
            var ap = root.Element("Airport");
            // Altitude carries an "M" suffix for metres; magvar does not.
            Assert.Equal(new[] { "KTST", "47.45", "-122.31", "132.5M", "-15.5" }, new[] { "ident", "lat", "lon", "alt", "magvar" }.Select(a => (string)ap.Attribute(a)));
            Assert.Equal(new[] { "Services", "DeleteAirport", "Tower", "Runway", "Start", "Com", "Helipad", "Aprons", "ApronEdgeLights", "TaxiwayPoint", "TaxiwayParking",
                "TaxiName", "TaxiwayPath", "TaxiwaySign", "Approach", "Jetway", "BlastFence" }, ap.Elements().Select(e => e.Name.LocalName).Distinct());
            var rwy = ap.Element("Runway");
            // Heading 160 comes out as number "18" here.
            Assert.Equal(new[] { "18", "LEFT", "CONCRETE", "2500M" }, new[] { "number", "designator", "surface", "length" }.Select(a => (string)rwy.Attribute(a)));
            Assert.Equal(new[] { "Markings", "Lights", "Ils" }, rwy.Elements().Select(e => e.Name.LocalName));
            Assert.Equal(new[] { "GlideSlope", "Dme" }, rwy.Element("Ils").Elements().Select(e => e.Name.LocalName));
            Assert.Equal(3, ap.Element("Aprons").Element("Apron").Elements("Vertex").Count());
            Assert.Equal(2, ap.Element("ApronEdgeLights").Element("EdgeLights").Elements("Vertex").Count());
            Assert.Equal(new[] { "TAXI", "PARKING" }, ap.Elements("TaxiwayPath").Select(p => (string)p.Attribute("type")));
            Assert.Equal("1", (string)ap.Element("TaxiwayPath").Attribute("name"));
            Assert.Equal(new[] { "GATE_MEDIUM", "GATE_A", "3" }, new[] { "type", "name", "number" }.Select(a => (string)ap.Element("TaxiwayParking").Attribute(a)));
            Assert.Equal("JETA", (string)ap.Element("Services").Element("Fuel").Attribute("type"));
            Assert.Equal("TRUE", (string)ap.Element("DeleteAirport").Attribute("deleteAllRunways"));
            Assert.NotNull(ap.Element("Jetway").Element("SceneryObject").Element("LibraryObject"));
            var approach = ap.Element("Approach");
            Assert.Equal(new[] { "Transition", "ApproachLegs", "MissedApproachLegs" }, approach.Elements().Select(e => e.Name.LocalName));
            Assert.Equal("TransitionLegs", approach.Element("Transition").Elements().Single().Name);
            // OrderBy on n == "Windsock" is stable and sorts false before true. Windsock goes
            // last, and the other five keep their order from Sample.
            Assert.Equal(new[] { "LibraryObject", "Effect", "GenericBuilding", "Trigger", "Beacon", "Windsock" },
                root.Elements("SceneryObject").Select(s => s.Elements().First().Name.LocalName).OrderBy(n => n == "Windsock"));
            // The ridge-roof building is written as a RectangularBuilding with roofType RIDGE.
            Assert.Equal("RIDGE", (string)root.Descendants("RectangularBuilding").Single().Attribute("roofType"));
            Assert.Single(root.Elements("Marker"));
            Assert.Equal("MIDDLE", (string)root.Element("Marker").Attribute("type"));
        }

        [Fact]
        public void CompileLocationAndSaveXmlOptionsPlaceTheFiles()
        {
            var settings = new ProjectSettings { ProjectFolder = "/p", CustomCompileFolder = "/c", CustomXmlFolder = "/x" };
            // Select runs lazily while Assert.Equal enumerates it. CompileLocation is therefore
            // left at ToCustomFolder, its last value, for the next check.
            Assert.Equal(new[] { "/p", Paths.AddonSceneryFolder, "/c" }, new[] { CompileLocation.WithProjectFile, CompileLocation.AddonSceneryFolder, CompileLocation.ToCustomFolder }
                .Select(l => { settings.CompileLocation = l; return MainEditor.CompileFolder(settings); }));
            // No gives an empty string. WithBglFile gives "/c" because the compile folder is still
            // the custom one from the line above.
            Assert.Equal(new[] { "", "/p", "/c", "/x" }, new[] { SaveXml.No, SaveXml.WithProjectFile, SaveXml.WithBglFile, SaveXml.ToCustomFolder }
                .Select(x => { settings.SaveXmlAfterCompile = x; return MainEditor.XmlFolder(settings); }));
            // A folder that does not exist does not count as accessible.
            Assert.False(CompilerServices.CompileToLocationIsAccessible(Path.Combine(NewFolder(), "missing")));

            string folder = NewFolder();
            Load(Sample(), folder, SaveXml.No);
            // With SaveXml.No only the BGL appears.
            new MainEditor().CompileProject();
            Assert.True(File.Exists(Path.Combine(folder, "ktst.bgl")));
            Assert.False(File.Exists(Path.Combine(folder, "ktst.xml")));

            Load(Sample(), folder, SaveXml.ToCustomFolder);
            // SplitCompile names the output ktst_OBJ.bgl. ktst.bgl from the previous compile is
            // still in the folder and is not checked again.
            G.CurrentProjectSettings.SplitCompile = true;
            new MainEditor().CompileProject();
            Assert.True(File.Exists(Path.Combine(folder, "ktst_OBJ.bgl")));
            Assert.True(File.Exists(Path.Combine(folder, "xml", "ktst.xml")));
            // ToCustomFolder puts the XML in the "xml" subfolder only.
            Assert.False(File.Exists(Path.Combine(folder, "ktst.xml")));
        }

        [Fact]
        public void CompilerLogReportsFaultsAndTheEditorShowsIt()
        {
            string folder = NewFolder(), compiler = Path.Combine(editor.VersionFolder, "bglcomp.exe");
            var file = Sample();
            // End 9 names no point, so the compiler reports an error.
            Add(file.Items.OfType<Airport>().First().Items.OfType<TaxiPathCollection>().First(), new TaxiwayPath { PathStart = 0, PathEnd = 9 });
            Load(file, folder);
            string shown = null;
            // Captures the log text the error display shows and closes the display, so the compile
            // call can return.
            EditorFixture.WhenShown<CompilerErrorDisplay>(display => { shown = display.Controls.OfType<RichTextBox>().Single().Text; display.Close(); });
            string log = new MainEditor().CompileProject();
            Assert.Matches(@"ERROR: line \d+: TaxiwayPath: end 9 is no TaxiwayPoint", log);
            Assert.Contains("failed", log);
            Assert.Equal(log, shown);
            // After an error no BGL is written.
            Assert.False(File.Exists(Path.Combine(folder, "ktst.bgl")));

            var bare = new SceneryFile();
            bare.Items.Add(new Airport { ICAO = "KBAR" });
            // Code from an airport without a runway compiles, with a warning. A warning is still
            // enough for LogNeedsShowing to return true.
            log = bare.CompileBgl(compiler, folder, bare.Code(FSVersion.FSX, FileType.Bgl), "bare");
            Assert.Contains("WARNING: line 3: Airport KBAR has no runway", log);
            Assert.True(MainEditor.LogNeedsShowing(log));
            Assert.True(File.Exists(Path.Combine(folder, "bare.bgl")));

            // Replacing the altitude text makes the input invalid without touching the model.
            log = Sample().CompileBgl(compiler, folder, Sample().Code(FSVersion.FSX, FileType.Bgl).Replace("alt=\"132.5M\"", "alt=\"high\""), "bad");
            Assert.Contains("Airport: attribute alt=\"high\" is not a number", log);
            // A missing compiler is reported in the log rather than thrown.
            Assert.Contains("ERROR: BGL compiler not found", Sample().CompileBgl(Path.Combine(folder, "none.exe"), folder, "", "none"));
            // A clean log does not need showing.
            Assert.False(MainEditor.LogNeedsShowing(Sample().CompileBgl(compiler, folder, Sample().Code(FSVersion.FSX, FileType.Bgl), "good")));
        }
    }
}
