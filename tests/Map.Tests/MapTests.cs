/*
 * Drives the editor's map with simulated mouse and key events on a project that the constructor
 * builds, saves and opens. Each test then checks selection, status-bar coordinates, zoom and pan,
 * moves, saving, deletion or undo and redo. The map keeps its state in static members of G and
 * FSEnvironment, so a test that changes a global such as DragStatus has to restore it. The tower
 * and parking fields point at objects in the opened airport. findObjects has to run again after a
 * delete, undo or redo before those fields are read.
 */
using System;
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
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;
using Editor.Tests;
using Xunit;

namespace Map.Tests
{
    /// <summary>
    /// The map as a user works it: a project with a runway, a parking spot and a tower is saved,
    /// opened in the editor and shown at one pixel per metre with the airport reference point in
    /// the middle; the mouse and keys go to the canvas as the window hands them on.
    /// </summary>
    [Collection("Editor")]
    public class MapTests : MapTestBase
    {
        private readonly string file;
        private Tower tower;
        private TaxiwayParking parking;

        public MapTests(EditorFixture editor)
        {
            var airport = new Airport { ICAO = "KMAP", AirportName = "Map Field", Latitude = 47.45, Longitude = -122.3 };
            var project = new SceneryFile { ProjectName = "KMAP" };
            add(project, airport);
            var runway = new Runway { Length = 2000, Width = 45, Position = new FSPoint(47.45, -122.3) };
            add(airport, runway);
            runway.Heading = 90;
            runway.PrimaryApproachLights.Active = true;
            runway.PrimaryApproachLights.REIL = true;
            runway.PrimaryApproachLights.LightType = WelnoVex.Flightsim.Enumerations.ApproachLightType.Odals;
            var parkings = new TaxiParkingCollection();
            add(airport, parkings);
            add(parkings, new TaxiwayParking { Position = new FSPoint(47.451, -122.299), Radius = 20 });
            add(airport, new Tower { Position = new FSPoint(47.4505, -122.301) });
            add(airport, new Start { Position = new FSPoint(47.449, -122.31) });
            add(airport, new Helipad { Position = new FSPoint(47.449, -122.295) });
            add(airport, new Windsock { Position = new FSPoint(47.449, -122.29) });
            file = Path.Combine(Path.GetDirectoryName(editor.VersionFolder), "kmap.ad4");
            open(project, file);
            findObjects();
        }

        private void findObjects()
        {
            // FirstOrDefault gives null once the tower is deleted, and the delete tests check for
            // that null.
            tower = FSEnvironment.CurrentAirport.Items.OfType<Tower>().FirstOrDefault();
            // Single throws unless exactly one parking collection remains; only the parking spot
            // inside it may be missing.
            parking = FSEnvironment.CurrentAirport.Items.OfType<TaxiParkingCollection>().Single().Items.OfType<TaxiwayParking>().FirstOrDefault();
        }

        private static void add(SceneryBase parent, SceneryBase item)
        {
            item.Parent = parent;
            parent.Items.Add(item);
        }

        /// <summary>The canvas pixel of an object: the middle plus its offset in metres, north up.</summary>
        private Point pixel(SceneryBase item)
        {
            PointF offset = CoordinateTransforms.CoordinatesToOffsetXY(item, FSEnvironment.CoordMathMethod);
            // Math.Round gives the nearest pixel. On an 800 by 600 canvas, the tower's offset of
            // (-75.28, -55.57) gives pixel (325, 244).
            return new Point((int)Math.Round(canvas.Width / 2f + offset.X), (int)Math.Round(canvas.Height / 2f + offset.Y));
        }

        private void drag(Point from, Point to, MouseButtons button = MouseButtons.Left)
        {
            mouse("MouseDown", from, button);
            // Makes four moves at quarter steps using integer division. From (100, 50) to (140,
            // 50), the pointer passes 110, 120, 130 and 140.
            for (int step = 1; step <= 4; step++)
                mouse("MouseMove", new Point(from.X + (to.X - from.X) * step / 4, from.Y + (to.Y - from.Y) * step / 4), button);
            mouse("MouseUp", to, button);
        }

