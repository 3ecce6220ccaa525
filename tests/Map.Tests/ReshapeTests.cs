using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Event;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Interfaces;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Enumerations;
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
    /// Reshaping what the map draws: an apron's corners and a fence's edges, a runway's handle,
    /// the runway's lights as an opened project first draws them, and a taxi path between its
    /// points; on a project opened at one pixel per metre with the reference point in the middle.
    /// </summary>
    [Collection("Editor")]
    public class ReshapeTests : MapTestBase
    {
        private Airport airport;

        public ReshapeTests(EditorFixture editor)
        {
            airport = new Airport { ICAO = "KRSH", AirportName = "Reshape Field", Latitude = 47.45, Longitude = -122.3 };
            var project = new SceneryFile { ProjectName = "KRSH" };
            add(project, airport);
            // An apron 40 m square north-west of the reference point, a fence south of it.
            var apron = new Apron();
            var fence = new Fence();
            add(airport, apron);
            add(airport, fence);
            foreach (Point p in new[] { new Point(-100, -100), new Point(-60, -100), new Point(-60, -60), new Point(-100, -60) })
                apron.AddItem("Vertex").Position = coordinates(p);
            foreach (Point p in new[] { new Point(-100, 100), new Point(0, 100), new Point(0, 150) })
                fence.AddItem("Vertex").Position = coordinates(p);
            // A runway 1000 m long east-west, 300 m north of the reference point, lit.
            var runway = new Runway { Length = 1000, Width = 45, Position = coordinates(new Point(0, -300)) };
            add(airport, runway);
            runway.Heading = 90;
            runway.Lighting.EdgeLights = RunwayLightType.Medium;
            runway.PrimaryApproachLights.Active = true;
            runway.PrimaryApproachLights.LightType = ApproachLightType.Alsf2;
            open(project, Path.Combine(Path.GetDirectoryName(editor.VersionFolder), "krsh-" + Guid.NewGuid().ToString("N") + ".ad4"));
            airport = FSEnvironment.CurrentAirport;
        }

        private static void add(SceneryBase parent, SceneryBase item)
        {
            item.Parent = parent;
            parent.Items.Add(item);
        }

        /// <summary>The coordinates dx metres east and dy metres south of the reference point.</summary>
        private static FSPoint coordinates(Point p) => new FSPoint(47.45 - p.Y / 111130.6, -122.3 + p.X / 75277.92);

        /// <summary>The canvas pixel of a point on the map, in metres from the reference point.</summary>
        private Point pixel(PointF offset) => new Point((int)Math.Round(canvas.Width / 2f + offset.X), (int)Math.Round(canvas.Height / 2f + offset.Y));

        private static PointF offset(SceneryBase item) => CoordinateTransforms.CoordinatesToOffsetXY(item, FSEnvironment.CoordMathMethod);

        private void drag(Point from, params Point[] through)
        {
            mouse("MouseDown", from);
            foreach (Point p in through) mouse("MouseMove", p);
            mouse("MouseUp", through.Last());
        }

        [Fact]
        public void ACornerDraggedMovesItsVertexAndAnEdgeTakesANewOne()
        {
            Apron apron = airport.Items.OfType<Apron>().Single();
            var shape = (SYRITIAApron)apron.Tag;
            click(new Point(canvas.Width / 2 - 80, canvas.Height / 2 - 80));
            Assert.Equal(new SYRITIAShapeBase[] { shape }, G.Selection.Items);
            // Selected, the apron shows its corners on the map, in front of its edges.
            Assert.All(shape.VertexList, v => Assert.True(G.Layers.GetLayer(v).AllNodes.Contains(v)));

            // The north-east corner dragged 30 m east: its vertex moves, the others stay.
            Point corner = pixel(offset(apron.Items[1]));
            drag(corner, new Point(corner.X + 10, corner.Y), new Point(corner.X + 30, corner.Y));
            Assert.Equal(new[] { -100f, -30, -60, -100 }, apron.Items.Select(v => (float)Math.Round(offset(v).X)));
            Assert.Equal(new[] { shape }, G.Selection.Items);
            main.UndoMap();
            Assert.Equal(new[] { -100f, -60, -60, -100 }, apron.Items.Select(v => (float)Math.Round(offset(v).X)));

            // A click on the fence's first edge 30 m from its start: a vertex in line there.
            Fence fence = airport.Items.OfType<Fence>().Single();
            var fenceShape = (SYRITIAFence)fence.Tag;
            var args = (PInputEventArgs)Activator.CreateInstance(typeof(PInputEventArgs), true);
            typeof(PInputEventArgs).GetProperty("Position").SetValue(args, new PointF(-70, 103));
            ((IVertexBasedShape)fenceShape).InsertVertex(fenceShape.EdgeList[0], args);
            Assert.Equal(4, fence.Items.Count);
            Assert.Equal(-70, offset(fence.Items[1]).X, 0);
            Assert.Equal(100, offset(fence.Items[1]).Y, 0);
            Assert.Equal(4, fenceShape.VertexList.Count);
        }

        [Fact]
        public void TheRunwaysHandleTurnsItAboutItsMiddle()
        {
            Runway runway = airport.Items.OfType<Runway>().Single();
            var shape = (SYRITIARunway)runway.Tag;
            Point middle = pixel(offset(runway));
            click(middle);
            // The handle stands on the heading line, 15 m past the runway's end.
            RectangleF handle = shape.AllNodes.OfType<SYRITIAHandle>().Single().GlobalBounds;
            Point from = pixel(new PointF(handle.X + handle.Width / 2, handle.Y + handle.Height / 2));
            Assert.Equal(middle.X + 515, from.X);
            // A quarter turn clockwise about the middle: the runway now heads south.
            drag(from, new Point(middle.X + 364, middle.Y + 364), new Point(middle.X, middle.Y + 515));
            Assert.Equal(180, runway.Heading, 0);
            Assert.Equal("18/36", runway.RunwayName);
            Assert.Equal(new SYRITIAShapeBase[] { shape }, G.Selection.Items);
            main.UndoMap();
            Assert.Equal(90, runway.Heading, 6);
        }

        [Fact]
        public void AnOpenedRunwayDrawsItsLightsAtItsEndsAndEdges()
        {
            var shape = (SYRITIARunway)airport.Items.OfType<Runway>().Single().Tag;
            RectangleF edges = shape.AllNodes.OfType<SYRITIARunwayEdgeLights>().Single().AllNodes.Cast<PNode>()
                .Select(n => n.GlobalBounds).Where(b => b.Width > 0).Aggregate(RectangleF.Union);
            RectangleF approach = shape.AllNodes.OfType<SYRITIARunwayApproachLights>().Single().AllNodes.Cast<PNode>()
                .Select(n => n.GlobalBounds).Where(b => b.Width > 0).Aggregate(RectangleF.Union);
            // The edge lights run the runway's 1000 m; the approach lights start past its end.
            Assert.InRange(edges.Width, 950, 1010);
            Assert.True(approach.Left >= 495 || approach.Right <= -495, approach.ToString());
        }

        [Fact]
        public void ADraggedTaxiPathLeavesItsPointsWhereTheyWere()
        {
            main.MainMenuStrip.Items.OfType<ToolStripMenuItem>().Single(i => i.Text == "&Objects").DropDownItems
                .OfType<ToolStripMenuItem>().Single(i => i.Text == "Taxiway").PerformClick();
            Point start = pixel(new PointF(100, 0)), end = pixel(new PointF(200, 0));
            click(start);
            doubleClick(end);
            TaxiwayPath path = U.GetTaxiPathList().Single();
            TaxiwayPoint first = U.GetTaxiPointList().Single(p => p.Index == path.PathStart);
            Assert.NotSame(first.Position, path.Position);

            Point middle = pixel(new PointF(150, 0));
            click(middle);
            drag(middle, new Point(middle.X, middle.Y + 10), new Point(middle.X, middle.Y + 40));
            Assert.Equal(new[] { 100f, 200 }, U.GetTaxiPointList().Select(p => (float)Math.Round(offset(p).X)));
            Assert.All(U.GetTaxiPointList(), p => Assert.Equal(0, offset(p).Y, 1));
            // The path's line stays between its points.
            var line = (SYRITIAShapeBase)path.Tag;
            Assert.Equal(((SYRITIAShapeBase)first.Tag).Offset, new PointF(line.OffsetX, line.OffsetY));
        }
    }
}
