/*
 * Each test starts from a small airport project built in memory (a runway, three taxi points, two
 * gate parkings, four taxi paths, an approach with two legs, one non-stock and one stock library
 * object), saved as a file and opened in a new MainEditor. xUnit builds the class anew for every
 * test and calls Dispose after it. Modal dialogs are answered from inside the message loop: answer
 * and the category test poll the open forms on a 50 ms WinForms timer, and EditorFixture.WhenShown
 * takes a callback for a form type. field reads private fields by reflection to reach the
 * controls, and tests in the Editor collection run one at a time.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BrightIdeasSoftware;
using ComponentFactory.Krypton.Toolkit;
using Editor.Tests;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.IssueDataEditor;
using WelnoVex.AirportDesignEditor.Listers;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.IssueHandling;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;
using Xunit;

namespace AirportTools.Tests
{
    /// <summary>The Tools menu's library, validation and airport tools on a project opened in the editor.</summary>
    [Collection("Editor")]
    public class AirportToolsTests : IDisposable
    {
        /// <summary>
        /// Used by north: north(100) adds 100 / 111130.56 ≈ 0.00089983 degrees of latitude,
        /// longitude unchanged.
        /// </summary>
        private const double Lat = 47.0, Lon = 8.0, MetresPerDegreeLatitude = 111130.55555555556;
        private readonly EditorFixture editor;
        private readonly MainEditor main;
        private readonly Airport airport;
        /// <summary>
        /// Path of the saved project; ApproachLegEditedIsSaved reads it back from disk to check
        /// what was written.
        /// </summary>
        private readonly string file;

        /// <summary>
        /// Path 2-9 ends at index 9, which no taxi point has, and the one parking path ends at
        /// index 1, the parking numbered 2, so parking 1 (index 0) stays unlinked; the validation
        /// tests expect exactly these two faults.
        /// </summary>
        public AirportToolsTests(EditorFixture editor)
        {
            this.editor = editor;
            var project = new SceneryFile { ProjectName = "KTLS" };
            airport = new Airport { ICAO = "KTLS", AirportName = "Tools Field", Latitude = Lat, Longitude = Lon, Altitude = 100 };
            add(project, airport);
            add(airport, new Runway { Length = 1000, Width = 30, Altitude = 102, Position = north(100) });
            var points = add(airport, new SceneryObject { Type = SceneryObjectType.TaxiwayPointCollection });
            for (int i = 0; i < 3; i++) add(points, new TaxiwayPoint { Index = i, Position = north(-100 - 50 * i) });
            var parkings = add(airport, new TaxiParkingCollection());
            add(parkings, new TaxiwayParking { Index = 0, Number = 1, ParkingName = ParkingName.Gate, Position = north(-300) });
            add(parkings, new TaxiwayParking { Index = 1, Number = 2, ParkingName = ParkingName.Gate, Position = north(-350) });
            var paths = add(airport, new TaxiPathCollection());
            add(paths, new TaxiwayPath { PathStart = 0, PathEnd = 1 });
            add(paths, new TaxiwayPath { PathStart = 1, PathEnd = 2 });
            add(paths, new TaxiwayPath { PathStart = 2, PathEnd = 9 });
            add(paths, new TaxiwayPath { PathStart = 2, PathEnd = 1, PathType = TaxiPathType.Parking });
            var approach = add(airport, new Approach { Name = "ILS 36", RunwayNumber = RunwayNumber.RWY36 });
            add(approach, new Leg { LegType = LegType.TF, FixIdent = "ALPHA" });
            add(approach, new Leg { LegType = LegType.TF, FixIdent = "BRAVO" });
            add(project, MainEditor.NewLibraryObject(G.SyritiaObjectDictionary.Values.First(), north(50)));
            add(project, MainEditor.NewLibraryObject(FSGlobal.StockObjectList.Values.First(), north(60)));
            file = Path.Combine(Path.GetDirectoryName(editor.VersionFolder), "ktls.ad4");
            project.Save(file);
            main = new MainEditor();
            main.Show();
            main.OpenProject(file);
            // Re-read after opening so item<T> and the assertions see the airport the editor
            // loaded, not the one built above.
            airport = FSEnvironment.CurrentAirport;
        }

        public void Dispose()
        {
            // Cleared so an edit made by one test does not leave the flag set for the next; forms
            // are copied into an array first because closing one changes Application.OpenForms
            // while it is enumerated.
            G.ProjectIsDirty = false;
            foreach (Form form in Application.OpenForms.Cast<Form>().ToArray()) form.Close();
        }

        /// <summary>
        /// Returns the item so calls can nest, as in add(add(lights, new EdgeLights()), ...).
        /// </summary>
        private static T add<T>(SceneryBase parent, T item) where T : SceneryBase
        {
            item.Parent = parent;
            parent.Items.Add(item);
            return item;
        }

        private static FSPoint north(double metres)
        {
            return new FSPoint(Lat + metres / MetresPerDegreeLatitude, Lon);
        }

        /// <summary>
        /// GetField returns null for an unknown name, so a misspelt field fails with a
        /// NullReferenceException, and a wrong T with an InvalidCastException.
        /// </summary>
        private static T field<T>(object owner, string name)
        {
            return (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
        }

        /// <summary>Fills the boxes of the dialog of that title once it shows and presses OK.</summary>
        private static void answer(string title, params string[] values)
        {
            // Must be queued before the call that shows the dialog, since that call blocks until
            // the dialog closes; the Tick handler runs on the UI thread inside the dialog's
            // message loop.
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                // Matches the exact title of a visible form and keeps polling until one appears;
                // the timer is stopped before clicking so the answer is given only once.
                Form form = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.Text == title);
                if (form == null) return;
                timer.Stop();
                // Values go into the text boxes in the order of the form's Controls collection;
                // more values than boxes throws IndexOutOfRangeException.
                var boxes = form.Controls.OfType<TextBox>().ToArray();
                for (int i = 0; i < values.Length; i++) boxes[i].Text = values[i];
                ((Button)form.AcceptButton).PerformClick();
            };
            timer.Start();
        }

        /// <summary>
        /// First child of that type directly under the airport; throws if there is none.
        /// </summary>
        private T item<T>() where T : SceneryBase
        {
            return airport.Items.OfType<T>().First();
        }

        [Fact]
        public void AnalysisListsTheNonStockLibraryObjectsOnly()
        {
            using (var analysis = new LibraryAnalyze())
            {
                var rows = field<ObjectListView>(analysis, "libraryList").Objects.Cast<LibraryRecord>().ToList();
                // The stock object added in the constructor must not appear; the only row is the
                // first key of the non-stock dictionary.
                Assert.Equal(new[] { G.SyritiaObjectDictionary.Keys.First() }, rows.Select(r => r.Guid));
            }
        }

        [Fact]
        public void CategoryPickedIsUsedForTheNextLibraryObject()
        {
            // The first category in the selector is picked; the assertions below expect it to be
            // "Buildings".
            EditorFixture.WhenShown<LibObjCategorySelector>(f => field<ListBox>(f, "categoryList").SelectedIndex = 0);
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                // The object picker's title starts with "Library Object:", so it is matched by
                // prefix and answered like answer does.
                Form pick = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.Text.StartsWith("Library Object:"));
                if (pick == null) return;
                timer.Stop();
                pick.Controls.OfType<ListBox>().First().SelectedIndex = 0;
                ((Button)pick.AcceptButton).PerformClick();
            };
            timer.Start();
            main.AddLibraryObjectByCategory();
            Assert.Equal("Buildings", G.SelectedCategory);
            // Calls the private placement delegate with a point 10 m north, in place of a map
            // click; the object it returns holds the library object as its first item.
            var placed = (SceneryObject)field<Func<FSPoint, SceneryBase>>(main, "addLibraryObject")(north(10));
            var libraryObject = (LibraryObject)placed.Items[0];
            Assert.Equal("Buildings", libraryObject.Category);
            Assert.Equal("Buildings", G.SyritiaObjectDictionary[libraryObject.GUID].Category);
        }

        [Fact]
        public void ValidationListsThePathToNowhereAndTheUnlinkedParkingAndSelectsThem()
        {
            var form = new MainEditor.ValidationForm(main);
            form.Show(main);
            // Order matters: the unlinked parking first, then the path to the missing point 9.
            Assert.Equal(new[] { "Orphan_Parking", "Open_Link" }, form.Faults.Select(f => f.FaultType));
            SYRITIAFault nowhere = form.Faults[1];
            Assert.Equal(9, ((TaxiwayPath)nowhere.SceneryObject).PathEnd);
            // Showing the open-link fault selects taxi point 2, the start of path 2-9, since its
            // end has no point.
            form.ShowFault(nowhere);
            Assert.Equal(2, ((TaxiwayPoint)G.Selection.FirstSelected.SceneryObject).Index);
            form.ShowFault(form.Faults[0]);
            Assert.Same(form.Faults[0].SceneryObject, G.Selection.FirstSelected.SceneryObject);
            Assert.Equal(1, ((TaxiwayParking)G.Selection.FirstSelected.SceneryObject).Number);
            // The properties the catalogue names are shown, but only the Pro edition edits them.
            Assert.False(field<object>(form, "grid") is Control grid && grid.Enabled);
        }

        [Fact]
        public void ValidatorRules()
        {
            // OpenLinkDistance is 60 m. At latitude 47 a degree of longitude is about 111319.44 ×
            // cos 47° ≈ 75920 m, so 40 / 76000 degrees puts point 6 about 40 m east of point 4,
            // inside the limit; point 7 is 0.001 degrees (about 111 m) north.
            var settings = new FaultSettingEventArgs { OpenLinkDistance = 60 };
            var points = airport.Items.First(c => c.Type == SceneryObjectType.TaxiwayPointCollection);
            var paths = airport.Items.OfType<TaxiPathCollection>().First();
            add(points, new TaxiwayPoint { Index = 5, Position = north(0) });
            // Point 5 is an orphan; dead ends 6 and 4, 40 m apart, are open links; 0-1 twice overlaps.
            add(points, new TaxiwayPoint { Index = 4, Position = new FSPoint(Lat, Lon + 0.001) });
            add(points, new TaxiwayPoint { Index = 6, Position = new FSPoint(Lat, Lon + 0.001 + 40 / 76000.0) });
            add(points, new TaxiwayPoint { Index = 7, Position = new FSPoint(Lat + 0.001, Lon + 0.001) });
            add(paths, new TaxiwayPath { PathStart = 7, PathEnd = 6 });
            add(paths, new TaxiwayPath { PathStart = 7, PathEnd = 4 });
            // Reverses the existing path 0-1, which the validator reports as an overlap.
            add(paths, new TaxiwayPath { PathStart = 1, PathEnd = 0 });
            var faults = SYRITIAValidator.Validate(airport, settings).Select(f => f.FaultType + " " + f.Description).ToList();
            Assert.Contains(faults, f => f.StartsWith("Orphan_Node Taxi point 5 "));
            Assert.Contains(faults, f => f.StartsWith("Open_Link Taxi path 7-6 ends at point 6"));
            Assert.Contains(faults, f => f == "Link_Overlap Taxi path 1-0 lies over path 0-1");
            Assert.Contains(faults, f => f.StartsWith("Open_Link Taxi path 7-4 ends at point 4"));
            // The four faults checked above plus the two from the constructor's project.
            Assert.Equal(6, faults.Count);
            // Dead ends farther apart than the open-link distance are left alone.
            Assert.Equal(4, SYRITIAValidator.Validate(airport, new FaultSettingEventArgs()).Count);
        }

        [Fact]
        public void CatalogueThresholdIsSavedWithItsBackupAndReadBack()
        {
            // The level, the stored IssueLevel setting and each record's active status outlive the
            // test, so the finally block restores all three.
            FSIssueSeverity level = SceneryValidator.SeverityCheckLevel;
            try
            {
                EditorFixture.WhenShown<IssueDataEditorForm>(f =>
                {
                    // Before the change no catalogue entry is inactive.
                    Assert.Empty(field<ObjectListView>(f, "issueListView").Objects.Cast<FSIssueRecord>().Where(r => !r.Active));
                    field<KryptonComboBox>(f, "issueLevel").SelectedItem = "Error";
                    // The done button is clicked through reflection on its own type's
                    // PerformClick, without casting it to Button.
                    field<Control>(f, "doneButton").GetType().GetMethod("PerformClick").Invoke(field<Control>(f, "doneButton"), null);
                });
                new IssueDataEditorForm().ShowDialog();
                Assert.True(File.Exists(FSUtil.IssueCatalogFile + ".bak"));
                // Lowered and the catalogue reloaded so that the Error asserted next can only come
                // from what the dialog saved, restored when a second MainEditor is built.
                SceneryValidator.SeverityCheckLevel = FSIssueSeverity.Information;
                FSUtil.LoadIssueCatalog();
                using (var second = new MainEditor())
                    Assert.Equal(FSIssueSeverity.Error, SceneryValidator.SeverityCheckLevel);
                Assert.Equal(new[] { "Open_Link" }, FSUtil.IssueCatalog.Values.Where(r => r.Active).Select(r => r.Id));
                // The parking check is off below its severity.
                Assert.Equal(new[] { "Open_Link" }, new MainEditor.ValidationForm(main).Faults.Select(f => f.FaultType));
            }
            finally
            {
                SceneryValidator.SeverityCheckLevel = level;
                G.Settings.SetValue("ISSUES", "IssueLevel", (int)level);
                foreach (FSIssueRecord record in FSUtil.IssueCatalog.Values) record.SetActiveStatus();
            }
        }

        [Fact]
        public void ApronStepsBelowTheMinimumAreRefused()
        {
            // Starts at 10 so the dialog's initial value can be checked; 3 is typed into the box
            // as a user would and OK is pressed, and the test expects the stored count to be
            // raised to 5.
            FSGlobal.MakeApronSteps = 10;
            EditorFixture.WhenShown<SetApronDrawSteps>(f =>
            {
                var steps = field<KryptonNumericUpDown>(f, "apronStepCount");
                Assert.Equal(10, steps.Value);
                steps.Text = "3";
                field<Button>(f, "ok").PerformClick();
            });
            new SetApronDrawSteps().ShowDialog();
            Assert.Equal(5, FSGlobal.MakeApronSteps);
        }

        [Fact]
        public void SelectionListFollowsTheMap()
        {
            // Shown owned by the main editor; its text box is expected to mirror G.Selection after
            // each selection change.
            var list = new SelectionList();
            list.Show(main);
            SYRITIAShapeBase parking = U.GetSyritiaNodeList(FSEnvironment.SceneryFile).First(s => s.SceneryObject is TaxiwayParking);
            G.Selection.Click(parking, false);
            string shown = field<TextBox>(list, "selectionData").Text;
            Assert.Equal(G.Selection.ToString(), shown);
            Assert.NotEqual(string.Empty, shown);
            G.Selection.ClearAll();
            // Clearing the selection must change the text, so the list follows changes rather than
            // only its first state.
            Assert.NotEqual(shown, field<TextBox>(list, "selectionData").Text);
        }

        [Fact]
        public void ApproachLegEditedIsSaved()
        {
            Approach approach = item<Approach>();
            Leg second = (Leg)approach.Items[1];
            // From the map's context menu on the leg's shape.
            G.Selection.Add((SYRITIAShapeBase)second.Tag);
            main.Canvas.ContextMenuStrip.Items.Cast<ToolStripItem>().Single(i => i.Text == "Edit &Approach...").PerformClick();
            Form approachEditor = Application.OpenForms.OfType<MainEditor.ApproachEditor>().Single();
            // Lets the editor create and lay out its controls before the text box holding BRAVO is
            // searched for three levels down.
            Application.DoEvents();
            TextBox ident = approachEditor.Controls.Cast<Control>().SelectMany(c => c.Controls.Cast<Control>()).SelectMany(c => c.Controls.Cast<Control>())
                .OfType<TextBox>().Single(t => t.Text == "BRAVO");
            ident.Text = "CHRLY";
            // OnKeyDown is protected, so Enter is sent by reflection; it is expected to commit the
            // edit and mark the project dirty.
            typeof(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(ident, new object[] { new KeyEventArgs(Keys.Enter) });
            Assert.True(G.ProjectIsDirty);
            main.SaveProject(false);
            // Reopens the saved file so the assertion checks what was written to disk, not the
            // objects in memory.
            var legs = SceneryFile.Open(file).Items.OfType<Airport>().First().Items.OfType<Approach>().First().Items.Cast<Leg>();
            Assert.Equal(new[] { "ALPHA", "CHRLY" }, legs.Select(l => l.FixIdent));
        }

        [Fact]
        public void AltitudeMoveAndRotateGiveTheCoordinatesComputedByHand()
        {
            // Runway altitude 102 becomes 132, moved by the same 30 m as the airport.
            answer("Change Airport Altitude", "130");
            main.ChangeAltitude();
            Assert.Equal(130, airport.Altitude);
            Assert.Equal(132, item<Runway>().Altitude, 6);

            // Moved 0.01 degrees north and east: the runway stays 100 m north of the reference point.
            answer("Move Airport", "47.01", "8.01");
            main.MoveAirport();
            Assert.Equal(47.01, airport.Latitude, 9);
            // 47.01 + 0.00089983 = 47.01089983: the 100 m offset north is kept after the move.
            Assert.Equal(47.01 + 100 / MetresPerDegreeLatitude, item<Runway>().Position.Latitude.Decimal, 9);
            Assert.Equal(8.01, item<Runway>().Position.Longitude.Decimal, 9);

            // Turned 90 degrees clockwise it lies 100 m east, heading east.
            answer("Rotate Airport", "90");
            main.RotateAirport();
            Runway runway = item<Runway>();
            Assert.Equal(47.01, runway.Position.Latitude.Decimal, 9);
            // At 47.01° a degree of longitude is about 111319.44 × 0.6819 ≈ 75910 m, so 100 m east
            // is about 0.001317 degrees.
            Assert.Equal(8.01 + 100 / (111319.44444444444 * Math.Cos(47.01 * Math.PI / 180)), runway.Position.Longitude.Decimal, 9);
            Assert.Equal(90, runway.Heading, 6);
        }

        [Fact]
        public void CleanUpRemovesDegenerateApronsFencesEdgeLightsAndOrphanJetways()
        {
            // Adds n vertices 10 m apart to the owner, then puts the owner under the airport.
            Func<SceneryBase, int, SceneryBase> corners = (owner, n) =>
            {
                for (int i = 0; i < n; i++) add(owner, new Vertex { Index = i, Position = north(i * 10) });
                return add(airport, owner);
            };
            var apron = corners(new Apron(), 3);
            corners(new Apron(), 2);
            var fence = corners(new Fence(), 2);
            corners(new Fence(), 1);
            var lights = add(airport, new ApronEdgeLightCollection());
            var line = add(lights, new EdgeLights());
            add(line, new Vertex { Position = north(0) });
            add(line, new Vertex { Position = north(5) });
            add(add(lights, new EdgeLights()), new Vertex { Position = north(0) });
            // Parking number 2 exists, so this jetway stays; number 7 matches no parking and is
            // removed.
            var jetway = add(airport, new Jetway { ParkingNumber = 2, GateName = ParkingName.Gate });
            add(airport, new Jetway { ParkingNumber = 7, GateName = ParkingName.Gate });
            main.CleanUpAirport();
            // The three-corner apron stays and the two-corner one goes; likewise the two-vertex
            // fence and edge-light line stay while those with one vertex go.
            Assert.Equal(new SceneryBase[] { apron }, airport.Items.OfType<Apron>());
            Assert.Equal(new SceneryBase[] { fence }, airport.Items.OfType<Fence>());
            Assert.Equal(new SceneryBase[] { line }, lights.Items);
            Assert.Equal(new SceneryBase[] { jetway }, airport.Items.OfType<Jetway>());
        }
    }
}