        private void key(Keys keys)
        {
            // OnKeyDown is protected on PCanvas, so reflection calls it directly and hands the key
            // to the canvas without it needing focus.
            typeof(PCanvas).GetMethod("OnKeyDown", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(canvas, new object[] { new KeyEventArgs(keys) });
        }

        /// <summary>
        /// The cast throws if the item's Tag holds anything but a map shape.
        /// </summary>
        private static SYRITIAShapeBase shape(SceneryBase item) => (SYRITIAShapeBase)item.Tag;

        /// <summary>
        /// True while the shape is among its layer's nodes; a deleted shape drops out, and undo
        /// puts it back.
        /// </summary>
        private static bool onMap(SYRITIAShapeBase shape) => G.Layers.GetLayer(shape).AllNodes.Contains(shape);

        [Fact]
        public void OpenedAirportIsDrawnThroughItsShapes()
        {
            var shapes = U.GetSyritiaNodeList(FSEnvironment.SceneryFile);
            // There is exactly one shape for each placed object, and the parking collection adds
            // none of its own. Sorting makes the check independent of list order.
            Assert.Equal(new[] { ShapeType.Helipad, ShapeType.Parking, ShapeType.Runway, ShapeType.Start, ShapeType.Tower, ShapeType.Windsock }, shapes.Select(s => s.ShapeType).OrderBy(t => t).ToArray());
            Assert.All(shapes, s => Assert.True(onMap(s)));
            // The runway's REIL and ODALS lights: a REIL pair each, and the ODALS strobes.
            var runwayNodes = shapes.Single(s => s.ShapeType == ShapeType.Runway).AllNodes;
            Assert.Equal(2, runwayNodes.OfType<SYRITIARunwayReilLights>().Count());
            Assert.Equal(9, runwayNodes.OfType<SYRITIAGroundStrobe>().Count());
            // Extra-huge centre lights are drawn larger than huge ones, whose dots are 2 m across.
            Runway runway = FSEnvironment.CurrentAirport.Items.OfType<Runway>().Single();
            runway.Lighting.CenterLights = WelnoVex.Flightsim.Enumerations.RunwayLightType.Xhuge;
            // Draw runs again so that the changed centre-light size reaches the nodes checked
            // below.
            shape(runway).Draw(DrawType.Normal);
            Assert.All(shape(runway).AllNodes.OfType<SYRITIARunwayCenterLights>().Single().AllNodes.OfType<SYRITIAGroundLight>(), l => Assert.True(l.Width > 2, l.Width.ToString()));
            // The tower is 55.6 m north and 75.3 m west of the reference point, drawn at that offset.
            Assert.Equal(-75.28, shape(tower).OffsetX, 1);
            Assert.Equal(-55.57, shape(tower).OffsetY, 1);
        }

        [Fact]
        public void ScreenPointGivesItsCoordinatesInTheStatusBar()
        {
            // 100 pixels right of and 50 above the middle, at 1 pixel per metre: 100 m east and
            // 50 m north, at 75277.9 m per degree of longitude (at 47.45°) and 111130.6 m per
            // degree of latitude.
            mouse("MouseMove", new Point(canvas.Width / 2 + 100, canvas.Height / 2 - 50), MouseButtons.None);
            // 50 / 111130.6 is 0.00045 degrees, so the pointer is at 47.45045.
            Assert.Equal(47.450450, G.MouseCoordinates.Latitude.Decimal, 5);
            // 100 / 75277.92 is 0.0013284 degrees east of -122.3.
            Assert.Equal(-122.298672, G.MouseCoordinates.Longitude.Decimal, 5);
            // Contains matches the leading digits, whatever further digits the status bar shows.
            Assert.Contains("N47.4504", main.Controls.OfType<StatusStrip>().Single().Items[1].Text);
        }

        [Fact]
        public void WheelZoomsAboutThePointerAndRightDragPans()
        {
            var at = new Point(canvas.Width / 2 + 100, canvas.Height / 2);
            mouse("MouseWheel", at, MouseButtons.None, 120);
            // One wheel notch of 120 takes the zoom from 1 to 1.25.
            Assert.Equal(1.25f, G.CurrentZoom, 3);
            mouse("MouseMove", at, MouseButtons.None);
            // Zooming keeps the point under the pointer in place, so the longitude still reads 100
            // m east of the reference point.
            Assert.Equal(-122.298672, G.MouseCoordinates.Longitude.Decimal, 5);

            drag(at, new Point(at.X + 50, at.Y), MouseButtons.Right);
            mouse("MouseMove", at, MouseButtons.None);
            // The map moved 50 pixels right: the pointer is 40 m (50 / 1.25) further west.
            Assert.Equal(-122.298672 - 40 / 75277.92, G.MouseCoordinates.Longitude.Decimal, 5);
            key(Keys.Subtract);
            Assert.Equal(1f, G.CurrentZoom, 3);
        }

        [Fact]
        public void ClickSelectsOneAndTheEmptyMapClears()
        {
            click(pixel(tower));
            // A plain click replaces the selection with the one shape under the pointer.
            Assert.Equal(new[] { shape(tower) }, G.Selection.Items);
            Assert.True(shape(tower).IsSelected);
            click(pixel(parking));
            Assert.Equal(new[] { shape(parking) }, G.Selection.Items);
            Assert.False(shape(tower).IsSelected);
            // With true, the click toggles: here it adds the tower, giving two, and the next call
            // takes the parking spot out.
            G.Selection.Click(shape(tower), true);
            Assert.Equal(2, G.Selection.Count);
            G.Selection.Click(shape(parking), true);
            Assert.Equal(new[] { shape(tower) }, G.Selection.Items);
            // 200 m south of the reference point is clear of the 45 m-wide runway. The objects
            // placed to the south lie hundreds of metres east or west of it.
            click(new Point(canvas.Width / 2, canvas.Height / 2 + 200));
            Assert.False(G.Selection.GotSelected);
        }

        [Fact]
        public void RubberBandSelectsWhatLiesWithin()
        {
            // From north-west of the tower to east of the parking spot: the runway reaches out of it.
            Point t = pixel(tower), p = pixel(parking);
            // The tower is at about (-75, -56) metres and the parking spot at (75, -111). The band
            // therefore runs from about (-95, -141) to (105, -41).
            drag(new Point(t.X - 20, p.Y - 30), new Point(p.X + 30, t.Y + 15));
            Assert.Equal(new[] { ShapeType.Parking, ShapeType.Tower }, G.Selection.Items.Select(s => s.ShapeType).OrderBy(x => x).ToArray());
        }

        [Fact]
        public void DragMovesTheObjectAndSaveWritesItThenUndoAndRedo()
        {
            double latitude = tower.Position.Latitude.Decimal, longitude = tower.Position.Longitude.Decimal;
            Point from = pixel(tower);
            drag(from, new Point(from.X + 40, from.Y));
            // 40 m east at 47.45°: 40 / 75277.9 degrees.
            Assert.Equal(longitude + 0.00053136, tower.Position.Longitude.Decimal, 6);
            Assert.Equal(latitude, tower.Position.Latitude.Decimal, 6);
            // After rounding, the tower's pixel is exactly 40 to the right of where it started.
            Assert.Equal(new Point(from.X + 40, from.Y), pixel(tower));
            Assert.True(main.SaveProject(false));
            // Reading the saved file back from disk shows that the new longitude was written, not
            // just held in memory.
            Tower saved = SceneryFile.Open(file).Items.OfType<Airport>().Single().Items.OfType<Tower>().Single();
            Assert.Equal(longitude + 0.00053136, saved.Position.Longitude.Decimal, 6);

            Assert.True(G.UndoRedoManager.CanUndo);
            main.UndoMap();
            // Undo restores the longitude to nine decimals, and the shape's drawn offset with it.
            Assert.Equal(longitude, tower.Position.Longitude.Decimal, 9);
            Assert.Equal(-75.28, shape(tower).OffsetX, 1);
            main.RedoMap();
            Assert.Equal(longitude + 0.00053136, tower.Position.Longitude.Decimal, 6);
            // Redo used up the only undone step.
            Assert.False(G.UndoRedoManager.CanRedo);
        }

        [Fact]
        public void DeleteRemovesTheSelectionAsOneStepThatUndoBringsBack()
        {
            SYRITIAShapeBase towerShape = shape(tower), parkingShape = shape(parking);
            Point t = pixel(tower), p = pixel(parking);
            // The same rubber band as in RubberBandSelectsWhatLiesWithin selects the tower and the
            // parking spot.
            drag(new Point(t.X - 20, p.Y - 30), new Point(p.X + 30, t.Y + 15));
            key(Keys.Delete);
            // The fields still point at the deleted objects, so they are looked up again.
            findObjects();
            Assert.Null(tower);
            Assert.Null(parking);
            Assert.False(onMap(towerShape) || onMap(parkingShape));

            main.UndoMap();
            findObjects();
            // Undo puts back the same shape objects, not new ones.
            Assert.Same(towerShape, shape(tower));
            Assert.Same(parkingShape, shape(parking));
            Assert.True(onMap(towerShape) && onMap(parkingShape));
            // CanUndo is false after a single undo, so both deletions were one step and the
            // rubber-band selection added none.
            Assert.False(G.UndoRedoManager.CanUndo);

            main.RedoMap();
            findObjects();
            Assert.Null(tower);
            Assert.Null(parking);
        }

        [Fact]
        public void NothingIsDeletedWhileADragIsUnderWay()
        {
            click(pixel(tower));
            // While a drag is under way, DeleteSelection must remove nothing and record no undo
            // step.
            G.DragStatus = SYRITIADragStatus.Dragging;
            try
            {
                main.DeleteSelection();
            }
            finally
            {
                // G is static and outlives this test, so the drag status is restored even if
                // DeleteSelection throws.
                G.DragStatus = SYRITIADragStatus.NotDragging;
            }
            findObjects();
            Assert.NotNull(tower);
            Assert.False(G.UndoRedoManager.CanUndo);
        }

        [Fact]
        public void OnlyThePointerModeSelectsAndMoves()
        {
            // In Measure mode, the same 40-pixel drag that moves the tower in pointer mode neither
            // selects nor moves it.
            G.CurrentMode = ModeType.Measure;
            double longitude = tower.Position.Longitude.Decimal;
            Point from = pixel(tower);
            drag(from, new Point(from.X + 40, from.Y));
            Assert.False(G.Selection.GotSelected);
            Assert.Equal(longitude, tower.Position.Longitude.Decimal, 9);
        }
    }
}
