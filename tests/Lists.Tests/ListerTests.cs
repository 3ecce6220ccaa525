/*
 * Builds a small airport project, saves it, opens it in a shown MainEditor and opens the Lister on
 * its Parking list. It then checks each list, the exports, the parking and runway orders, the
 * reindexing of taxi points and designators, and how list selection and deletion reach the map.
 * Private Lister fields and handlers are reached through reflection. Handlers that open modal
 * dialogs block, so answer first starts a timer that finds the topmost modal form on each tick and
 * clicks through it as a user would. Dispose closes the Lister, clears the shared dirty flag and
 * closes the main window.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Listers;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;
using BrightIdeasSoftware;
using Editor.Tests;
using Xunit;

namespace Lists.Tests
{
    /// <summary>The Lister opened from the main window's Lists menu on a project the editor opened: its lists, exports, orders and indices, and its join to the map.</summary>
    [Collection("Editor")]
    public class ListerTests : IDisposable
    {
        private readonly MainEditor main;
        private readonly Lister lister;
        private readonly ObjectListView list;
        private readonly string folder;

        public ListerTests(EditorFixture editor)
        {
            // The data suits the tests below: two runways for the drag order, and five parking
            // types across ramp, gate and fuel groups for the random order. Taxi points numbered
            // 5, 7 and 9 leave gaps for reindexing, the links name designators 1 and 3, and a VOR
            // is placed on the project rather than on the airport.
            var airport = new Airport { ICAO = "KLST", AirportName = "List Field", Latitude = 47.45, Longitude = -122.3 };
            var project = new SceneryFile { ProjectName = "KLST" };
            add(project, airport);
            add(airport, new Runway { Length = 2000, Width = 45, Position = new FSPoint(47.45, -122.3) });
            add(airport, new Runway { Length = 1000, Width = 30, Position = new FSPoint(47.452, -122.3) });
            add(airport, new Com { ComName = "TOWER", Frequency = 118.1 });
            add(airport, new TaxiwaySign { Label = "l1A", Position = new FSPoint(47.451, -122.302) });
            var parkings = new TaxiParkingCollection();
            add(airport, parkings);
            var types = new[] { ParkingType.Ramp_GA_Small, ParkingType.GATE_Heavy, ParkingType.Ramp_Cargo, ParkingType.FuelTruck, ParkingType.GATE_Small };
            for (int i = 0; i < types.Length; i++)
                add(parkings, new TaxiwayParking { ParkingType = types[i], Number = i + 1, Index = i, Position = new FSPoint(47.451, -122.299 + i * 0.0005) });
            var points = new SceneryObject { Type = SceneryObjectType.TaxiwayPointCollection };
            add(airport, points);
            var paths = new TaxiPathCollection();
            add(airport, paths);
            for (int i = 5; i <= 9; i += 2)
                add(points, new TaxiwayPoint { Index = i, Position = new FSPoint(47.4505, -122.303 + i * 0.0002) });
            add(paths, new TaxiwayPath { PathStart = 5, PathEnd = 7, TaxiNameIndex = 1 });
            add(paths, new TaxiwayPath { PathStart = 7, PathEnd = 9, TaxiNameIndex = 3 });
            var names = new TaxiNameCollection();
            add(airport, names);
            // Each designator's Index is the count before it is added, so "", A, B and C get 0 to
            // 3.
            foreach (var name in new[] { "", "A", "B", "C" }) add(names, new TaxiwayName { TaxiName = name, Index = names.Items.Count });
            add(project, new Vor { Ident = "LST", Frequency = 113.5, VorName = "List VOR", Position = new FSPoint(47.5, -122.2) });
            folder = Path.GetDirectoryName(editor.VersionFolder);
            string file = Path.Combine(folder, "klst.ad4");
            project.Save(file);
            main = new MainEditor();
            main.Show();
            main.OpenProject(file);
            lister = main.ShowList(ListType.Parking);
            list = field<ObjectListView>("objectList1");
        }

        public void Dispose()
        {
            lister.Close();
            // The flag is cleared before main closes, since tests in this collection expect it to
            // start false.
            G.ProjectIsDirty = false;
            main.Close();
        }

        private static void add(SceneryBase parent, SceneryBase item)
        {
            item.Parent = parent;
            parent.Items.Add(item);
        }

        private T field<T>(string name)
        {
            // Reads a private instance field of this Lister by name.
            return (T)typeof(Lister).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(lister);
        }

        private void call(string method)
        {
            // Event handlers, named On... or ...Click, get a null sender and null arguments. Other
            // private methods, such as DeleteItemsFromList, take no arguments.
            typeof(Lister).GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(lister, method.StartsWith("On") || method.EndsWith("Click") ? new object[2] : null);
        }

        private FSPropertiesView view(int i)
        {
            return (FSPropertiesView)((OLVListItem)list.Items[i]).RowObject;
        }

        private static List<T> stored<T>(SceneryObjectType collection)
        {
            // Reads the stored records rather than the list rows: every child of the current
            // airport's collections of the given type, in collection order.
            return FSEnvironment.CurrentAirport.Items.Where(c => c.Type == collection).SelectMany(c => c.Items).OfType<T>().ToList();
        }

        private static IEnumerable<Control> all(Control parent)
        {
            // Walks depth first, with each control followed by all its descendants, so buttons and
            // fields nested in panels are found.
            return parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(all(c)));
        }

        /// <summary>Acts on the modal forms as they show, as a user would: each step on the topmost one, until it reports done.</summary>
        private static void answer(params Func<Form, bool>[] steps)
        {
            // next counts the finished steps and is shared by the ticks. A step that returns false
            // is tried again on the next tick.
            int next = 0;
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                // The last visible modal form in OpenForms is taken as the topmost, so a dialog
                // opened from another dialog is answered first.
                Form form = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && f.Modal);
                if (form == null || !steps[next](form)) return;
                if (++next == steps.Length) timer.Stop();
            };
            timer.Start();
        }

        private static bool click(Form form, string text)
        {
            // Ampersands are dropped from the button text so that a caption with a mnemonic marker
            // still matches.
            Button button = all(form).OfType<Button>().FirstOrDefault(b => b.Visible && b.Text.Replace("&", "") == text);
            // Returning false makes answer try this step again on the next tick.
            if (button == null) return false;
            // Clicked from the message loop, so that a dialog the click opens is answered in turn.
            form.BeginInvoke(new Action(button.PerformClick));
            return true;
        }

        [Fact]
        public void EachListShowsItsObjects()
        {
            // The Parking list the Lister opened on shows the five spots.
            Assert.Equal(5, list.Items.Count);
            Func<ListType, int> count = type => { lister.LoadList(type); return list.Items.Count; };
            // Navaids counts 1 although the VOR belongs to the project, not the airport.
            // TaxiPoints counts the three points 5, 7 and 9.
            Assert.Equal(new[] { 2, 1, 3, 2, 1, 1 }, new[] { ListType.Runways, ListType.Comms, ListType.TaxiPoints, ListType.TaxiLinks, ListType.TaxiSigns, ListType.Navaids }.Select(count));
            // The Navaids list is the last one the loop loaded, so row 0 is the VOR.
            Assert.Equal("List VOR", view(0)["Name"]);
            lister.LoadList(ListType.TaxiDesignators);
            // Designators appear in index order, and the empty name is included.
            Assert.Equal(new[] { "", "A", "B", "C" }, Enumerable.Range(0, 4).Select(i => ((TaxiwayName)view(i).SceneryObject).TaxiName));
        }

        [Fact]
        public void ExportWritesTheListAsCsvTabsAndHtml()
        {
            // Each tuple holds the radio button text, the extension the file gets, the header and
            // a fragment of the GATE_Heavy row.
            var formats = new[] { Tuple.Create("Comma Separated Values", ".csv", "Gate,Number,Type,Radius,Heading,Comments", ",GATE_Heavy,"),
                Tuple.Create("Tab Separated Values", ".txt", "Gate\tNumber\tType\tRadius\tHeading\tComments", "\tGATE_Heavy\t"),
                Tuple.Create("HTML", ".html", "<tr><th>Gate</th><th>Number</th><th>Type</th>", "<td>GATE_Heavy</td>") };
            foreach (var format in formats)
            {
                // The name is given without its extension: the format's extension is put on.
                string path = Path.Combine(folder, "parking");
                // In the export options dialog the format's radio button is checked and Export is
                // clicked. Then the save dialog, the modal form that is not ListExportOptions,
                // gets the path in its editable combo box and Save is clicked. The assignment is
                // wrapped in != null only so that it fits the && chain.
                answer(f => f is ListExportOptions && (((RadioButton)all(f).First(c => c.Text == format.Item1)).Checked = true) && click(f, "Export"),
                    f => !(f is ListExportOptions) && (all(f).OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown).Text = path) != null && click(f, "Save"));
                // ExportClick blocks in the dialogs until answer has clicked through both.
                call("ExportClick");
                string text = File.ReadAllText(path + format.Item2);
                Assert.Contains(format.Item3, text);
                Assert.Contains(format.Item4, text);
                // Five lines name a parking type, one per spot, and the header names none.
                Assert.Equal(5, text.Split('\n').Count(l => l.Contains("GATE_") || l.Contains("Ramp_") || l.Contains("Fuel")));
            }
        }

        [Fact]
        public void RandomParkingOrderGroupsByTypeAndIsStoredReindexedOnLeavingTheList()
        {
            int dirty = 0;
            // The handler counts how often the Lister reports a stored order.
            lister.ListIsDirty += () => dirty++;
            // Starting from GA_Small, GATE_Heavy, Ramp_Cargo, FuelTruck, GATE_Small, the order
            // checked below is Ramp_Cargo, the two gates, then Ramp_GA_Small and FuelTruck. The
            // gates are matched only by prefix.
            call("OnSetRandomParkingClick");
            lister.LoadList(ListType.Runways);
            var parkings = stored<TaxiwayParking>(SceneryObjectType.TaxiwayParkingCollection);
            Assert.Equal(ParkingType.Ramp_Cargo, parkings[0].ParkingType);
            Assert.All(parkings.Skip(1).Take(2), p => Assert.StartsWith("GATE", p.ParkingType.ToString()));
            Assert.Equal(new[] { ParkingType.Ramp_GA_Small, ParkingType.FuelTruck }, parkings.Skip(3).Select(p => p.ParkingType).ToArray());
            // Indices are rewritten 0 to 4 in the new order.
            Assert.Equal(new[] { 0, 1, 2, 3, 4 }, parkings.Select(p => p.Index).ToArray());
            Assert.Equal(1, dirty);
            Assert.True(G.ProjectIsDirty);
        }

        [Fact]
        public void OriginalOrderDropsTheShuffleAndADraggedRunwayOrderIsStored()
        {
            call("OnSetRandomParkingClick");
            // Original order rebuilds the rows by Number 1 to 5. The project stays clean because
            // the stored order matches the one saved.
            call("OnSetOriginalParkingOrderClick");
            Assert.Equal(new[] { 1, 2, 3, 4, 5 }, Enumerable.Range(0, 5).Select(i => ((TaxiwayParking)view(i).SceneryObject).Number));
            lister.LoadList(ListType.Runways);
            Assert.Equal(new[] { 1, 2, 3, 4, 5 }, stored<TaxiwayParking>(SceneryObjectType.TaxiwayParkingCollection).Select(p => p.Number));
            Assert.False(G.ProjectIsDirty);

            // Rows dragged into a new order: the runways are stored in it, once each, after the other records.
            var runways = FSEnvironment.CurrentAirport.Items.OfType<Runway>().ToList();
            // Rows 1 and 0 are set in reverse, as a drag would leave them, and the drop handler is
            // called.
            list.SetObjects(Enumerable.Range(0, 2).Reverse().Select(view).ToList());
            call("OnObjectList1Dropped");
            // Leaving for the Comms list stores the runway order.
            lister.LoadList(ListType.Comms);
            Assert.Equal(new[] { runways[1], runways[0] }, FSEnvironment.CurrentAirport.Items.OfType<Runway>());
            // runways[0], now second, is also the last of all the airport's records, so the
            // runways were moved behind the others.
            Assert.Same(runways[0], FSEnvironment.CurrentAirport.Items.Last());
        }

        [Fact]
        public void ReIndexPacksTheTaxiPointsAndTheirLinksOnlyWhenConfirmed()
        {
            lister.LoadList(ListType.TaxiPoints);
            // The sign is deleted on the map first. After the confirmed reindex, CanUndo reads
            // false.
            G.Selection.Add((WelnoVex.AirportDesignEditor.Shapes.SYRITIAShapeBase)FSEnvironment.CurrentAirport.Items.OfType<TaxiwaySign>().Single().Tag);
            main.DeleteSelection();
            // On the TaxiPoints list the handler asks for confirmation, and Cancel leaves the
            // indices at 5, 7 and 9.
            answer(f => click(f, "Cancel"));
            call("OnSetOriginalParkingOrderClick");
            Assert.Equal(new[] { 5, 7, 9 }, stored<TaxiwayPoint>(SceneryObjectType.TaxiwayPointCollection).Select(p => p.Index));
            answer(f => click(f, "OK"));
            call("OnSetOriginalParkingOrderClick");
            // Once confirmed, the points are packed into 0 to 2, read here as 2, 1, 0 in
            // collection order. The links 5-7 and 7-9 follow as 2-1 and 1-0.
            Assert.Equal(new[] { 2, 1, 0 }, stored<TaxiwayPoint>(SceneryObjectType.TaxiwayPointCollection).Select(p => p.Index));
            Assert.Equal(new[] { "2-1", "1-0" }, stored<TaxiwayPath>(SceneryObjectType.TaxiwayPathCollection).Select(p => p.PathStart + "-" + p.PathEnd));
            // The rows show the new indices without the list being reloaded.
            Assert.Equal(new object[] { 2, 1, 0 }, Enumerable.Range(0, 3).Select(i => view(i)["Index"]));
            Assert.False(G.UndoRedoManager.CanUndo);
            Assert.True(G.ProjectIsDirty);
        }

        [Fact]
        public void DeletingATaxiDesignatorRenumbersTheRest()
        {
            lister.LoadList(ListType.TaxiDesignators);
            // Row 2 is designator B, with index 2.
            list.Items[2].Selected = true;
            call("DeleteItemsFromList");
            var names = stored<TaxiwayName>(SceneryObjectType.TaxiNameCollection);
            // C moves from index 3 to 2. The link that named 3 now names 2, and the one naming 1
            // keeps it.
            Assert.Equal(new[] { "0", "1A", "2C" }, names.Select(n => n.Index + n.TaxiName));
            Assert.Equal(new[] { 1, 2 }, stored<TaxiwayPath>(SceneryObjectType.TaxiwayPathCollection).Select(p => p.TaxiNameIndex));
            Assert.Equal(3, list.Items.Count);
            Assert.True(G.ProjectIsDirty);
        }

        [Fact]
        public void ASelectedRowIsSelectedAndCentredOnTheMap()
        {
            lister.LoadList(ListType.TaxiSigns);
            list.Items[0].Selected = true;
            var sign = FSEnvironment.CurrentAirport.Items.OfType<TaxiwaySign>().Single();
            Assert.Same(sign.Tag, G.Selection.FirstSelected);
            // The map zoom follows the Lister's zoomFactor box, a percentage, so for example 100
            // gives a view scale of 1.
            Assert.Equal((float)field<NumericUpDown>("zoomFactor").Value / 100, main.Canvas.Camera.ViewScale, 4);
            var bounds = G.Selection.FirstSelected.GlobalBounds;
            // The shape's centre in map coordinates is passed through the view matrix to screen
            // coordinates, which must equal the canvas centre to one decimal place.
            var centre = new[] { new System.Drawing.PointF(bounds.X + bounds.Width / 2, bounds.Y + bounds.Height / 2) };
            main.Canvas.Camera.ViewMatrix.TransformPoints(centre);
            Assert.Equal(main.Canvas.Width / 2f, centre[0].X, 1);
            Assert.Equal(main.Canvas.Height / 2f, centre[0].Y, 1);
        }

        [Fact]
        public void DeletingFromTheListDeletesOnTheMapAsOneUndoStep()
        {
            lister.LoadList(ListType.TaxiSigns);
            list.Items[0].Selected = true;
            // The deletion goes through the map, so the sign leaves both the airport and the list.
            call("DeleteItemsFromList");
            Assert.Empty(FSEnvironment.CurrentAirport.Items.OfType<TaxiwaySign>());
            Assert.Equal(0, list.Items.Count);
            Assert.True(G.ProjectIsDirty);
            main.UndoMap();
            Assert.Single(FSEnvironment.CurrentAirport.Items.OfType<TaxiwaySign>());
            // A single undo restores the sign and leaves nothing more to undo, so the deletion was
            // one step.
            Assert.False(G.UndoRedoManager.CanUndo);
        }

        [Fact]
        public void CustomHideStaysRefusedWithoutTheProKey()
        {
            lister.LoadList(ListType.TaxiSigns);
            list.Items[0].Selected = true;
            call("CustomHideSelectedObjects");
            // HiddenList may be null, which counts as not hidden. The sign stays out of it, and
            // the project stays clean.
            Assert.False(FSEnvironment.SceneryFile.HiddenList?.Contains(view(0).SceneryObject) ?? false);
            Assert.False(G.ProjectIsDirty);
        }
    }
}
