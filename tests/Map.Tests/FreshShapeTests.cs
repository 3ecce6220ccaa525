/*
 * Draws shapes on an empty airport the way a user would, by picking a kind in the Objects menu and
 * clicking its points, then drags, turns or locks them. Results are read back as offsets in metres
 * from the reference point and rounded to whole metres before comparing. Each test gets a fresh
 * instance and a file name with a new Guid, so no test reads another's file.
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
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using Editor.Tests;
using Xunit;

namespace Map.Tests
{
    /// <summary>
    /// Shapes drawn from the Objects menu on an empty airport, then moved, turned and locked; shown
    /// at one pixel per metre with the reference point in the middle.
    /// </summary>
    [Collection("Editor")]
    public class FreshShapeTests : MapTestBase
    {
        private readonly Airport airport;

        public FreshShapeTests(EditorFixture editor)
        {
            var project = new SceneryFile { ProjectName = "KNEW" };
            airport = new Airport { ICAO = "KNEW", AirportName = "New Field", Latitude = 47.45, Longitude = -122.3, Parent = project };
            project.Items.Add(airport);
            open(project, Path.Combine(Path.GetDirectoryName(editor.VersionFolder), "knew-" + Guid.NewGuid().ToString("N") + ".ad4"));
            // Rebound to the airport the editor holds after open, so later lookups search the
            // airport the map edits.
            airport = FSEnvironment.CurrentAirport;
        }

        private static PointF offset(SceneryBase item) => CoordinateTransforms.CoordinatesToOffsetXY(item, FSEnvironment.CoordMathMethod);

        private void drag(Point from, Point through, Point to)
        {
            // The release comes at the last point moved to, so `to` is where the dragged item ends
            // up.
            mouse("MouseDown", from);
            mouse("MouseMove", through);
            mouse("MouseMove", to);
            mouse("MouseUp", to);
        }

        /// <summary>Chooses the kind in the Objects menu, clicks each point and double-clicks the last.</summary>
        private void draw(string kind, params Point[] points)
        {
            menu("&Objects", kind);
            // With one point nothing is clicked and that point is only double-clicked; with none,
            // Last throws.
            foreach (Point p in points.Take(points.Length - 1)) click(p);
            doubleClick(points.Last());
        }

        private Apron drawApron()
        {
            // A right triangle with 40 m legs north-west of the reference point; its vertex X
            // offsets are -100, -60 and -60.
            draw("Apron", at(-100, -100), at(-60, -100), at(-60, -60));
            return airport.Items.OfType<Apron>().Single();
        }

        [Fact]
        public void AFreshApronShowsItsCornersAndDragsWhole()
        {
            Apron apron = drawApron();
            var shape = (SYRITIAApron)apron.Tag;
            // (-70, -90) lies inside the triangle, below its long side from (-100, -100) to (-60,
            // -60), so the click lands on the apron's body and not on a corner.
            click(at(-70, -90));
            Assert.Equal(new SYRITIAShapeBase[] { shape }, G.Selection.Items);
            Assert.All(shape.VertexList, v => Assert.True(G.Layers.GetLayer(v).AllNodes.Contains(v)));
            drag(at(-70, -90), at(-60, -90), at(-40, -90));
            // The drag is 30 m east, so every vertex shifts by 30: -100 becomes -70, and both -60s
            // become -30.
            Assert.Equal(new[] { -70f, -30, -30 }, apron.Items.Select(v => (float)Math.Round(offset(v).X)));
        }

        [Fact]
        public void ADraggedFenceStandsAtItsVerticesCentroid()
        {
            draw("Boundary Fence", at(0, 100), at(100, 100), at(100, 160));
            Fence fence = airport.Items.OfType<Fence>().Single();
            menu("&Mode", "Pointer");
            // (50, 100) is the middle of the fence's first edge, which runs from (0, 100) to (100,
            // 100).
            click(at(50, 100));
            drag(at(50, 100), at(60, 100), at(80, 100));
            Assert.Equal(new[] { 30f, 130, 130 }, fence.Items.Select(v => (float)Math.Round(offset(v).X)));
            // The fence's own position is the mean of its moved vertices: X is (30 + 130 + 130) /
            // 3 = 96.7 and Y is (100 + 100 + 160) / 3 = 120.
            Assert.Equal(96.7, offset(fence).X, 1);
            Assert.Equal(120, offset(fence).Y, 1);
        }

        [Fact]
        public void AnEffectTurnedByItsHandleIsUndone()
        {
            menu("&Objects", "Effect");
            click(at(100, 0));
            // The effect is looked up among the project's items, not the airport's.
            SceneryBase effect = airport.Parent.Items.Single(i => i.Type == SceneryObjectType.Effect);
            click(at(100, -8));
            // The handle stands 25 m ahead of the effect; a quarter turn clockwise heads it east.
            drag(at(100, -25), at(118, -18), at(125, 0));
            Assert.Equal(90, effect.Heading, 0);
            main.UndoMap();
            Assert.Equal(0, effect.Heading, 6);
        }

        [Fact]
        public void ALockedApronsCornerStays()
        {
            Apron apron = drawApron();
            apron.LockStatus = LockStatus.Locked;
            click(at(-70, -90));
            drag(at(-60, -100), at(-50, -100), at(-30, -100));
            Assert.Equal(new[] { -100f, -60, -60 }, apron.Items.Select(v => (float)Math.Round(offset(v).X)));
        }
    }
}
