/*
 * Provides the shared setup and helpers for the map tests of added objects; the other partial file
 * extends this class. The constructor builds a one-airport project and hands it, with a unique
 * file name, to open. The helpers drag, pick Objects menu entries, walk the record tree, find
 * shapes, and save and reopen. Each test adds objects as a user does, then checks the records,
 * their shapes on the map layer and undo and redo where used. It then checks the records read
 * back, and reopen fails the test at once if SaveProject does not report success.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using UMD.HCIL.Piccolo;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;
using Editor.Tests;
using Xunit;

namespace Objects.Tests
{
    /// <summary>
    /// Adding objects as a user does: an entry of the Objects menu (or an add mode), then clicks
    /// on the map of a project made for the test, shown at one pixel per metre with the airport
    /// reference point in the middle; then undo and redo, Save, and Open again.
    /// </summary>
    [Collection("Editor")]
    public partial class ObjectsTests : MapTestBase
    {
        /// <summary>
        /// GUID-named per test instance beside the fixture's version folder; reopen opens it again
        /// after saving.
        /// </summary>
        private readonly string file;

        public ObjectsTests(EditorFixture editor)
        {
            var airport = new Airport { ICAO = "KOBJ", AirportName = "Objects Field", Latitude = 47.45, Longitude = -122.3 };
            var project = new SceneryFile { ProjectName = "KOBJ" };
            airport.Parent = project;
            project.Items.Add(airport);
            file = Path.Combine(Path.GetDirectoryName(editor.VersionFolder), "kobj-" + Guid.NewGuid().ToString("N") + ".ad4");
            open(project, file);
        }

        private void drag(Point from, Point to)
        {
            mouse("MouseDown", from);
            // Four evenly spaced moves with integer arithmetic: from (0,0) to (200,100) they go to
            // (50,25), (100,50), (150,75), (200,100).
            for (int step = 1; step <= 4; step++)
                mouse("MouseMove", new Point(from.X + (to.X - from.X) * step / 4, from.Y + (to.Y - from.Y) * step / 4));
            mouse("MouseUp", to);
        }

        private void menu(string kind) => menu("&Objects", kind);

        private void undo() => main.UndoMap();

        /// <summary>
        /// Depth-first, each item before its descendants; the root itself is left out.
        /// </summary>
        private static IEnumerable<SceneryBase> all(SceneryBase node) => node.Items.SelectMany(i => new[] { i }.Concat(all(i)));

        /// <summary>
        /// The cast throws if the Tag is not a shape.
        /// </summary>
        private static SYRITIAShapeBase shape(SceneryBase item) => (SYRITIAShapeBase)item.Tag;

        /// <summary>
        /// True only if the Tag is a shape that has a layer and is among that layer's nodes; a
        /// shape taken off its layer fails.
        /// </summary>
        private static bool onMap(SceneryBase item) => item.Tag is SYRITIAShapeBase s && s.Layer != null && s.Layer.AllNodes.Contains(s);

        /// <summary>
        /// Read on each use, so after reopen it follows the airport then current, not one cached
        /// earlier.
        /// </summary>
        private static Airport airport => FSEnvironment.CurrentAirport;

        private SceneryFile reopen()
        {
            // SaveProject(false) must report success; then the same file is opened and the newly
            // loaded scenery file is returned.
            Assert.True(main.SaveProject(false));
            main.OpenProject(file);
            return FSEnvironment.SceneryFile;
        }

        /// <summary>
        /// One case per key of MainEditor.PointKinds, plus the library object, which is added
        /// through its own submenu.
        /// </summary>
        public static IEnumerable<object[]> PointKinds => MainEditor.PointKinds.Keys.Concat(new[] { "Library Object" }).Select(k => new object[] { k });

        [Theory]
        [MemberData(nameof(PointKinds))]
        public void PointObjectIsPlacedByAClickUndoneAndSaved(string kind)
        {
            // Every record before adding, so the new one is found by set difference.
            var before = all(FSEnvironment.SceneryFile).ToList();
            if (kind == "Library Object")
            {
                var library = main.MainMenuStrip.Items.OfType<ToolStripMenuItem>().Single(i => i.Text == "&Objects")
                    .DropDownItems.OfType<ToolStripMenuItem>().Single(i => i.Text == "&Library Object");
                Assert.True(library.DropDownItems.Count > 0, "the library objects loaded at start");
                // Picks the first library object; the assertion above ensures there is one.
                library.DropDownItems[0].PerformClick();
            }
            else menu(kind);
            click(at(100, -50));
            // The first new record that has a Tag; new records without a shape are skipped.
            SceneryBase added = all(FSEnvironment.SceneryFile).Except(before).First(i => i.Tag != null);
            Assert.True(onMap(added));
            // 100 m east and 50 m north of the reference point.
            Assert.Equal(47.45045, added.Position.Latitude.Decimal, 5);
            // 100 m / (111319.444 × cos 47.45 ≈ 75278 m per degree) is 0.001328, so -122.3 +
            // 0.001328 = -122.298672; 50 m / 111130.6 is 0.00045 of latitude.
            Assert.Equal(-122.298672, added.Position.Longitude.Decimal, 5);

            // Undo takes the record out of the tree and its shape off the layer; redo puts the
            // same object back.
            undo();
            Assert.DoesNotContain(added, all(FSEnvironment.SceneryFile));
            Assert.False(onMap(added));
            main.RedoMap();
            Assert.True(onMap(added));

            // Matched on class, Type and longitude within 1e-5, since the reopened records are new
            // objects.
            SceneryBase read = all(reopen()).Single(i => i.GetType() == added.GetType() && i.Type == added.Type
                && Math.Abs(i.Position.Longitude.Decimal + 122.298672) < 1e-5);
            Assert.True(onMap(read));
            Assert.Equal(shape(added).GetType(), shape(read).GetType());
        }

        [Fact]
        public void RunwayIsDrawnEndToEndAndNamedFromItsHeading()
        {
            menu("Runway");
            // The ends are 1000 m apart east to west, the second 20 m north of the first (Y grows
            // south).
            click(at(-500, 10));
            click(at(500, -10));
            Runway runway = airport.Items.OfType<Runway>().Single();
            Assert.True(onMap(runway));
            Assert.Equal(1000, runway.Length, 0);
            // East, a little north of it: heading 88.9, so the ends are 09 and 27.
            Assert.Equal(88.85, runway.Heading, 2);
            Assert.Equal("09/27", runway.RunwayName);
            menu("Runway");
            click(at(-400, -300));
            click(at(400, 300));
            // South-east: 126.9°, the ends 13 and 31.
            Assert.Equal("13/31", airport.Items.OfType<Runway>().Last().RunwayName);
            // Both names survive reopen, in the order added.
            Assert.Equal(new[] { "09/27", "13/31" }, reopen().Items.OfType<Airport>().Single().Items.OfType<Runway>().Select(r => r.RunwayName));
        }

        [Fact]
        public void ApronKeepsItsVerticesInTheOrderClicked()
        {
            // The apron mode is picked from the Mode menu, not from Objects.
            main.MainMenuStrip.Items.OfType<ToolStripMenuItem>().Single(i => i.Text == "&Mode").DropDownItems
                .OfType<ToolStripMenuItem>().Single(i => i.Text == "AddApron").PerformClick();
            var corners = new[] { at(0, 0), at(100, 0), at(150, 60), at(50, 120), at(-20, 60) };
            // The four single clicks add no apron yet; the double-click on the fifth corner
            // finishes it.
            foreach (Point p in corners.Take(4)) click(p);
            Assert.Empty(airport.Items.OfType<Apron>());
            doubleClick(corners[4]);
            Apron apron = airport.Items.OfType<Apron>().Single();
            // Finishing the apron returns the map to Pointer mode.
            Assert.Equal(ModeType.Pointer, G.CurrentMode);
            Assert.Equal(5, apron.Items.Count);
            Assert.Equal(5, ((SYRITIAApron)shape(apron)).VertexList.Count);
            // A closed outline: five edges for five vertices.
            Assert.Equal(5, ((SYRITIAApron)shape(apron)).EdgeList.Count);
            // Each vertex's east offset, rounded, gives back the clicked x values in click order.
            Assert.Equal(new[] { 0f, 100, 150, 50, -20 }, apron.Items.Select(v => (float)Math.Round(CoordinateTransforms.LongitudeToOffsetX(v.Position, FSEnvironment.CoordMathMethod))));
            Apron read = reopen().Items.OfType<Airport>().Single().Items.OfType<Apron>().Single();
            Assert.Equal(apron.Items.Select(v => v.Position.Longitude.Decimal), read.Items.Select(v => v.Position.Longitude.Decimal));
            Assert.Equal(5, ((SYRITIAApron)shape(read)).VertexList.Count);
        }

        [Fact]
        public void TaxiwayLinksItsPointsToAParkingSpotAndFollowsThemWhenMoved()
        {
            menu("Parking");
            click(at(300, 0));
            menu("Parking");
            click(at(300, 100));
            var spots = airport.Items.OfType<TaxiParkingCollection>().Single().Items.Cast<TaxiwayParking>().ToList();
            // Each spot is numbered after the last, and indexed by its place in the collection.
            Assert.Equal(new[] { 0, 1 }, spots.Select(p => p.Index));
            Assert.Equal(new[] { 1, 2 }, spots.Select(p => p.Number));

            // Three clicks, then a double-click on the second parking spot at (300,100) ends the
            // taxiway there.
            menu("Taxiway");
            click(at(0, 0));
            click(at(100, 0));
            click(at(200, 50));
            doubleClick(at(300, 100));
            List<TaxiwayPoint> points = U.GetTaxiPointList();
            List<TaxiwayPath> paths = U.GetTaxiPathList();
            Assert.Equal(new[] { 0, 1, 2 }, points.Select(p => p.Index));
            // The last link runs from point 2 to the spot at index 1 (its Number is 2) as a
            // Parking path.
            Assert.Equal(new[] { "0>1 Taxi", "1>2 Taxi", "2>1 Parking" }, paths.Select(p => p.PathStart + ">" + p.PathEnd + " " + p.PathType));
            // The middle point's shape holds exactly the shapes of its two links, in order.
            Assert.Equal(paths.Take(2).Select(p => p.Tag), shape(points[1]).Items);
            Assert.Contains(shape(paths[2]), shape(spots[1]).Items);

            // The middle point dragged 60 m south: both of its links now reach it.
            var middle = (SYRITIATaxiPoint)shape(points[1]);
            drag(at(100, 0), at(100, 60));
            // Y grows south, so 60 m south is +60.
            PointF moved = CoordinateTransforms.CoordinatesToOffsetXY(points[1], FSEnvironment.CoordMathMethod);
            Assert.Equal(60, moved.Y, 0);
            foreach (TaxiwayPath path in paths.Take(2))
                Assert.True(shape(path).FullBounds.Contains(new PointF(100, 59)), "link " + path.PathStart + ">" + path.PathEnd + " follows its point");

            // Deleting the point takes its links with it, and one undo brings all three back.
            G.Selection.ClearAll();
            // Selected on the shape directly, not by a map click.
            G.Selection.Click(middle, false);
            main.DeleteSelection();
            // Only the parking link 2>1 is left, and point 0's shape holds no link any more.
            Assert.Single(U.GetTaxiPathList());
            Assert.Empty(shape(points[0]).Items);
            undo();
            Assert.Equal(3, U.GetTaxiPathList().Count);
            // Undo restores the same point shape, holding both links again.
            Assert.Equal(2, middle.Items.Count);
            Assert.True(onMap(paths[0]) && onMap(paths[1]) && onMap(points[1]));

            SceneryFile read = reopen();
            // After reopen, the list helpers read the loaded project.
            Assert.Equal(3, U.GetTaxiPathList().Count);
            Assert.All(U.GetTaxiPathList(), p => Assert.True(onMap(p)));
            Assert.Equal(2, shape(U.GetTaxiPointList()[1]).Items.Count);
        }

        [Fact]
        public void IlsStandsUnderItsRunwayWithItsGlideSlopeAndDme()
        {
            menu("Runway");
            click(at(-500, 0));
            click(at(500, 0));
            // A second runway whose middle is nearer the ILS than the first one's, but not its ends.
            menu("Runway");
            click(at(150, 150));
            click(at(450, 450));
            menu("ILS");
            // (600,0) is 100 m past the first runway's east end, and the second runway's ends are
            // about 474 m away. Yet the middles are 600 m (first) and 424 m (second) away.
            click(at(600, 0));
            // The ILS is stored among the first runway's items.
            Runway runway = airport.Items.OfType<Runway>().First();
            Vor ils = runway.Items.OfType<Vor>().Single();
            Assert.Equal(SceneryObjectType.Ils, ils.Type);
            Assert.True(onMap(ils) && onMap(ils.Dme) && onMap(ils.Glideslope));
            Assert.IsType<SYRITIADme>(ils.Dme.Tag);
            Assert.IsType<SYRITIAGlideSlope>(ils.Glideslope.Tag);

            // The DME deleted alone leaves the ILS without one; undo gives it back.
            G.Selection.Click(shape(ils.Dme), false);
            main.DeleteSelection();
            // Deleting the DME clears DmePresent and nulls Dme together.
            Assert.False(ils.DmePresent);
            Assert.Null(ils.Dme);
            undo();
            Assert.True(ils.DmePresent);
            Assert.True(onMap(ils.Dme));

            // The ILS deleted takes both off the map.
            DME dme = ils.Dme;
            G.Selection.Click(shape(ils), false);
            main.DeleteSelection();
            Assert.Empty(runway.Items.OfType<Vor>());
            // dme was taken before the delete, so its shape can still be checked after ils is
            // gone.
            Assert.False(onMap(dme) || onMap(ils.Glideslope));
            // Undone before reopen, so the saved project has the ILS again.
            undo();
            Vor read = reopen().Items.OfType<Airport>().Single().Items.OfType<Runway>().First().Items.OfType<Vor>().Single();
            Assert.NotNull(read.Dme);
            Assert.NotNull(read.Glideslope);
            Assert.True(onMap(read.Glideslope));
        }

        [Fact]
        public void ApproachKeepsItsLegsInOrder()
        {
            menu("Approach");
            // One click creates the IAF, FAF and MAP legs, in that order.
            click(at(0, 200));
            Approach approach = airport.Items.OfType<Approach>().Single();
            Assert.Equal(new[] { "IAF", "FAF", "MAP" }, approach.Items.OfType<Leg>().Select(l => l.FixIdent));
            Assert.All(approach.Items, l => Assert.IsType<SYRITIAApproachElement>(l.Tag));
            Approach read = reopen().Items.OfType<Airport>().Single().Items.OfType<Approach>().Single();
            Assert.Equal(new[] { "IAF", "FAF", "MAP" }, read.Items.OfType<Leg>().Select(l => l.FixIdent));
        }

        [Fact]
        public void FenceAndEdgeLightsAreDrawnPointByPoint()
        {
            // Modes are set directly on G.CurrentMode instead of through a menu.
            G.CurrentMode = ModeType.AddFence;
            click(at(0, -100));
            click(at(100, -100));
            doubleClick(at(200, -150));
            Fence fence = airport.Items.OfType<Fence>().Single();
            Assert.Equal(3, fence.Items.Count);
            Assert.True(onMap(fence));
            G.CurrentMode = ModeType.EdgeLights;
            click(at(0, 100));
            doubleClick(at(100, 100));
            // The edge lights are found through U.GetApronEdgeLights(airport).
            EdgeLights lights = U.GetApronEdgeLights(airport).Items.OfType<EdgeLights>().Single();
            Assert.Equal(2, lights.Items.Count);
            Assert.True(onMap(lights));
            Airport read = reopen().Items.OfType<Airport>().Single();
            Assert.Equal(3, read.Items.OfType<Fence>().Single().Items.Count);
            Assert.True(onMap(read.Items.OfType<Fence>().Single()));
        }

        [Fact]
        public void GuideAndBackgroundImage()
        {
            menu("Guide");
            click(at(0, 0));
            // (0,-200) is 200 m due north of (0,0), so the guide's length is 200 m and its heading
            // 0.
            click(at(0, -200));
            Guide guide = FSEnvironment.SceneryFile.Items.OfType<Guide>().Single();
            // Length is turned into metres through FSDimension before comparing.
            Assert.Equal(200, new FSDimension { Value = guide.Length }.Meters, 0);
            Assert.Equal(0, guide.Heading, 1);

            string picture = Path.Combine(Path.GetDirectoryName(file), "picture.png");
            // A 40 by 20 picture written next to the project file.
            using (var bitmap = new Bitmap(40, 20)) bitmap.Save(picture);
            // A new undo state group is set before AddObject is called directly, without the menu.
            G.Group = new WelnoVex.AirportDesignEditor.UndoRedo.StateGroup();
            MainEditor.AddObject(MainEditor.NewBackgroundImage(picture, airport.Position));
            BackGroundImage image = FSEnvironment.SceneryFile.Items.OfType<BackGroundImage>().Single();
            Assert.Equal(40, image.OriginalWidth);
            Assert.True(onMap(image));
            Assert.Equal(ShapeType.Image, shape(image).ShapeType);
            SceneryFile read = reopen();
            // The image refers to its file by path, read back unchanged.
            Assert.Equal(picture, read.Items.OfType<BackGroundImage>().Single().Filename);
            Assert.Equal(guide.Length, read.Items.OfType<Guide>().Single().Length, 3);
        }

        [Fact]
        public void GroundPolygonIsMadeInPartOnesEditor()
        {
            menu("Custom Ground Polygon");
            click(at(0, 0));
            click(at(100, 0));
            // The same timer pattern as inGpEditor, armed before the double-click that opens the
            // modal dialog.
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                Form form = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.Text.StartsWith("SYRITIA-GP Ground Poly Editor"));
                if (form == null) return;
                timer.Stop();
                var texture = (ComboBox)form.Controls.Find("cbTexture_Main", true)[0];
                texture.SelectedIndex = texture.FindStringExact("ASPHALT");
                ((Button)form.Controls.Find("btnSave", true)[0]).PerformClick();
            };
            timer.Start();
            doubleClick(at(50, 80));
            CustomGroundPoly poly = FSEnvironment.SceneryFile.Items.OfType<CustomGroundPoly>().Single();
            // Three vertices: the two clicks and the finishing double-click.
            Assert.Equal(3, poly.Items.Count);
            Assert.Equal("ASPHALT", poly.MainTexture, ignoreCase: true);
            Assert.True(onMap(poly));
            CustomGroundPoly read = reopen().Items.OfType<CustomGroundPoly>().Single();
            // The confirmed edit data reads back equal after save and reopen.
            Assert.Equal(poly.GpConfirmEditData, read.GpConfirmEditData);
        }
    }
}
