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
    public class FreshShapeTests : IDisposable
    {
        private readonly MainEditor main;
        private readonly Airport airport;

        public FreshShapeTests(EditorFixture editor)
        {
            var project = new SceneryFile { ProjectName = "KNEW" };
            airport = new Airport { ICAO = "KNEW", AirportName = "New Field", Latitude = 47.45, Longitude = -122.3, Parent = project };
            project.Items.Add(airport);
            string file = Path.Combine(Path.GetDirectoryName(editor.VersionFolder), "knew-" + Guid.NewGuid().ToString("N") + ".ad4");
            project.Save(file);
            main = new MainEditor();
            main.Show();
            main.OpenProject(file);
            main.CenterMap(1f);
            G.CurrentMode = ModeType.Pointer;
            Application.DoEvents();
            airport = FSEnvironment.CurrentAirport;
        }

        public void Dispose()
        {
            G.ProjectIsDirty = false;
            main.Close();
        }

        private PCanvas canvas => main.Canvas;

        /// <summary>The canvas pixel x metres east and y metres south of the reference point.</summary>
        private Point at(int x, int y) => new Point(canvas.Width / 2 + x, canvas.Height / 2 + y);

        private static PointF offset(SceneryBase item) => CoordinateTransforms.CoordinatesToOffsetXY(item, FSEnvironment.CoordMathMethod);

        private void mouse(string what, Point p, int clicks = 1)
        {
            typeof(PCanvas).GetMethod("On" + what, BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(canvas, new object[] { new MouseEventArgs(MouseButtons.Left, clicks, p.X, p.Y, 0) });
        }

        private void click(Point p)
        {
            mouse("MouseDown", p);
            mouse("MouseUp", p);
        }

        private void drag(Point from, Point through, Point to)
        {
            mouse("MouseDown", from);
            mouse("MouseMove", through);
            mouse("MouseMove", to);
            mouse("MouseUp", to);
        }

        private void choose(string kind, string menu = "&Objects")
        {
            main.MainMenuStrip.Items.OfType<ToolStripMenuItem>().Single(i => i.Text == menu).DropDownItems
                .OfType<ToolStripMenuItem>().Single(i => i.Text == kind).PerformClick();
        }

        /// <summary>Chooses the kind in the Objects menu, clicks each point and double-clicks the last.</summary>
        private void draw(string kind, params Point[] points)
        {
            choose(kind);
            foreach (Point p in points) click(p);
            mouse("MouseDown", points.Last());
            mouse("MouseDoubleClick", points.Last(), 2);
            mouse("MouseUp", points.Last());
        }

        private Apron drawApron()
        {
            draw("Apron", at(-100, -100), at(-60, -100), at(-60, -60));
            return airport.Items.OfType<Apron>().Single();
        }

        [Fact]
        public void AFreshApronShowsItsCornersAndDragsWhole()
        {
            Apron apron = drawApron();
            var shape = (SYRITIAApron)apron.Tag;
            click(at(-70, -90));
            Assert.Equal(new SYRITIAShapeBase[] { shape }, G.Selection.Items);
            Assert.All(shape.VertexList, v => Assert.True(G.Layers.GetLayer(v).AllNodes.Contains(v)));
            drag(at(-70, -90), at(-60, -90), at(-40, -90));
            Assert.Equal(new[] { -70f, -30, -30 }, apron.Items.Select(v => (float)Math.Round(offset(v).X)));
        }

        [Fact]
        public void ADraggedFenceStandsAtItsVerticesCentroid()
        {
            draw("Boundary Fence", at(0, 100), at(100, 100), at(100, 160));
            Fence fence = airport.Items.OfType<Fence>().Single();
            choose("Pointer", "&Mode");
            click(at(50, 100));
            drag(at(50, 100), at(60, 100), at(80, 100));
            Assert.Equal(new[] { 30f, 130, 130 }, fence.Items.Select(v => (float)Math.Round(offset(v).X)));
            Assert.Equal(96.7, offset(fence).X, 1);
            Assert.Equal(120, offset(fence).Y, 1);
        }

        [Fact]
        public void AnEffectTurnedByItsHandleIsUndone()
        {
            choose("Effect");
            click(at(100, 0));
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
