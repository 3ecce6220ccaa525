/*
 * Tests the shared properties dialog against a small airport project saved to disk and opened in
 * the main window. The constructor builds the project, opens it with MapTestBase.open, and records
 * each object by the kind names the test data uses. A test selects an object by its map shape or
 * by mouse events on the canvas, opens the dialog with EditSelection, and fills the dialog's
 * private controls through reflection. It then presses save and compares the object's plain public
 * properties before and after. The dialog lives in G.PropertyDialog and is reused across tests, so
 * Dispose hides it before the base closes the window.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Drawing;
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

namespace Dialog.Tests
{
    /// <summary>
    /// The properties dialog as the editor joins it: made once at start, opened on the selected
    /// object from the map, writing back what the user changes, refusing what its checks refuse.
    /// </summary>
    [Collection("Editor")]
    public class DialogTests : MapTestBase
    {
        /// <summary>
        /// The .ad4 file sits in the parent of the fixture's version folder and is overwritten by
        /// each test's constructor.
        /// </summary>
        private readonly string file;
        /// <summary>
        /// Filled after open from FSEnvironment.CurrentAirport, not from the locals built above.
        /// These are the objects of the opened project, whose Tag holds the map shape that edit
        /// selects.
        /// </summary>
        private readonly Dictionary<string, SceneryBase> objects = new Dictionary<string, SceneryBase>();

        public DialogTests(EditorFixture editor)
        {
            var project = new SceneryFile { ProjectName = "KDLG" };
            var airport = add(project, new Airport { ICAO = "KDLG", AirportName = "Dialog Field", Latitude = 47.45, Longitude = -122.3 });
            var runway = add(airport, new Runway { Length = 2000, Width = 45, Position = new FSPoint(47.45, -122.3) });
            runway.Heading = 90;
            // The ILS is a Vor with Type Ils. Its DME has a position of its own, so it gets its
            // own map shape.
            var ils = add(runway, new Vor { Type = SceneryObjectType.Ils, Ident = "IDLG", VorName = "ILS 09", Frequency = 110.3, Range = 27, Position = new FSPoint(47.45, -122.313) });
            ils.Dme = new DME { Position = new FSPoint(47.45, -122.314) };
            ils.DmePresent = true;
            // A plain SceneryObject with the point-collection type holds the taxiway points.
            var points = add(airport, new SceneryObject { Type = SceneryObjectType.TaxiwayPointCollection });
            add(points, new TaxiwayPoint { Index = 0, Position = new FSPoint(47.4515, -122.305) });
            add(points, new TaxiwayPoint { Index = 1, Position = new FSPoint(47.4515, -122.297) });
            var parking = add(add(airport, new TaxiParkingCollection()), new TaxiwayParking { Number = 1, Radius = 20, Position = new FSPoint(47.453, -122.3) });
            var path = add(add(airport, new TaxiPathCollection()), new TaxiwayPath { PathStart = 0, PathEnd = 1, Width = 20 });
            var apron = add(airport, new Apron());
            foreach (var p in new[] { new FSPoint(47.4525, -122.304), new FSPoint(47.4525, -122.302), new FSPoint(47.454, -122.302) })
                ((Vertex)apron.AddItem("Vertex")).Position = p;
            var tower = add(airport, new Tower { Position = new FSPoint(47.4535, -122.296) });
            var vor = add(airport, new Vor { Ident = "DLG", VorName = "Dialog", Frequency = 113.5, Position = new FSPoint(47.447, -122.295) });
            var windsock = add(airport, new SceneryObject { Type = SceneryObjectType.Windsock, Position = new FSPoint(47.449, -122.29) });
            // The windsock's colours live in this child record, which is why target reads Items[0]
            // for this kind.
            add(windsock, new Windsock { PoleColor = "LightGray", SockColor = "Orange" });
            var library = add(airport, new SceneryObject { Type = SceneryObjectType.LibraryObject, Position = new FSPoint(47.4535, -122.306) });
            add(library, new LibraryObject { GUID = new Guid("d6a2a0b5-2441-5be1-ae93-81e2e0d02b93") });
            file = Path.Combine(Path.GetDirectoryName(editor.VersionFolder), "kdlg.ad4");
            // As Program.Main makes it, before the main window.
            if (G.PropertyDialog == null) G.PropertyDialog = new SYRITIACommonPropertiesDialog();
            open(project, file);
            var a = FSEnvironment.CurrentAirport;
            objects["Runway"] = a.Items.OfType<Runway>().Single();
            objects["Ils"] = objects["Runway"].Items.OfType<Vor>().Single();
            objects["Parking"] = a.Items.OfType<TaxiParkingCollection>().Single().Items[0];
            objects["Taxipath"] = a.Items.OfType<TaxiPathCollection>().Single().Items[0];
            objects["Apron"] = a.Items.OfType<Apron>().Single();
            objects["Tower"] = a.Items.OfType<Tower>().Single();
            objects["Vor"] = a.Items.OfType<Vor>().Single();
            objects["Windsock"] = a.Items.Single(i => i.Type == SceneryObjectType.Windsock);
            objects["LibraryObject"] = a.Items.Single(i => i.Type == SceneryObjectType.LibraryObject);
        }

        /// <summary>
        /// Hiding is needed because the dialog outlives the window. The base then clears the dirty
        /// flag and closes the window.
        /// </summary>
        public override void Dispose()
        {
            G.PropertyDialog.Hide();
            base.Dispose();
        }

        /// <summary>
        /// Unlike the compile tests' Add, this sets no position; each object gets its position in
        /// its initializer.
        /// </summary>
        private static T add<T>(SceneryBase parent, T item) where T : SceneryBase
        {
            item.Parent = parent;
            parent.Items.Add(item);
            return item;
        }

        private static SYRITIACommonPropertiesDialog dialog => G.PropertyDialog;

        /// <summary>
        /// Reads a private field of the dialog by name. GetField returns null for a wrong name, and
        /// GetValue on that null throws.
        /// </summary>
        private static T control<T>(string name) where T : Control =>
            (T)typeof(SYRITIACommonPropertiesDialog).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(dialog);

        /// <summary>Enters the value as the user would in that kind of control.</summary>
        private static void enter(string name, string value)
        {
            Control c = control<Control>(name);
            var combo = c as ComboBox;
            // A DropDownList combo takes no typed text, so the value is chosen as an item and must
            // equal one.
            if (combo != null && combo.DropDownStyle == ComboBoxStyle.DropDownList) combo.SelectedItem = value;
            else if (c is NumericUpDown) c.Controls.OfType<TextBox>().Single().Text = value;
            else c.Text = value;
        }

        private void edit(string kind)
        {
            // The object's Tag holds its map shape. Clicking that shape selects the object without
            // mouse coordinates.
            G.Selection.Click((SYRITIAShapeBase)objects[kind].Tag, false);
            main.EditSelection();
            Assert.True(dialog.Visible);
        }

        private static void save() => control<Button>("saveButton").PerformClick();

        /// <summary>The object whose values the row reads: a library object's or windsock's own record is its child.</summary>
        private object target(string kind) => kind == "LibraryObject" || kind == "Windsock" ? objects[kind].Items[0] : objects[kind];

        /// <summary>The public values of plain type that the object holds, by name.</summary>
        private static Dictionary<string, string> values(object o) => o.GetType().GetProperties()
            .Where(p => p.CanRead && p.GetIndexParameters().Length == 0 && (p.PropertyType.IsPrimitive || p.PropertyType.IsEnum || p.PropertyType == typeof(string)))
            .ToDictionary(p => p.Name, p => Convert.ToString(p.GetValue(o)));

        private static bool same(string a, string b)
        {
            double x, y;
            // Counts two texts as the same when they are equal, or when both parse as numbers
            // within 1e-4 of the larger of 1 and |x|. For x = 2000 the allowed difference is 0.2;
            // for x = 0.5 it is 0.0001.
            return a == b || (double.TryParse(a, out x) && double.TryParse(b, out y) && Math.Abs(x - y) < 1e-4 * Math.Max(1, Math.Abs(x)));
        }

        private PointF pixel(SceneryBase item)
        {
            PointF offset = CoordinateTransforms.CoordinatesToOffsetXY(item, FSEnvironment.CoordMathMethod);
            // Adds the object's offset from the reference point to the canvas centre. At the scale
            // open sets, one pixel is one metre.
            return new PointF(main.Canvas.Width / 2f + offset.X, main.Canvas.Height / 2f + offset.Y);
        }

        private void mouse(string what, PointF at, int clicks = 1) =>
            typeof(PCanvas).GetMethod("On" + what, BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(main.Canvas, new object[] { new MouseEventArgs(MouseButtons.Left, clicks, (int)at.X, (int)at.Y, 0) });

        [Fact]
        public void DoubleClickOnTheMapEditsTheObjectAndUndoRestoresIt()
        {
            var runway = (Runway)objects["Runway"];
            // 300 m east of the reference point's mark, on the runway.
            PointF at = pixel(runway) + new SizeF(300, 0);
            // Press, release, then double click, in the order the handlers are called here.
            mouse("MouseDown", at);
            mouse("MouseUp", at);
            mouse("MouseDoubleClick", at, 2);
            Assert.True(dialog.Visible);
            Assert.Contains(control<Crownwood.Magic.Controls.TabPage>("runwayProperties"), control<Crownwood.Magic.Controls.TabControl>("tabControl").TabPages);
            // Splitting on both '.' and ',' keeps the whole-number part whatever the culture's
            // decimal separator is.
            Assert.Equal("45", control<NumericUpDown>("runwayWidth").Text.Split('.', ',')[0]);
            enter("runwayWidth", "60");
            enter("runwaySurface", "Grass");
            save();
            Assert.False(dialog.Visible);
            Assert.Equal(60, runway.Width);
            Assert.Equal(RunwaySurface.Grass, runway.RunwaySurface);
            Assert.True(G.ProjectIsDirty);

            Assert.True(main.SaveProject(false));
            // Items[0] is the airport of the reloaded file, which shows the save wrote the edited
            // values.
            var back = SceneryFile.Open(file).Items[0].Items.OfType<Runway>().Single();
            Assert.Equal(60, back.Width);
            Assert.Equal(RunwaySurface.Grass, back.RunwaySurface);

            main.UndoMap();
            Assert.Equal(45, runway.Width);
            // Asphalt was never set on this runway, so undo returns it to the value it was built
            // with.
            Assert.Equal(RunwaySurface.Asphalt, runway.RunwaySurface);
        }

        [Fact]
        public void DmeIsEditedThroughItsIls()
        {
            var ils = (Vor)objects["Ils"];
            // Selects the DME's own shape. The ILS tab then opens, and the change lands on the
            // ILS.
            G.Selection.Click((SYRITIAShapeBase)ils.Dme.Tag, false);
            main.EditSelection();
            Assert.Contains(control<Crownwood.Magic.Controls.TabPage>("ilsProperties"), control<Crownwood.Magic.Controls.TabControl>("tabControl").TabPages);
            enter("ilsFrequency", "109.90");
            save();
            Assert.Equal(109.9, ils.Frequency);
            Assert.True(ils.DmePresent);
        }

        /// <summary>
        /// Each row gives the object kind, the dialog field, the text entered, the property to
        /// check and the text it should read back as. For example "110.50" becomes 110.5.
        /// </summary>
        [Theory]
        [InlineData("Runway", "heading", "270", "Heading", "270")]
        [InlineData("Taxipath", "taxipathWidth", "30", "Width", "30")]
        [InlineData("Taxipath", "taxipathSurface", "Concrete", "Surface", "Concrete")]
        [InlineData("Parking", "parkingNumber", "7", "Number", "7")]
        [InlineData("Apron", "apronSurface", "Grass", "Surface", "Grass")]
        [InlineData("Vor", "vorFrequency", "114.2", "Frequency", "114.2")]
        [InlineData("Vor", "vorName", "Renamed", "VorName", "Renamed")]
        [InlineData("Ils", "ilsFrequency", "110.50", "Frequency", "110.5")]
        [InlineData("LibraryObject", "libraryObjectScale", "2", "Scale", "2")]
        [InlineData("Tower", "altitude", "120", "Altitude", "120")]
        [InlineData("Windsock", "windsockSockColorPicker", "Red", "SockColor", "Red")]
        public void EachKindLoadsAndSavesBackWhatChanged(string kind, string name, string value, string property, string expected)
        {
            var before = values(target(kind));
            edit(kind);
            enter(name, value);
            save();
            Assert.False(dialog.Visible);
            var after = values(target(kind));
            Assert.Equal(expected, after[property]);
            // Everything else comes back as it was loaded, to the places the dialog shows.
            Assert.Empty(before.Keys.Where(k => k != property && !same(before[k], after[k])).Select(k => k + ": " + before[k] + " -> " + after[k]));
        }

        [Theory]
        [InlineData("Runway", "runwayWidth", "")]
        [InlineData("Runway", "runwayLength", "999999999")]
        [InlineData("Runway", "heading", "")]
        [InlineData("Vor", "vorIdent", "")]
        [InlineData("Ils", "ilsFrequency", "")]
        public void EmptyOrOutOfRangeEntryIsRefused(string kind, string name, string value)
        {
            var before = values(target(kind));
            edit(kind);
            Control c = control<Control>(name);
            var combo = c as ComboBox;
            // Combos are emptied by index, since a DropDownList cannot take an empty entry as
            // text.
            if (combo != null) combo.SelectedIndex = -1;
            else enter(name, value);
            save();
            // A refused save leaves the dialog open and sets an error on that control. The
            // object's values stay as before.
            Assert.True(dialog.Visible);
            Assert.NotEqual(string.Empty, ((ErrorProvider)typeof(SYRITIACommonPropertiesDialog).GetField("errorProvider1", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(dialog)).GetError(c));
            Assert.Equal(before, values(target(kind)));
        }
    }
}
