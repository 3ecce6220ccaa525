/*
 * Adds objects through the Objects menu and map clicks: an approach, an exclusion rectangle,
 * boundary and blast fences, a ground line and ground polygons. Each test then checks the scenery
 * records, their map shapes, the selection and what a Save and reopen keeps. The ground line and
 * polygon tests work inside the SYRITIA-GP Ground Poly Editor, a modal dialog that opens during
 * the finishing click. So inGpEditor arms a timer before that click, and the step it was given
 * runs once the dialog is up. press, gpObject and asphaltAndSave act on that dialog, and
 * newGroundPolygon feeds two tests.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;
using Xunit;

namespace Objects.Tests
{
    /// <summary>
    /// The approach, exclusion rectangle, boundary and blast fences and ground line added from the
    /// Objects menu; ground polygons picked on the map and edited in part 001's editor.
    /// </summary>
    public partial class ObjectsTests
    {
        /// <summary>
        /// Reaches public and non-public, static and instance members, because the tests read
        /// dialog fields such as gpObj, Poly and Vertex and invoke Control's protected mouse
        /// handlers.
        /// </summary>
        private const BindingFlags Any = BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static;

        /// <summary>Runs the step in part 001's editor once it shows (a modal dialog, so from a timer).</summary>
        private static void inGpEditor(Action<Form> step)
        {
            // A WinForms timer, armed before the click that opens the dialog: ShowDialog blocks
            // the caller, but its message loop still dispatches the ticks, so the step runs while
            // the dialog is shown.
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                // Matched by visibility and title prefix; ticks before the dialog appears just
                // return, and polling goes on every 50 ms.
                Form form = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.Text.StartsWith("SYRITIA-GP Ground Poly Editor"));
                if (form == null) return;
                // Stopped before the step, so later ticks cannot run it a second time while the
                // dialog is still open.
                timer.Stop();
                step(form);
            };
            timer.Start();
        }

        /// <summary>
        /// Searches nested containers and takes the first match; an unknown name throws on the [0]
        /// index, and a control that is not a Button fails the cast.
        /// </summary>
        private static void press(Form form, string button) => ((Button)form.Controls.Find(button, true)[0]).PerformClick();

        /// <summary>
        /// gpObj is read as a static field (null target), so the value is what the dialog class
        /// holds, not a member of this form instance.
        /// </summary>
        private static object gpObject(Form form) => form.GetType().GetField("gpObj", Any).GetValue(null);

        private static void asphaltAndSave(Form form)
        {
            var texture = (ComboBox)form.Controls.Find("cbTexture_Main", true)[0];
            // FindStringExact gives -1 when no item is exactly ASPHALT, which leaves nothing
            // selected instead of throwing.
            texture.SelectedIndex = texture.FindStringExact("ASPHALT");
            press(form, "btnSave");
        }

        /// <summary>
        /// Clicks (0,0) and (100,0), then double-clicks (50,80) to finish a triangle, saving it as
        /// asphalt in the dialog that opens. Returns the project's CustomGroundPoly, and Single
        /// fails unless there is exactly one.
        /// </summary>
        private CustomGroundPoly newGroundPolygon()
        {
            // The properties dialog the program makes at start, which the map's Edit needs.
            if (G.PropertyDialog == null) G.PropertyDialog = new SYRITIACommonPropertiesDialog();
            menu("Custom Ground Polygon");
            click(at(0, 0));
            click(at(100, 0));
            // Must come before the double-click, since the modal dialog opens during it and would
            // block any later call.
            inGpEditor(asphaltAndSave);
            doubleClick(at(50, 80));
            return FSEnvironment.SceneryFile.Items.OfType<CustomGroundPoly>().Single();
        }

        /// <summary>
        /// Text of the first item over all the main form's status strips; the cancel test checks it
        /// for the word added.
        /// </summary>
        private string status => main.Controls.OfType<StatusStrip>().SelectMany(s => s.Items.Cast<ToolStripItem>()).First().Text;

        [Fact]
        public void ApproachIsDrawnByItsLegsFromThePlaceClickedAndOpensInTheApproachEditor()
        {
            menu("Approach");
            // One click places the whole approach, with the clicked point as its first fix.
            click(at(300, -200));
            Approach approach = airport.Items.OfType<Approach>().Single();
            Assert.Equal(LegType.IF, ((Leg)approach.Items[0]).LegType);
            // IAF (300, -200) to FAF (150, -100) to MAP, the airport reference point.
            RectangleF second = shape(approach.Items[2]).Bounds;
            // Each checked edge may be up to one map unit off; the bottom is not checked.
            Assert.True(Math.Abs(second.Left) < 1 && Math.Abs(second.Right - 150) < 1 && Math.Abs(second.Top + 100) < 1, second.ToString());
            // (75,-50) is the midpoint of FAF (150,-100) and MAP (0,0), so this click picks the
            // shape of leg 2.
            click(at(75, -50));
            Assert.Same(shape(approach.Items[2]), G.Selection.FirstSelected);
            // With the leg selected, the canvas context menu's Edit Approach entry must open the
            // editor on the leg's parent approach, checked by reference.
            main.Canvas.ContextMenuStrip.Items.Cast<ToolStripItem>().Single(i => i.Text == "Edit &Approach...").PerformClick();
            MainEditor.ApproachEditor editor = Application.OpenForms.OfType<MainEditor.ApproachEditor>().Single();
            Assert.Same(approach, editor.Approach);
            editor.Close();
            // A second approach flies through fixes of its own: IAF2 (-300, 200) to FAF2 (-150, 100).
            menu("Approach");
            click(at(-300, 200));
            // Leg 1 of the second approach runs IAF2 to FAF2: left -300, bottom 200, top 100; the
            // right edge is not checked.
            RectangleF first = shape(airport.Items.OfType<Approach>().Last().Items[1]).Bounds;
            Assert.True(Math.Abs(first.Left + 300) < 1 && Math.Abs(first.Bottom - 200) < 1 && Math.Abs(first.Top - 100) < 1, first.ToString());
            // After reopen, the FAF-to-MAP leg of the first approach is drawn again with non-empty
            // bounds.
            Approach read = reopen().Items.OfType<Airport>().Single().Items.OfType<Approach>().First();
            Assert.False(shape(read.Items[2]).Bounds.IsEmpty);
        }

        [Fact]
        public void ExclusionRectangleIsDraggedOnTheMapListedAndDrawnAgainOnOpen()
        {
            menu("Exclusion Rectangle");
            // Dragging from (-100,-50) to (100,50) gives a 200 by 100 rectangle, compared to the
            // nearest metre.
            drag(at(-100, -50), at(100, 50));
            ExclusionRectangle exclude = FSEnvironment.SceneryFile.Items.OfType<ExclusionRectangle>().Single();
            Assert.Equal(200, exclude.ExcludeWidth, 0);
            Assert.Equal(100, exclude.ExcludeHeight, 0);
            Assert.True(onMap(exclude));
            // FullBounds is rounded to whole units, so the comparison with the dragged rectangle
            // is exact.
            Assert.Equal(new RectangleF(-100, -50, 200, 100), Rectangle.Round(shape(exclude).FullBounds));
            // Adding the rectangle leaves nothing selected.
            Assert.Empty(G.Selection.Items);
            var lister = main.ShowList(ListType.Exclusions);
            // The list window's objectList1 field is read by reflection; one row means the
            // rectangle is listed.
            Assert.Equal(1, ((BrightIdeasSoftware.ObjectListView)lister.GetType().GetField("objectList1", Any).GetValue(lister)).Items.Count);
            lister.Close();
            Assert.True(onMap(reopen().Items.OfType<ExclusionRectangle>().Single()));
        }

        [Fact]
        public void BoundaryAndBlastFencesAreDrawnWithTheirKindsAndCentred()
        {
            menu("Boundary Fence");
            // Each fence is a click and a finishing double-click, so it has two points.
            click(at(0, -100));
            doubleClick(at(200, -100));
            menu("Blast Fence");
            click(at(0, 100));
            doubleClick(at(100, 100));
            // The boundary fence is stored as FenceNoClamp and the blast fence as FenceBlast, in
            // the order added.
            Assert.Equal(new[] { SceneryObjectType.FenceNoClamp, SceneryObjectType.FenceBlast }, airport.Items.OfType<Fence>().Select(f => f.Type).ToArray());
            // The fence's own position, turned into map offsets, is the midpoint of its ends:
            // (0,-100) and (200,-100) give (100,-100).
            PointF middle = CoordinateTransforms.CoordinatesToOffsetXY(airport.Items.OfType<Fence>().First(), FSEnvironment.CoordMathMethod);
            Assert.Equal(100, middle.X, 0);
            Assert.Equal(-100, middle.Y, 0);
            Airport read = reopen().Items.OfType<Airport>().Single();
            Assert.Equal(new[] { SceneryObjectType.FenceNoClamp, SceneryObjectType.FenceBlast }, read.Items.OfType<Fence>().Select(f => f.Type).ToArray());
            Assert.All(read.Items.OfType<Fence>(), f => Assert.True(onMap(f)));
        }

        [Fact]
        public void GroundLineIsDrawnPointByPointAndMadeAsALineInPartOnesEditor()
        {
            menu("Custom Ground Line");
            click(at(0, 0));
            // -2 is a sentinel: if the dialog step never runs, the check that type is 1 fails.
            int type = -2;
            inGpEditor(form =>
            {
                // Reads the Type field of the dialog's gp object; for a ground line the test
                // expects 1.
                type = (int)gpObject(form).GetType().GetField("Type", Any).GetValue(gpObject(form));
                var width = form.Controls.Find("tbLineWidth", true)[0];
                // Focusing the box, typing and moving on with SelectNextControl act as a user
                // tabbing out after typing, not just a set Text.
                width.Focus();
                width.Text = "4";
                form.SelectNextControl(width, true, true, true, true);
                ((ComboBox)form.Controls.Find("cbTexture_Main", true)[0]).SelectedIndex = ((ComboBox)form.Controls.Find("cbTexture_Main", true)[0]).FindStringExact("LINES");
                ((ComboBox)form.Controls.Find("cbLineType", true)[0]).SelectedIndex = ((ComboBox)form.Controls.Find("cbLineType", true)[0]).FindStringExact("Centre");
                press(form, "btnSave");
            });
            // The double-click adds the second point and opens the dialog, so the line has two
            // items.
            doubleClick(at(150, 50));
            Assert.Equal(1, type);
            CustomGroundLine line = FSEnvironment.SceneryFile.Items.OfType<CustomGroundLine>().Single();
            Assert.Equal(2, line.Items.Count);
            Assert.Equal("LINES", line.MainTexture);
            // The line's Tag is its map shape, a SYRITIACustomGroundLine.
            Assert.IsType<SYRITIACustomGroundLine>(line.Tag);
            Assert.True(onMap(reopen().Items.OfType<CustomGroundLine>().Single()));
        }

        [Fact]
        public void GroundPolygonPickedOnTheMapOpensPartOnesEditorOnDoubleClick()
        {
            CustomGroundPoly poly = newGroundPolygon();
            // Cleared so the selection afterwards comes only from the next click.
            G.Selection.ClearAll();
            // At y 20 the triangle (0,0), (100,0), (50,80) spans x 12.5 to 87.5, so (50,20) hits
            // the polygon, whose shape is its Tag.
            click(at(50, 20));
            Assert.Same(poly.Tag, G.Selection.FirstSelected);
            // Set only by the dialog step, so it proves the double-click opened the editor; Cancel
            // then closes it.
            bool opened = false;
            inGpEditor(form => { opened = true; press(form, "btnCancel"); });
            doubleClick(at(50, 20));
            Assert.True(opened);
        }

        /// <summary>
        /// A vertex dragged in part 001's editor moves on the texture (its U and V), not on the
        /// ground; OK keeps the record it confirms, and Save keeps that.
        /// </summary>
        [Fact]
        public void VertexDraggedInPartOnesEditorIsKeptInTheRecordAndTheSavedProject()
        {
            CustomGroundPoly poly = newGroundPolygon();
            // The record's text lines before the edit, for comparing line by line afterwards.
            string[] before = poly.GpData;
            click(at(50, 20));
            inGpEditor(form =>
            {
                // Walks the dialog's gp object by reflection: its Poly list, the first poly, that
                // poly's Vertex list and vertex 0's X and Y, used as pixel positions in pbData.
                object gp = gpObject(form), first = ((IList)gp.GetType().GetField("Poly", Any).GetValue(gp))[0];
                object vertex = ((IList)first.GetType().GetField("Vertex", Any).GetValue(first))[0];
                int x = Convert.ToInt32(vertex.GetType().GetField("X", Any).GetValue(vertex)), y = Convert.ToInt32(vertex.GetType().GetField("Y", Any).GetValue(vertex));
                Control data = form.Controls.Find("pbData", true)[0];
                // A click selects the vertex, Drag takes it, and it is dragged 20 pixels right.
                foreach (var step in new[] { Tuple.Create("OnMouseDown", 0), Tuple.Create("OnMouseUp", 0), Tuple.Create("btnDrag", 0), Tuple.Create("OnMouseDown", 0), Tuple.Create("OnMouseMove", 10), Tuple.Create("OnMouseMove", 20), Tuple.Create("OnMouseUp", 20) })
                    if (step.Item1 == "btnDrag") press(form, step.Item1);
                    else typeof(Control).GetMethod(step.Item1, Any).Invoke(data, new object[] { new MouseEventArgs(MouseButtons.Left, 1, x + step.Item2, y, 0) });
                // Save confirms the dragged vertex in the dialog.
                press(form, "btnSave");
            });
            // The map's Edit opens the dialog on the polygon selected by the click above, and the
            // timer armed before it runs the steps.
            main.Canvas.ContextMenuStrip.Items.Cast<ToolStripItem>().Single(i => i.Text == "&Edit").PerformClick();
            // Vertex 0 of the one poly: "lat|lon|u|v" after the header, the line count and the poly's.
            Assert.Equal(before[14].Split('|').Take(2), poly.GpData[14].Split('|').Take(2));
            // Latitude and longitude are unchanged but the line differs, so only the texture
            // coordinates moved.
            Assert.NotEqual(before[14], poly.GpData[14]);
            // Every line after vertex 0 is untouched.
            Assert.Equal(before.Skip(15), poly.GpData.Skip(15));
            // Saving and reopening keeps the edited lines.
            Assert.Equal(poly.GpData, reopen().Items.OfType<CustomGroundPoly>().Single().GpData);
        }

        [Fact]
        public void CancelInPartOnesEditorKeepsNothingAndSaysSo()
        {
            menu("Custom Ground Polygon");
            click(at(0, 0));
            click(at(100, 0));
            // Cancel is pressed as soon as the dialog opens on the finishing double-click.
            inGpEditor(form => press(form, "btnCancel"));
            doubleClick(at(50, 80));
            Assert.Empty(FSEnvironment.SceneryFile.Items.OfType<CustomGroundPoly>());
            // Nothing in the status text reports an addition.
            Assert.DoesNotContain("added", status);
        }
    }
}
